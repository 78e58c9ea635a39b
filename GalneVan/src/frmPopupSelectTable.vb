' A popup form shows each table record returned by DbPcsPosTable.LoadAllActiveSorted as a square
' button, and returns the ID of a free table the user clicks. On load, PopulateTables reads which
' table IDs currently have a sale. It wraps each table record in a RestaurantTable, sets its
' HasSale flag, and adds a TableControl bound to it. Each TableControl listens to its
' RestaurantTable's PropertyChanged event, so a later HasSale change toggles Enabled and repaints
' the button. Clicking a free table stores its ID and closes with OK, Cancel closes with Cancel,
' and FormClosed detaches the click handlers.
Imports System.ComponentModel

Public Class frmPopupSelectTable

#Region " General Code "

    ''' <summary>
    ''' Keeps the wrapped tables so UpdateTableStatus can refresh their HasSale flags later without
    ''' rebuilding the controls.
    ''' </summary>
    Private m_blTables As New BindingList(Of RestaurantTable)
    ''' <summary>
    ''' Stays Guid.Empty unless a free table was clicked, so callers should read PosTableID only
    ''' after an OK result.
    ''' </summary>
    Private m_gPosTableID As Guid

    Public ReadOnly Property PosTableID As Guid
        Get
            Return m_gPosTableID
        End Get
    End Property

#End Region

#Region " Form Events "

    Private Sub frmPopupSelectTable_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateTables()
    End Sub

    Private Sub frmPopupSelectTable_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Detaches the Click handlers that PopulateTables attached, one per TableControl.
        For Each objControl As Control In flpTables.Controls
            If TypeOf objControl Is TableControl Then
                RemoveHandler CType(objControl, TableControl).Click, AddressOf Table_Clicked
            End If
        Next
    End Sub

    Private Sub Table_Clicked(sender As System.Object, e As System.EventArgs)
        Dim tcTable As TableControl = CType(sender, TableControl)
        ' Clicks on occupied tables are ignored and the dialog stays open.
        If tcTable.Table.HasSale = False Then
            m_gPosTableID = tcTable.Table.ID
            ' Setting DialogResult before Close makes ShowDialog return OK to the caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region " Table Functions "

    Private Sub PopulateTables()
        'Get table data
        m_blTables = New BindingList(Of RestaurantTable)
        Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
            cnDB.Open()

            ' Only key presence is used here; the Long values are ignored.
            Dim dicTableFlags As Dictionary(Of Guid, Long) = DbPcsSale.GetSaleIDsForTables(cnDB)

            For Each dtPosTable As DbPcsPosTable In DbPcsPosTable.LoadAllActiveSorted(cnDB, Nothing)
                Dim rtTable As New RestaurantTable(dtPosTable)
                ' HasSale is set before the TableControl exists, so no control handler sees this
                ' change. A table that starts occupied is drawn grey but stays Enabled, and the
                ' HasSale check in Table_Clicked is what rejects its click.
                rtTable.HasSale = dicTableFlags.ContainsKey(rtTable.ID)
                m_blTables.Add(rtTable)

                ' Initialise Table Control
                Dim tcTable As New TableControl(rtTable)
                flpTables.Controls.Add(tcTable)

                ' One handler per control, removed again in FormClosed.
                AddHandler tcTable.Click, AddressOf Table_Clicked
            Next
            cnDB.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Re-reads the sale flags for the tables already shown. Only values that actually change raise
    ''' PropertyChanged, so only those buttons toggle Enabled and repaint.
    ''' </summary>
    Private Sub UpdateTableStatus()
        ' Get status for all tables
        Using dbConnection As New SqlClient.SqlConnection(g_strConnectionString)
            dbConnection.Open()
            Dim dicTableFlags As Dictionary(Of Guid, Long) = DbPcsSale.GetSaleIDsForTables(dbConnection)
            For Each rtTable In m_blTables
                rtTable.HasSale = dicTableFlags.ContainsKey(rtTable.ID)
            Next
            dbConnection.Close()
        End Using
    End Sub

#End Region

    Partial Public Class TableControl
        Inherits ControlBase

#Region " Properties "

        ''' <summary>
        ''' Declared WithEvents so that assigning the field, including in the constructor, wires
        ''' m_rtTable_PropertyChanged to the current table.
        ''' </summary>
        Private WithEvents m_rtTable As RestaurantTable
        Public Property Table As RestaurantTable
            Get
                Return m_rtTable
            End Get
            Set(value As RestaurantTable)
                ' Reference comparison: assigning the same instance again does not trigger a
                ' redraw.
                If m_rtTable IsNot value Then
                    m_rtTable = value
                    Me.ScheduleRedraw()
                End If
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New(rtTable As RestaurantTable)
            ' Fixed 128 by 128 pixel button size.
            Me.Width = 128
            Me.Height = 128

            m_rtTable = rtTable
        End Sub

#End Region

