' Lets the user pick one active wastage reason and returns it through WastageReason. On load it
' reads the active reasons from the database, binds them to the combo box and preselects the
' reason the caller set. Accept is enabled only while an item is selected, and clicking it stores
' the choice and closes the form with OK.
Imports System.Data.SqlClient

Public Class frmPopupWastageReason

    Private m_lstWastageReasons As List(Of DbPcsPosWastageReason)
    Private _WastageReason As DbPcsPosWastageReason

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property WastageReason As DbPcsPosWastageReason

        Get
            Return _WastageReason
        End Get
        Set(value As DbPcsPosWastageReason)
            _WastageReason = value
        End Set
    End Property

    Private Sub frmPopupWastageReason_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Check form bounds - be nice to small screens
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateData()

        ' This must run after PopulateData, so the bound list already exists to select from.
        cmbWastageReason.SelectedItem = Me.WastageReason

        butAccept.Enabled = cmbWastageReason.SelectedItem IsNot Nothing

    End Sub

    Private Sub cmbWastageReason_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbWastageReason.SelectedIndexChanged

        butAccept.Enabled = cmbWastageReason.SelectedItem IsNot Nothing

    End Sub

    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click

        ' After an OK result, the caller reads the chosen reason from WastageReason.
        Me.WastageReason = DirectCast(cmbWastageReason.SelectedItem, DbPcsPosWastageReason)
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub PopulateData()

        Using objDbConnection As New SqlConnection(g_strConnectionString)

            objDbConnection.Open()

            m_lstWastageReasons = DbPcsPosWastageReason.LoadAllActive(objDbConnection, Nothing)

            objDbConnection.Close()
        End Using

        ' Items are the loaded reason objects, and each is shown by its Text property.
        cmbWastageReason.DataSource = m_lstWastageReasons
        cmbWastageReason.DisplayMember = "Text"

    End Sub

End Class
