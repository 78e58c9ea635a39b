Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Valtatia.DatabaseUpgrade

''' <summary>
''' Informs the user that the databases are being upgraded
''' </summary>
Public Class frmDatabaseUpgrade

    Private WithEvents m_bwUpgrade As BackgroundWorker
    ''' <summary>
    ''' Both logs stay Nothing until the upgrade succeeds, and a skipped database leaves its log
    ''' Nothing.
    ''' </summary>
    Private m_lstPcsChangeLog As List(Of String)
    Private m_lstSmsChangeLog As List(Of String)

    Public Property PCSConnectionString As String
    Public Property SMSConnectionString As String

    Public ReadOnly Property PCSChangeLog As List(Of String)
        Get
            Return m_lstPcsChangeLog
        End Get
    End Property

    Public ReadOnly Property SMSChangeLog As List(Of String)
        Get
            Return m_lstSmsChangeLog
        End Get
    End Property

#Region " Form Events "

    Private Sub frmDatabaseUpgrade_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Start the database upgrade process
        Me.m_bwUpgrade = New BackgroundWorker
        Me.m_bwUpgrade.WorkerReportsProgress = True
        ' There is no cancellation and the form has no control box, so the dialog stays open until
        ' the worker finishes.
        Me.m_bwUpgrade.WorkerSupportsCancellation = False
        ' The worker starts as soon as the form loads, so both connection strings must be set
        ' before the form is shown. Nothing skips that database.
        Me.m_bwUpgrade.RunWorkerAsync()
    End Sub

    Private Sub timCloseTimer_Tick(sender As Object, e As EventArgs) Handles timCloseTimer.Tick
        ' Close this form
        timCloseTimer.Enabled = False
        ' Setting DialogResult closes the dialog one timer interval (1000 ms) after success, which
        ' leaves the final status visible briefly. The timer is stopped first so it cannot fire
        ' again.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub m_bwUpgrade_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_bwUpgrade.DoWork
        ' Give the user some feedback while the schema loads
        Dim res1 As UpgradeResult = Nothing
        Dim res2 As UpgradeResult = Nothing
        ' Text-only statuses carry zero counts, which empties the bar while a step has no
        ' measurable progress.
        Me.m_bwUpgrade.ReportProgress(0, New Status("Loading schema..."))

        ' Load the schema
        Dim dNewPcsDatabase As Database = Me.LoadSchema("PCSDatabase.xml")
        Dim dNewSmsDatabase As Database = Me.LoadSchema("SMSDatabase.xml")

        ' Do the PCS first
        If Me.PCSConnectionString IsNot Nothing Then
            Me.m_bwUpgrade.ReportProgress(0, New Status("Connecting to PCS database..."))
            Using scConnection As New SqlClient.SqlConnection(Me.PCSConnectionString)
                scConnection.Open()
                ' An exception before Commit disposes the transaction uncommitted, which rolls
                ' back this database's changes and reaches RunWorkerCompleted as e.Error.
                Using stTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction
                    ' Perform the upgrade action
                    res1 = Me.PerformUpgrade(scConnection, stTransaction, dNewPcsDatabase)

                    ' Commit
                    stTransaction.Commit()
                End Using
                scConnection.Close()
            End Using
        End If

        ' Do the SMS next
        If Me.SMSConnectionString IsNot Nothing Then
            ' PCS is already committed by this point, so a failure here rolls back only the SMS
            ' changes and leaves PCS upgraded.
            Me.m_bwUpgrade.ReportProgress(0, New Status("Connecting to SMS database..."))
            Using scConnection As New SqlClient.SqlConnection(Me.SMSConnectionString)
                scConnection.Open()
                Using stTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction
                    ' Perform the upgrade action
                    res2 = Me.PerformUpgrade(scConnection, stTransaction, dNewSmsDatabase)

                    ' Commit
                    stTransaction.Commit()
                End Using
                scConnection.Close()
            End Using
        End If

        ' Deliver result
        Dim intActions As Integer = If(res1 Is Nothing, 0, res1.ActionsPerformed) + If(res2 Is Nothing, 0, res2.ActionsPerformed)
        Me.m_bwUpgrade.ReportProgress(0, New Status("Upgrade complete. " & intActions & " actions performed.", 1, 1))
        ' The item order, PCS then SMS, must match the unpacking in RunWorkerCompleted. A database
        ' with no connection string yields Nothing.
        e.Result = (If(res1 Is Nothing, Nothing, res1.ChangeLog), If(res2 Is Nothing, Nothing, res2.ChangeLog))
    End Sub

    Private Sub m_bwUpgrade_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles m_bwUpgrade.ProgressChanged
        ' Update the interface
        Dim tsStatus As Status = DirectCast(e.UserState, Status)
        Me.lblStatus.Text = tsStatus.Text
        ' Maximum is set before Value so the new value always falls within range. With four
        ' scripts the bar steps through 0 to 3 of 4, then the final 1 of 1 fills it.
        Me.pbProgress.Maximum = tsStatus.TotalStatements
        Me.pbProgress.Value = tsStatus.CurrStatement
    End Sub

    Private Sub m_bwUpgrade_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_bwUpgrade.RunWorkerCompleted
        ' If there's no error, wait a few seconds then close. Otherwise,
        ' provide feedback to the user and cancel
        If e.Error Is Nothing Then
            ' Starting the timer before the logs are copied is harmless, because its tick runs on
            ' this same UI thread only after this handler returns.
            Me.timCloseTimer.Enabled = True

            ' Get the change log
            Dim tplChangeLog As (List(Of String), List(Of String)) = If(e.Result Is Nothing, Nothing, DirectCast(e.Result, (List(Of String), List(Of String))))
            Me.m_lstPcsChangeLog = tplChangeLog.Item1
            Me.m_lstSmsChangeLog = tplChangeLog.Item2
        Else
            MessageBox.Show(Me, "Failed to upgrade databases. Please try again, or contact your software vendor." & vbNewLine & vbNewLine & e.Error.GetType.ToString & ": " & e.Error.Message, "Upgrade Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The change logs stay Nothing when the upgrade fails.
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

#End Region

#Region " Upgrade Methods "

    ''' <summary>
    ''' Resource names carry the root namespace prefix, so renaming the namespace or the XML files
    ''' breaks the lookup. The stream is disposed on return, so Schema.LoadSchema must finish
    ''' reading it before returning.
    ''' </summary>
    Private Function LoadSchema(ByVal strResource As String) As Database
        ' Load the schema from the resource
        Using smSchema As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("GalneVan." & strResource)
            Return Schema.LoadSchema(smSchema)
        End Using
    End Function

    ''' <summary>
    ''' Performs database upgrade script generation and execution on the given database,
    ''' and returns the number of upgrade actions performed
    ''' </summary>
    Private Function PerformUpgrade(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal dNewDatabase As Database) As UpgradeResult
        ' Generate the change log
        Dim lstChangeLog As New List(Of String)

        ' Generate the scripts
        Me.m_bwUpgrade.ReportProgress(0, New Status("Examining database..."))

        ' Load the database schema
        Dim dDatabase As Database = Schema.GetDatabaseSchema(scConnection, stTransaction)

        ' Configure the upgrade options
        Me.m_bwUpgrade.ReportProgress(0, New Status("Generating actions..."))
        ' Foreign keys are never added, changed or removed, and existing indexes are never
        ' dropped. Obsolete primary keys are removed.
        Dim uoOptions As New UpgradeOptions With {.TablesAddNew = True, .ColumnsAddNew = True, .ColumnsAlterDataType = True, .ColumnsSetDefaultValue = True, .ColumnsSetNullable = True, .ColumnsSetIdentity = True, .PrimaryKeysAddNew = True, .PrimaryKeysRemoveOld = True, .ForeignKeysAddNew = False, .ForeignKeysAdjustExisting = False, .ForeignKeysRemoveOld = False, .IndexesAddNew = True, .IndexesAdjustExisting = True, .IndexesRemoveOld = False}

        ' Generate the list of actions
        Dim lstScripts As List(Of String) = Schema.GenerateUpgradeScripts(dDatabase, dNewDatabase, lstChangeLog, uoOptions)

        ' Run the scripts
        Dim intActions As Integer
        ' Scripts run in generated order on the shared transaction. The first failure ends the
        ' loop, and nothing from this database is committed.
        For intCount = 0 To lstScripts.Count - 1
            ' Give the user some feedback
            Me.m_bwUpgrade.ReportProgress(0, New Status("Performing action " & intCount + 1 & " of " & lstScripts.Count & "...", intCount, lstScripts.Count))

            ' Create a command for this script
            Using cmdUpgrade As New SqlClient.SqlCommand(lstScripts(intCount), scConnection, stTransaction)
                ' Allows each script 300 seconds instead of the 30-second default.
                cmdUpgrade.CommandTimeout = 300

                ' Execute this SQL
                cmdUpgrade.ExecuteNonQuery()
            End Using

            ' Track the number of actions performed
            intActions += 1
        Next

        ' Return the result
        Return New UpgradeResult(intActions, lstChangeLog)
    End Function

