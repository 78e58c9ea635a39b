' Modal dialog for picking product types. On load it reads all active product types from the
' database into a checked list box and ticks those whose IDs are already in TypeFilter. On OK it
' rebuilds TypeFilter from the ticked items. Callers set TypeFilter before showing the form and
' read it after DialogResult.OK.
Imports System.Data.SqlClient

Public Class frmProductQueryTypeFilterEditor
    Private m_lstFields As List(Of ProductType)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Starts empty, so without an assignment nothing is pre-ticked. A list the caller assigns is
    ''' the same object that the OK handler clears and refills.
    ''' </summary>
    Public Property TypeFilter() As List(Of Integer) = New List(Of Integer)

    Private Sub frmSearchScreenSettingsEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_lstFields = ProductType.GetList()

        clbTypes.DataSource = m_lstFields
        clbTypes.DisplayMember = "Name"

        ' Ticks by index, which relies on the list box keeping the order of m_lstFields, its data
        ' source.
        For i As Integer = 0 To m_lstFields.Count - 1
            If TypeFilter.Contains(m_lstFields(i).ID) Then
                clbTypes.SetItemChecked(i, True)
            End If
        Next
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' Set the form's return value and close the form.
        TypeFilter.Clear()
        For Each ptType As ProductType In clbTypes.CheckedItems
            TypeFilter.Add(ptType.ID)
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' Don't set the form's return value; close the form.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Class ProductType
        Private Sub New(ByVal ptProductType As DbPcsProductType)
            _ID = ptProductType.fldProductTypeID
            _Name = ptProductType.fldProductTypeDescription
        End Sub

        Public Shared Function GetList() As List(Of ProductType)
            Dim lstList As New List(Of ProductType)

            ' The connection is opened only for this load, and Using disposes it even if loading
            ' throws.
            Using cn As New SqlConnection(g_strConnectionString)
                cn.Open()

                For Each ptProductType As DbPcsProductType In DbPcsProductType.LoadAllActive(cn, Nothing)
                    lstList.Add(New ProductType(ptProductType))
                Next

                cn.Close()
            End Using

            Return lstList
        End Function

        Public ReadOnly Property ID() As Integer
            Get
                Return _ID
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        Private _ID As Integer
        Private _Name As String
    End Class
End Class
