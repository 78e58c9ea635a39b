' Stand-in for AxCSDEFTLib.AxCsdEft, the wrapper of the PC-EFTPOS ActiveX control that drives the
' payment terminal (the vendor's control can't be had here). It is a plain terminal: it approves
' what it is given, answers the last transaction and receipt from what it processed, and settles
' the totals of what it processed since the last settlement. Events are raised later on the thread
' that made the call (the UI thread), one step at a time, so that a cancel key can arrive between
' the prompt and the result. Like the real client, which runs beside the POS, it can keep its last
' transaction and its unsettled batch across a restart of the POS: PCEFTPOS_STATE names the file
' (else it keeps them in memory); PCEFTPOS_STEP_DELAY sets the delay between steps in milliseconds.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AxCSDEFTLib

    Public Class _DCsdEftEvents_PrintReceiptEventEvent
        Public receiptType As String
        Public Sub New(strReceiptType As String)
            receiptType = strReceiptType
        End Sub
    End Class

    Public Class AxCsdEft
        Inherits Control
        Implements ISupportInitialize

        Public Event TransactionEvent(sender As Object, e As EventArgs)
        Public Event SettlementEvent(sender As Object, e As EventArgs)
        Public Event DisplaySettlementEvent(sender As Object, e As EventArgs)
        Public Event GetLastTransactionEvent(sender As Object, e As EventArgs)
        Public Event GetLastReceiptEvent(sender As Object, e As EventArgs)
        Public Event SelfTestEvent(sender As Object, e As EventArgs)
        Public Event DisplayEvent(sender As Object, e As EventArgs)
        Public Event PrintReceiptEvent(sender As Object, e As _DCsdEftEvents_PrintReceiptEventEvent)

        ' What the POS sets, and what the terminal answers in the same properties.
        Public Property TxnType As String = ""
        Public Property TxnRef As String = ""
        Public Property AmtPurchase As Decimal
        Public Property AmtCash As Decimal
        Public Property AuthCode As String = ""
        Public Property Success As Boolean
        Public Property LastTxnSuccess As Boolean
        Public Property ResponseText As String = ""
        Public Property Receipt As String = ""
        Public Property PurchaseAnalysisData As String = ""
        Public Property DataField As String = ""
        Public Property CsdReservedString1 As String = ""
        Public Property MessageType As Integer
        Public Property DialogType As String = ""
        Public Property DialogTitle As String = ""
        Public Property PrinterName As String = ""
        Public Property PanSource As String = ""
        Public Property ReceiptAutoPrint As Boolean
        Public Property EnableErrorDialog As Boolean
        Public Property EnableTopmost As Boolean
        ''' <summary>
        ''' OcxState is only stored in this stub; on AxHost, which generated ActiveX wrappers derive
        ''' from, it carries the persisted state the ActiveX control is loaded with when it is
        ''' created.
        ''' </summary>
        Public Property OcxState As AxHost.State

        ''' <summary>Delay between two steps of an operation, in milliseconds.</summary>
        Public Shared Property StepDelay As Integer = CInt(If(Environment.GetEnvironmentVariable("PCEFTPOS_STEP_DELAY"), "50"))

        Public Class Txn
            Public Type, Ref, Auth, Receipt As String
            Public Purchase, Cash As Decimal
            Public Approved As Boolean
        End Class

        Private ReadOnly m_lstSteps As New Queue(Of Action)
        Private WithEvents m_tmrStep As New Timer
        Private m_blnCancelled As Boolean
        Private m_intStan As Integer
        Private m_objLast As Txn
        Private ReadOnly m_lstBatch As New List(Of Txn)

        ''' <summary>What the terminal keeps across a restart of the POS.</summary>
        Public Class State
            Public Stan As Integer
            Public Last As Txn
            Public Batch As List(Of Txn)
        End Class

        Private Shared ReadOnly m_xsState As New Xml.Serialization.XmlSerializer(GetType(State))
        Private ReadOnly m_strStateFile As String = Environment.GetEnvironmentVariable("PCEFTPOS_STATE")

        Public Sub New()
            If String.IsNullOrEmpty(m_strStateFile) OrElse Not IO.File.Exists(m_strStateFile) Then Return
            Using srState As New IO.StreamReader(m_strStateFile)
                Dim stState = CType(m_xsState.Deserialize(srState), State)
                m_intStan = stState.Stan
                m_objLast = stState.Last
                m_lstBatch.AddRange(stState.Batch)
            End Using
        End Sub

        Private Sub SaveState()
            If String.IsNullOrEmpty(m_strStateFile) Then Return
            Using swState As New IO.StreamWriter(m_strStateFile)
                m_xsState.Serialize(swState, New State With {.Stan = m_intStan, .Last = m_objLast, .Batch = m_lstBatch})
            End Using
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, unlike AxHost, which uses EndInit to
        ''' finish setting up the ActiveX control once the form's initialization ends.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub DoTransaction()
            Dim objTxn As New Txn With {.Type = TxnType, .Ref = TxnRef, .Purchase = AmtPurchase, .Cash = If(TxnType = "P", AmtCash, 0)}
            m_blnCancelled = False
            Queue(Sub() Display("PRESENT CARD", ""))
            Queue(Sub()
                      If m_blnCancelled Then
                          Finish(objTxn, False, "OPERATOR CANCELLED")
                      Else
                          m_intStan += 1
                          objTxn.Auth = m_intStan.ToString("000000")
                          Finish(objTxn, True, "APPROVED")
                      End If
                  End Sub)
        End Sub

        Private Sub Finish(objTxn As Txn, blnApproved As Boolean, strResponse As String)
            objTxn.Approved = blnApproved
            objTxn.Receipt = MakeReceipt(objTxn, strResponse)
            m_objLast = objTxn
            If blnApproved Then m_lstBatch.Add(objTxn)
            SaveState()
            Answer(objTxn, blnApproved, strResponse)
            For Each strCopy As String In {"M", "C"}
                Dim strKind As String = strCopy
                Queue(Sub() PrintReceipt(strKind, If(strKind = "M", "MERCHANT COPY", "CUSTOMER COPY") & vbCrLf & objTxn.Receipt))
            Next
            Queue(Sub()
                      Answer(objTxn, blnApproved, strResponse)
                      RaiseEvent TransactionEvent(Me, EventArgs.Empty)
                  End Sub)
        End Sub

        Private Sub Answer(objTxn As Txn, blnSuccess As Boolean, strResponse As String)
            Success = blnSuccess
            TxnType = objTxn.Type
            TxnRef = objTxn.Ref
            AmtPurchase = objTxn.Purchase
            AmtCash = objTxn.Cash
            AuthCode = If(objTxn.Auth, "")
            ResponseText = strResponse
        End Sub

        Private Shared Function MakeReceipt(objTxn As Txn, strResponse As String) As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(If(objTxn.Type = "P", "PURCHASE", "REFUND").PadRight(20) & objTxn.Purchase.ToString("0.00").PadLeft(12))
            If objTxn.Cash <> 0 Then sb.AppendLine("CASH".PadRight(20) & objTxn.Cash.ToString("0.00").PadLeft(12))
            sb.AppendLine("TOTAL".PadRight(20) & (objTxn.Purchase + objTxn.Cash).ToString("0.00").PadLeft(12))
            sb.AppendLine("REF " & objTxn.Ref)
            If objTxn.Auth IsNot Nothing Then sb.AppendLine("AUTH " & objTxn.Auth)
            sb.Append(strResponse)
            Return sb.ToString()
        End Function

        Public Sub DoSettlement()
            m_blnCancelled = False
            Queue(Sub() Display("SETTLEMENT", "IN PROGRESS"))
            Queue(Sub()
                      If m_blnCancelled Then
                          Success = False
                          ResponseText = "OPERATOR CANCELLED"
                          RaiseEvent SettlementEvent(Me, EventArgs.Empty)
                          Return
                      End If
                      Dim decPurchases As Decimal = m_lstBatch.Where(Function(t) t.Type = "P").Sum(Function(t) t.Purchase)
                      Dim decRefunds As Decimal = m_lstBatch.Where(Function(t) t.Type <> "P").Sum(Function(t) t.Purchase)
                      Dim decCash As Decimal = m_lstBatch.Sum(Function(t) t.Cash)
                      Dim strReceipt As String = "SETTLEMENT" & vbCrLf &
                          ("PURCHASES " & m_lstBatch.Where(Function(t) t.Type = "P").Count).PadRight(20) & decPurchases.ToString("0.00").PadLeft(12) & vbCrLf &
                          ("REFUNDS " & m_lstBatch.Where(Function(t) t.Type <> "P").Count).PadRight(20) & decRefunds.ToString("0.00").PadLeft(12) & vbCrLf &
                          "CASH".PadRight(20) & decCash.ToString("0.00").PadLeft(12) & vbCrLf &
                          "NET".PadRight(20) & (decPurchases + decCash - decRefunds).ToString("0.00").PadLeft(12)
                      m_lstBatch.Clear()
                      SaveState()
                      PrintReceipt("S", strReceipt)
                      Queue(Sub()
                                Success = True
                                ResponseText = "SETTLEMENT SUCCESSFUL"
                                AmtPurchase = decPurchases - decRefunds
                                AmtCash = decCash
                                RaiseEvent SettlementEvent(Me, EventArgs.Empty)
                            End Sub)
                  End Sub)
        End Sub

        Public Sub DoSelfTest()
            Queue(Sub()
                      Success = True
                      ResponseText = "SELF TEST OK"
                      RaiseEvent SelfTestEvent(Me, EventArgs.Empty)
                  End Sub)
        End Sub

        Public Sub DoGetLastTransaction()
            Queue(Sub()
                      Success = m_objLast IsNot Nothing
                      If m_objLast Is Nothing Then
                          ResponseText = "NO LAST TRANSACTION"
                      Else
                          Answer(m_objLast, True, "LAST TRANSACTION")
                          LastTxnSuccess = m_objLast.Approved
                      End If
                      RaiseEvent GetLastTransactionEvent(Me, EventArgs.Empty)
                  End Sub)
        End Sub

        Public Sub DoGetLastReceipt()
            Queue(Sub()
                      Success = m_objLast IsNot Nothing
                      If m_objLast Is Nothing Then
                          ResponseText = "NO LAST RECEIPT"
                      Else
                          Answer(m_objLast, True, "LAST RECEIPT")
                          LastTxnSuccess = m_objLast.Approved
                          Receipt = m_objLast.Receipt
                      End If
                      RaiseEvent GetLastReceiptEvent(Me, EventArgs.Empty)
                  End Sub)
        End Sub

        ''' <summary>Shows the terminal's state in a small window of its own.</summary>
        Public Sub DoControlPanel()
            Dim frm As New Form With {.Text = "PC-EFTPOS Control Panel (stand-in)", .Width = 360, .Height = 160}
            frm.Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text =
                "Last transaction: " & If(m_objLast Is Nothing, "none", m_objLast.Ref & " " & If(m_objLast.Approved, "approved", "declined")) & vbCrLf &
                "Unsettled transactions: " & m_lstBatch.Count})
            frm.Show()
        End Sub

        Public Sub DoShowDialog(blnShow As Boolean)
        End Sub

        ''' <summary>A key from the POS in DataField: "0" cancels the operation under way.</summary>
        Public Sub CsdReservedMethod1()
            If DataField = "0" Then m_blnCancelled = True
        End Sub

        Private Sub Display(strLine1 As String, strLine2 As String)
            CsdReservedString1 = "0"
            DataField = strLine1.PadRight(20) & strLine2.PadRight(20)
            RaiseEvent DisplayEvent(Me, EventArgs.Empty)
        End Sub

        Private Sub PrintReceipt(strType As String, strText As String)
            RaiseEvent PrintReceiptEvent(Me, New _DCsdEftEvents_PrintReceiptEventEvent(strType))
            Receipt = strText
            RaiseEvent PrintReceiptEvent(Me, New _DCsdEftEvents_PrintReceiptEventEvent("R"))
        End Sub

        Private Sub Queue(actStep As Action)
            ' The real control has a window of its own, which gives its host form a handle.
            If Not IsHandleCreated Then
                Dim hwndHost As IntPtr = If(Parent, Me).Handle
                CreateHandle()
            End If
            m_lstSteps.Enqueue(actStep)
            m_tmrStep.Interval = StepDelay
            m_tmrStep.Start()
        End Sub

        Private Sub m_tmrStep_Tick(sender As Object, e As EventArgs) Handles m_tmrStep.Tick
            If m_lstSteps.Count = 0 Then
                m_tmrStep.Stop()
            Else
                m_lstSteps.Dequeue()()
            End If
        End Sub

    End Class

End Namespace