#End Region

#Region " Status Class "

    ''' <summary>
    ''' Immutable progress message passed from the worker to the UI thread.
    ''' </summary>
    Private Class Status

        Public ReadOnly Property Text As String

        Public ReadOnly Property CurrStatement As Integer
        Public ReadOnly Property TotalStatements As Integer

        Public Sub New(ByVal strText As String)
            ' Just the status text
            Me.Text = strText
        End Sub

        Public Sub New(ByVal strText As String, ByVal intCount As Integer, ByVal intTotal As Integer)
            ' Also track progress
            Me.Text = strText
            Me.CurrStatement = intCount
            Me.TotalStatements = intTotal
        End Sub

    End Class

#End Region

#Region " UpgradeResult Class "

    ''' <summary>
    ''' Per-database outcome. ActionsPerformed equals the script count, because a failing script
    ''' throws before this result is built.
    ''' </summary>
    Private Class UpgradeResult

        Public ReadOnly Property ActionsPerformed As Integer
        Public ReadOnly Property ChangeLog As List(Of String)

        Public Sub New(ByVal intActionsPerformed As Integer, ByVal lstChangeLog As List(Of String))
            ' Basic class to track upgrade result
            Me.ActionsPerformed = intActionsPerformed
            Me.ChangeLog = lstChangeLog
        End Sub

    End Class

#End Region

End Class
