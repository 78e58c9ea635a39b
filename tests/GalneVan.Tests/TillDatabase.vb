Imports System.Data.SqlClient
Imports System.IO
Imports Valtatia.DatabaseUpgrade

''' <summary>
''' A till database for the tests: the SQL Server stand-in started in-process, a fresh database
''' built by the upgrade from the schema that the program embeds (as frmDatabaseUpgrade builds it),
''' and the program's connection string pointed at it.
''' </summary>
Public NotInheritable Class TillDatabase
    Private Shared ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "galnevan-tests-" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Port As Integer = SqlServer.Program.Start(0, DataDir, New String() {}, 1434)

    Private Sub New()
    End Sub

    ''' <summary>Makes a new, upgraded database, points g_strConnectionString at it and returns its connection string.</summary>
    Public Shared Function Create() As String
        Dim strConnection As String = "Data Source=127.0.0.1," & Port & ";Initial Catalog=PCS" & Guid.NewGuid().ToString("N") & ";User ID=sa;Password=pw"
        Dim dTarget As Database
        Using srSchema As New StreamReader(GetType(GalneVan.ConfigManager).Assembly.GetManifestResourceStream("GalneVan.PCSDatabase.xml"))
            dTarget = Schema.LoadSchemaFromString(srSchema.ReadToEnd())
        End Using
        Dim uoOptions As New UpgradeOptions With {.TablesAddNew = True, .ColumnsAddNew = True, .ColumnsAlterDataType = True, .ColumnsSetDefaultValue = True, .ColumnsSetNullable = True, .ColumnsSetIdentity = True, .PrimaryKeysAddNew = True, .PrimaryKeysRemoveOld = True, .IndexesAddNew = True, .IndexesAdjustExisting = True}
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Using stTransaction = scConnection.BeginTransaction()
                For Each strScript In Schema.GenerateUpgradeScripts(Schema.GetDatabaseSchema(scConnection, stTransaction), dTarget, New List(Of String), uoOptions)
                    Using scCommand As New SqlCommand(strScript, scConnection, stTransaction)
                        scCommand.ExecuteNonQuery()
                    End Using
                Next
                stTransaction.Commit()
            End Using
        End Using
        GalneVan.modGlobals.g_strConnectionString = strConnection
        Return strConnection
    End Function

    ''' <summary>The sale screen's own (private) SaleManager, which its actions run through: set or read by the tests.</summary>
    Public Shared ReadOnly ScreenSaleManager As Reflection.PropertyInfo = GetType(GalneVan.frmSaleSalesScreen).GetProperty("m_smSaleManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>Raises a control's Click as a press of it does (for controls without PerformClick).</summary>
    Public Shared Sub Click(cControl As Windows.Forms.Control)
        GetType(Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cControl, {EventArgs.Empty})
    End Sub

    ''' <summary>Pumps the UI thread's messages until blnDone holds, for at most ten seconds (the forms load asynchronously).</summary>
    Public Shared Function WaitFor(blnDone As Func(Of Boolean)) As Boolean
        Dim swWait = Stopwatch.StartNew()
        Do Until blnDone() OrElse swWait.ElapsedMilliseconds > 10000
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return blnDone()
    End Function
End Class