#Region " Custom Button Draw "

        Protected Overrides Sub Redraw(gGraphics As System.Drawing.Graphics)
            ' Occupied tables draw dark grey with grey text, and free tables draw light blue with
            ' black text. Both get a one-pixel black border.
            If m_rtTable.HasSale Then
                Me.DrawButton(gGraphics, Me.ClientRectangle, m_rtTable.Name,
                    Me.Font, Color.DarkGray, Color.Gray, Color.Black, 1)
            Else
                Me.DrawButton(gGraphics, Me.ClientRectangle, m_rtTable.Name,
                    Me.Font, Color.FromArgb(192, 192, 255), Color.Black, Color.Black, 1)
            End If
        End Sub

        Private Sub m_rtTable_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles m_rtTable.PropertyChanged
            ' Any property change repaints the button, for example a renamed table, but only
            ' HasSale toggles Enabled.
            If e.PropertyName = "HasSale" Then
                Me.Enabled = Not m_rtTable.HasSale
            End If
            ScheduleRedraw()
        End Sub

        ''' <summary>
        ''' Draws the border, background and centred text inside the control's ClientRectangle.
        ''' </summary>
        Private Sub DrawButton(gGraphics As Graphics, rRect As Rectangle, strText As String, fFont As Font, cBackColor As Color, cForeColor As Color, cBorderColor As Color, intBorderSize As Integer)
            Using brBackgound As New SolidBrush(cBackColor), brForeground As New SolidBrush(cForeColor)
                Using pBorder As New Pen(cBorderColor)
                    Using sfFormat As New StringFormat
                        sfFormat.LineAlignment = StringAlignment.Center
                        sfFormat.Alignment = StringAlignment.Center

                        ' Draw Border and Background
                        For intIndex = 0 To intBorderSize - 1
                            ' Each pass draws one ring of the border, inset by intIndex. With a
                            ' border size of 1 on a 128x128 control, one rectangle is drawn at
                            ' (0,0) with size 127x127, because DrawRectangle covers width plus one
                            ' pixel.
                            gGraphics.DrawRectangle(pBorder, New Rectangle(Me.ClientRectangle.X + intIndex,
                                        Me.ClientRectangle.Y + intIndex,
                                        Me.ClientRectangle.Width - intIndex * 2 - 1,
                                        Me.ClientRectangle.Height - intIndex * 2 - 1))
                        Next
                        ' The fill starts inside the border. For the 128x128 example it covers
                        ' (1,1) with size 126x126.
                        gGraphics.FillRectangle(brBackgound, New Rectangle(Me.ClientRectangle.X + intBorderSize,
                            Me.ClientRectangle.Y + intBorderSize,
                            Me.ClientRectangle.Width - intBorderSize * 2,
                            Me.ClientRectangle.Height - intBorderSize * 2))

                        ' Draw Text
                        gGraphics.DrawString(strText, fFont, brForeground, New Rectangle(Me.ClientRectangle.X + intBorderSize,
                            Me.ClientRectangle.Y + intBorderSize,
                            Me.ClientRectangle.Width - intBorderSize * 2,
                            Me.ClientRectangle.Height - intBorderSize * 2), sfFormat)
                    End Using
                End Using
            End Using
        End Sub

#End Region

    End Class

End Class

''' <summary>
''' Observable wrapper around a table record. It raises PropertyChanged only when a property's value
''' really changes.
''' </summary>
Public Class RestaurantTable
    Implements ComponentModel.INotifyPropertyChanged

#Region " Events & Properties "

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private m_gID As Guid
    Property ID As Guid
        Get
            Return m_gID
        End Get
        Set(ByVal value As Guid)
            ' Object.Equals compares the boxed values, so assigning an unchanged value raises no
            ' event.
            If Not Object.Equals(m_gID, value) Then
                m_gID = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_strLocation As String = String.Empty
    Property Location As String
        Get
            Return m_strLocation
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strLocation, value) Then
                m_strLocation = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_strName As String = String.Empty
    Property Name As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strName, value) Then
                m_strName = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_intCapacity As Integer
    Property Capacity As Integer
        Get
            Return m_intCapacity
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(m_intCapacity, value) Then
                m_intCapacity = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_blnHasSale As Boolean = False
    Property HasSale As Boolean
        Get
            Return m_blnHasSale
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnHasSale, value) Then
                m_blnHasSale = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Writes the backing fields directly, so no PropertyChanged events fire during construction
    ''' and HasSale starts False.
    ''' </summary>
    Sub New(ptPosTable As DbPcsPosTable)
        m_gID = ptPosTable.PosTableID
        m_strLocation = ptPosTable.Location
        m_strName = ptPosTable.Name
        m_intCapacity = ptPosTable.Capacity
    End Sub

#End Region

#Region " General Overrides "

    ''' <summary>
    ''' Returns the table name as the text representation.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#End Region

#Region " Utility "

    ''' <summary>
    ''' CallerMemberName fills in the calling property's name. For example, the HasSale setter sends
    ''' "HasSale", which is the name TableControl checks for.
    ''' </summary>
    Private Sub RaisePropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal strProperty As String = Nothing)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strProperty))
    End Sub

#End Region

End Class
