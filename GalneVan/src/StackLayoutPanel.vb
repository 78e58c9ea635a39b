' A panel that stacks its visible child controls one after another in a single line along the
' chosen FlowDirection, without wrapping. StackLayoutPanel holds the settings and hands them to
' its own StackLayoutEngine, which it returns from LayoutEngine, so WinForms layout passes call
' StackLayoutEngine.Layout. Each change to FlowDirection or StretchControls is copied into the
' engine before PerformLayout, keeping the panel and engine values in step.
Imports System.Windows.Forms.Layout

Public Class StackLayoutPanel
    Inherits Panel

#Region "Member Variables"

    Private m_flFlowDirection As FlowDirection = FlowDirection.TopDown

    ''' <summary>
    ''' Created with the panel and used for the panel's whole life. Its defaults (TopDown,
    ''' stretched) match the panel's fields, so the two agree before any setter runs.
    ''' </summary>
    Private m_sleLayoutEngine As New StackLayoutEngine

    Private m_blnStretchControls As Boolean = True

#End Region

#Region "Properties"

    ''' <summary>
    ''' The <see cref="T:System.Windows.Forms.FlowDirection"/> in which this panel will layout components
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Description("How to layout controls in this container.")>
    <System.ComponentModel.DefaultValue(GetType(FlowDirection), "TopDown")>
    Public Property FlowDirection As FlowDirection
        Get
            Return m_flFlowDirection
        End Get
        Set(value As FlowDirection)
            If value.Equals(m_flFlowDirection) = False Then
                m_flFlowDirection = value
                ' The engine reads its own copy of the setting, so this assignment must come
                ' before PerformLayout; otherwise the new layout would still use the old
                ' direction.
                m_sleLayoutEngine.FlowDirection = value
                Me.PerformLayout()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Determines if child controls should attempt to cover the full width of this container
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Description("When True, child controls will take up the full width or height of this container.")>
    <System.ComponentModel.DefaultValue(True)>
    Public Property StretchControls As Boolean
        Get
            Return m_blnStretchControls
        End Get
        Set(value As Boolean)
            If value.Equals(m_blnStretchControls) = False Then
                m_blnStretchControls = value
                m_sleLayoutEngine.StretchControls = value
                Me.PerformLayout()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies the custom stack <see cref="LayoutEngine"/> to be used.
    ''' </summary>
    Public Overrides ReadOnly Property LayoutEngine As LayoutEngine
        Get
            Return m_sleLayoutEngine
        End Get
    End Property

#End Region

End Class

Friend Class StackLayoutEngine
    Inherits LayoutEngine

    Friend Property FlowDirection As FlowDirection = FlowDirection.TopDown

    Friend Property StretchControls As Boolean = True

    ''' <summary>
    ''' Walks the children in Controls collection order with a moving point. The point starts at the
    ''' edge of DisplayRectangle where the flow begins and advances past each control and its
    ''' margins. Controls that run past the far edge are still placed there. Returns False, telling
    ''' the caller the parent needs no further layout pass.
    ''' </summary>
    Public Overrides Function Layout(container As Object, layoutEventArgs As LayoutEventArgs) As Boolean
        Dim ctlParentControl As Control = TryCast(container, Control)
        Dim rDisplayRectangle As Rectangle = ctlParentControl.DisplayRectangle
        Dim pPointer As Point
        Select Case FlowDirection
            Case FlowDirection.TopDown
                pPointer = rDisplayRectangle.Location
            Case FlowDirection.BottomUp
                pPointer = New Point(rDisplayRectangle.Location.X, rDisplayRectangle.Location.Y + rDisplayRectangle.Size.Height)
            Case FlowDirection.LeftToRight
                pPointer = rDisplayRectangle.Location
            Case FlowDirection.RightToLeft
                pPointer = New Point(rDisplayRectangle.Location.X + rDisplayRectangle.Size.Width, rDisplayRectangle.Location.Y)
            Case Else
                pPointer = rDisplayRectangle.Location
        End Select

        For Each cControl As Control In ctlParentControl.Controls
            If cControl.Visible = True Then
                ' AutoSize controls are first given their preferred size; stretching then
                ' overrides the size along the stretched dimension.
                If cControl.AutoSize = True Then cControl.Size = cControl.GetPreferredSize(rDisplayRectangle.Size)
                Select Case FlowDirection
                    Case FlowDirection.TopDown
                        ' Example with DisplayRectangle (0,0,200,300) and a control 30 high with a
                        ' margin of 3 on every side. Its width becomes 194, it is placed at (3,3)
                        ' and the pointer moves to (0,36), so the next control lands at (3,39).
                        ' The margins of neighbouring controls add up rather than overlap.
                        If StretchControls = True Then cControl.Size = New Size(rDisplayRectangle.Width - cControl.Margin.Size.Width, cControl.Height)
                        pPointer.Offset(cControl.Margin.Left, cControl.Margin.Top)
                        cControl.Location = pPointer
                        pPointer.X = rDisplayRectangle.X
                        pPointer.Y += (cControl.Height + cControl.Margin.Bottom)
                    Case FlowDirection.BottomUp
                        If StretchControls = True Then cControl.Size = New Size(rDisplayRectangle.Width - cControl.Margin.Size.Width, cControl.Height)
                        ' Starting from the bottom edge, the pointer moves up by the bottom margin
                        ' plus the control's height before the control is placed. With the same
                        ' example it goes from (0,300) to (3,267), then back to x 0 and up by the
                        ' top margin to y 264.
                        pPointer.Offset(cControl.Margin.Left, -cControl.Margin.Bottom - cControl.Size.Height)
                        cControl.Location = pPointer
                        pPointer.X = rDisplayRectangle.X
                        pPointer.Y -= cControl.Margin.Top
                    Case FlowDirection.LeftToRight
                        If StretchControls = True Then cControl.Size = New Size(cControl.Width, rDisplayRectangle.Height - cControl.Margin.Size.Height)
                        pPointer.Offset(cControl.Margin.Left, cControl.Margin.Top)
                        cControl.Location = pPointer
                        ' Only X accumulates. Y returns to the top edge, so each control is offset
                        ' by its own top margin alone.
                        pPointer.X += (cControl.Width + cControl.Margin.Right)
                        pPointer.Y = rDisplayRectangle.Y
                    Case FlowDirection.RightToLeft
                        If StretchControls = True Then cControl.Size = New Size(cControl.Width, rDisplayRectangle.Height - cControl.Margin.Size.Height)
                        ' This mirrors BottomUp along the x axis: the control is placed with its
                        ' right margin against the pointer, and the pointer then moves left by the
                        ' control's left margin.
                        pPointer.Offset(-cControl.Margin.Right - cControl.Size.Width, cControl.Margin.Top)
                        cControl.Location = pPointer
                        pPointer.X -= cControl.Margin.Left
                        pPointer.Y = rDisplayRectangle.Y
                    ' Any other direction value is laid out as TopDown.
                    Case Else
                        If StretchControls = True Then cControl.Size = New Size(rDisplayRectangle.Width - cControl.Margin.Size.Width, cControl.Height)
                        pPointer.Offset(cControl.Margin.Left, cControl.Margin.Top)
                        cControl.Location = pPointer
                        pPointer.X = rDisplayRectangle.X
                        pPointer.Y += (cControl.Height + cControl.Margin.Bottom)
                End Select
            End If
        Next
        Return False
    End Function

End Class
