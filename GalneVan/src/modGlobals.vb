Imports Valtatia.EberApi
Imports BradaNor
Imports System.Data.SqlClient
Imports Barcoding
Imports Valtatia.SMSInternational
Imports Tyro

Module modGlobals

	Public Settings As clsSettings

    Public g_strConnectionString As String			    'Connection String for database
    Public g_strSmsConnectionString As String           'Connection string for external sms database

    ' One or more sort columns, as the two patterns below use them.
    Private Const ms_strOrderByColumns As String = "(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*"
    ' A sort clause that the data classes accept: a comma-separated list of column names, each plain or
    ' in square brackets, optionally dotted, each optionally followed by ASC or DESC; an empty text matches.
    Public Const g_strOrderByListPattern As String = "^\s*(?:" & ms_strOrderByColumns & ")?$"
    ' The same list with at least one column: an empty or blank text does not match.
    Public Const g_strOrderByColumnListPattern As String = "^\s*" & ms_strOrderByColumns & "$"

	' User permissions for the current operator
	Public g_psOperatorPermissions As New PermissionSet				'Current operator permissions
	Public g_intOperatorCode As Integer									'Code for operator currently logged in.  0 = no one logged in
    Public g_strOperatorUserName As String

	Public g_blnOperatorExpiryEnabled As Boolean			'Setting to determine whether EBER tokens expire for this operator
	Public g_tsOperatorExpiry As TimeSpan					'Time taken to tokens to expire, if expiry enabled

    Public g_lngShiftID As Long                             'Current shift ID

    Public g_intTransactionStateIDSold As Integer           'ID of TransactionState Sold

	Public WithEvents g_objEFTPOS As IEftposProvider					'Handle to the EFT-POS driver

	Public g_lpLabelPrinter As LabelPrinter

    Public ReadOnly g_objDisplayManager As New DisplayManager           'Manages multiple display forms (popups etc)

    Private m_cConfig As ConfigManager

    Public ReadOnly Property Config As ConfigManager
        Get
            ' Created on first access, so reads made before LoadConfig runs get this same instance
            ' rather than Nothing.
            If m_cConfig Is Nothing Then
                m_cConfig = New ConfigManager
            End If

            Return m_cConfig
        End Get
    End Property

    Public ReadOnly Property POSVersion As Version
        Get
            Return My.Application.Info.Version
        End Get
    End Property

    Public ReadOnly Property NMIVersion As Version
        Get
            ' A fixed value, independent of the assembly version returned by POSVersion.
            Return New Version(2, 90, 1, 0)
        End Get
    End Property

    Public Sub InitializeTransactionState()
        ' -1 means not found yet. Each of the three passes below runs only while it is still -1.
        g_intTransactionStateIDSold = -1

        Using cn As New SqlConnection(g_strConnectionString)

            cn.Open()

            Dim tranStateList As List(Of DbPcsTransactionState) = DbPcsTransactionState.LoadAll(cn, Nothing)

            '=== SOLD STATE ===

            'Try to find a Sold state, preferrably an active one
            For Each ts In tranStateList
                ' ToUpper makes the match case-insensitive, so "sold" or "SOLD" also counts. The
                ' first active match wins.
                If ts.fldTransactionStateDescription.ToUpper = "SOLD" Then
                    If ts.fldTransactionStateActive = True Then
                        g_intTransactionStateIDSold = ts.fldTransactionStateID
                        Exit For
                    End If
                End If
            Next

            'If we still haven't found a Sold state, find an inactive Sold and activate it
            If g_intTransactionStateIDSold = -1 Then
                ' Only reached when no active Sold exists. The first inactive one is switched on
                ' and saved rather than duplicated.
                For Each ts In tranStateList
                    If ts.fldTransactionStateDescription.ToUpper = "SOLD" Then
                        If ts.fldTransactionStateActive = False Then
                            ts.fldTransactionStateActive = True
                            ts.Save(cn, Nothing)

                            g_intTransactionStateIDSold = ts.fldTransactionStateID
                            Exit For
                        End If
                    End If
                Next
            End If

            'If we STILL haven't found a Sold state, create one
            If g_intTransactionStateIDSold = -1 Then
                Dim ts As New DbPcsTransactionState
                ts.fldTransactionStateDescription = "Sold"
                ts.fldTransactionStateActive = True
                ts.Save(cn, Nothing)

                ' Read after Save, so this takes whatever ID Save assigned to the new row.
                g_intTransactionStateIDSold = ts.fldTransactionStateID
            End If

            cn.Close()
        End Using
    End Sub

    Private Sub g_objEFTPOS_PrintReceipt(sender As Object, e As PrintReceiptEventArgs) Handles g_objEFTPOS.PrintReceipt

        Log.LogDebug($"PrintReceipt({e.Type}) in POS")

        Using toTrace As New TraceObject
            Try
                Dim aReceiptToPrint As New List(Of String)

                ' Splitting on LF and stripping CR gives the same lines for CRLF and LF text. For
                ' example, "A" & vbCrLf & "B" prints two lines, "A" and "B".
                For Each strLine In e.Receipt.Split(vbLf)
                    aReceiptToPrint.Add(strLine.Replace(vbCr, ""))
                Next

                ' Customer and merchant copies each depend on their own config flag. Any other
                ' receipt type always prints.
                Select Case e.Type
                    Case ReceiptType.Customer
                        If Config.EftposPrintCustomerReceipt Then
                            PosHardware.ReceiptPrint1(aReceiptToPrint, Nothing, g_objDisplayManager.PrimaryForm)
                        End If
                    Case ReceiptType.Merchant
                        If Config.EftposPrintMerchantReceipt Then
                            PosHardware.ReceiptPrint1(aReceiptToPrint, Nothing, g_objDisplayManager.PrimaryForm)
                        End If
                    Case Else
                        PosHardware.ReceiptPrint1(aReceiptToPrint, Nothing, g_objDisplayManager.PrimaryForm)
                End Select
            Catch ex As Exception
                toTrace.Exception(ex)
            End Try
        End Using
    End Sub

End Module
