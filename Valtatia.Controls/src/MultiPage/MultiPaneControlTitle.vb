' Draws the text of the selected page of an attached MultiPaneControl as a single-line caption,
' with a one-pixel border unless Border is False. The caption is cached in m_strText: it is read
' when MultiPaneControl is assigned and again on the control's SelectedPageChanged and
' PageTextChanged events, and every change calls Invalidate so OnPaint redraws it. All drawing,
' background included, happens in OnPaint, which places the text according to TextAlign.
Imports System.ComponentModel

Namespace MultiPageContainer.MultiPage
Public Class MultiPaneControlTitle : Inherits Control

    Private WithEvents m_mpcControl As MultiPaneControl
    ''' <summary>
    ''' Cached caption; it is String.Empty whenever no control or no selected page is attached.
    ''' </summary>
    Private m_strText As String
    Private m_blnBorder As Boolean = True
    Private m_caTextAlign As ContentAlignment = ContentAlignment.MiddleCenter

    Public Sub New()
        ' Repaints the whole control on resize, needed because both the text position and the
        ' border depend on the client size.
        ResizeRedraw = True
    End Sub

    <DefaultValue(True)> _
    Public Property Border As Boolean
        Get
            Return m_blnBorder
        End Get
        Set(value As Boolean)
            ' Only a real change triggers a repaint.
            If m_blnBorder <> value Then
                m_blnBorder = value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property TextAlign As ContentAlignment
        Get
            Return m_caTextAlign
        End Get
        Set(value As ContentAlignment)
            If m_caTextAlign <> value Then
                m_caTextAlign = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property MultiPaneControl As MultiPaneControl
        Get
            Return m_mpcControl
        End Get
        Set(value As MultiPaneControl)
            ' Unlike the other setters, this one always refreshes the caption and repaints, even
            ' when the same control is assigned again.
            m_mpcControl = value
            If m_mpcControl IsNot Nothing AndAlso m_mpcControl.SelectedPage IsNot Nothing Then
                m_strText = m_mpcControl.SelectedPage.Text
            Else
                m_strText = String.Empty
            End If
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Both events feed this one handler; it only runs while m_mpcControl is attached, so the field
    ''' is not Nothing here.
    ''' </summary>
    Private Sub m_mpcControl_Update(sender As Object, e As EventArgs) Handles m_mpcControl.SelectedPageChanged, m_mpcControl.PageTextChanged
        If m_mpcControl.SelectedPage IsNot Nothing Then
            m_strText = m_mpcControl.SelectedPage.Text
        Else
            m_strText = String.Empty
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Skipping the base background paint avoids filling the background twice per repaint, since
    ''' OnPaint clears with BackColor first.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        'All painting is done in OnPaint.
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        Using sfText As New StringFormat(StringFormatFlags.NoWrap)
            'Use the ContentAlignment but in the StringFormat
            Select Case m_caTextAlign
                Case ContentAlignment.TopLeft
                    sfText.Alignment = StringAlignment.Near : sfText.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopCenter
                    sfText.Alignment = StringAlignment.Center : sfText.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopRight
                    sfText.Alignment = StringAlignment.Far : sfText.LineAlignment = StringAlignment.Near
                Case ContentAlignment.MiddleLeft
                    sfText.Alignment = StringAlignment.Near : sfText.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleCenter
                    sfText.Alignment = StringAlignment.Center : sfText.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleRight
                    sfText.Alignment = StringAlignment.Far : sfText.LineAlignment = StringAlignment.Center
                Case ContentAlignment.BottomLeft
                    sfText.Alignment = StringAlignment.Near : sfText.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomCenter
                    sfText.Alignment = StringAlignment.Center : sfText.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomRight
                    sfText.Alignment = StringAlignment.Far : sfText.LineAlignment = StringAlignment.Far
            End Select
            Using sbText As New SolidBrush(ForeColor)
                e.Graphics.DrawString(m_strText, Font, sbText, ClientRectangle, sfText)
            End Using
        End Using

        If m_blnBorder Then
            Using penBorder As New Pen(ForeColor)
                ' Width and height are reduced by one because DrawRectangle's outline covers one
                ' more pixel than its size; without this the right and bottom edges fall outside
                ' the client area.
                e.Graphics.DrawRectangle(penBorder, New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1))
            End Using
        End If

    End Sub

End Class
End Namespace
