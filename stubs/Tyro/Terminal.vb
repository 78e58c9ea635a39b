' Stand-in for the Tyro payment terminal and its SDK (neither can be had here). A plain card
' terminal: it approves what it is given, keeps the last transaction and its receipt, and settles
' the totals of what it processed since the last settlement. Each call answers later, one step at a
' time, on the caller's synchronization context (the UI thread in a WinForms program), so a cancel
' can arrive between the prompt and the result. stubs/Linkly serves the same terminal over TCP.
' TYRO_STEP_DELAY sets the delay between steps (milliseconds), and TYRO_TERMINAL_STATE names a file
' that keeps the terminal's memory, so that it outlives a till that loses power, as a real terminal's does.

Public Class TerminalResult
    ''' <summary>PURCHASE, REFUND or SETTLEMENT.</summary>
    Public Property Kind As String
    Public Property Approved As Boolean
    Public Property Text As String
    Public Property Reference As String = ""
    Public Property AuthCode As String = ""
    Public Property Amount As Decimal
    Public Property CashOut As Decimal
    Public Property Receipt As String
End Class

''' <summary>What the terminal remembers: its last transaction and the batch not yet settled.</summary>
Public Class TerminalMemory
    Public Property Stan As Integer
    Public Property Last As TerminalResult
    Public Property Batch As New List(Of TerminalResult)
End Class

Public Class Terminal
    Public Event Display(strText As String)
    Public Event Receipt(blnMerchantCopy As Boolean, strText As String)
    Public Event Completed(objResult As TerminalResult)

    ''' <summary>Delay between two steps of an operation, in milliseconds.</summary>
    Public Shared Property StepDelay As Integer = CInt(If(Environment.GetEnvironmentVariable("TYRO_STEP_DELAY"), "50"))

    Private m_blnCancelled As Boolean
    Private ReadOnly m_strStateFile As String = Environment.GetEnvironmentVariable("TYRO_TERMINAL_STATE")
    Private ReadOnly m_xsMemory As New Xml.Serialization.XmlSerializer(GetType(TerminalMemory))
    Private m_objMemory As New TerminalMemory

    Public Sub New()
        If m_strStateFile <> "" AndAlso IO.File.Exists(m_strStateFile) Then
            Using fs As IO.Stream = IO.File.OpenRead(m_strStateFile)
                m_objMemory = CType(m_xsMemory.Deserialize(fs), TerminalMemory)
            End Using
        End If
    End Sub

    Private Sub Remember()
        If m_strStateFile = "" Then Return
        Using fs As IO.Stream = IO.File.Create(m_strStateFile)
            m_xsMemory.Serialize(fs, m_objMemory)
        End Using
    End Sub

    Public Sub Purchase(decAmount As Decimal, decCashOut As Decimal, strReference As String)
        Transact(New TerminalResult With {.Kind = "PURCHASE", .Amount = decAmount, .CashOut = decCashOut, .Reference = strReference})
    End Sub

    Public Sub Refund(decAmount As Decimal, strReference As String)
        Transact(New TerminalResult With {.Kind = "REFUND", .Amount = decAmount, .Reference = strReference})
    End Sub

    ''' <summary>Cancels the operation under way, as the cancel key on the terminal does.</summary>
    Public Sub Cancel()
        m_blnCancelled = True
    End Sub

    Private Sub Transact(objTxn As TerminalResult)
        m_blnCancelled = False
        Run(Sub() RaiseEvent Display("PRESENT CARD"),
            Sub()
                objTxn.Approved = Not m_blnCancelled
                objTxn.Text = If(m_blnCancelled, "CANCELLED", "APPROVED")
                If objTxn.Approved Then
                    m_objMemory.Stan += 1
                    objTxn.AuthCode = m_objMemory.Stan.ToString("000000")
                    m_objMemory.Batch.Add(objTxn)
                End If
                objTxn.Receipt = String.Join(vbCrLf,
                    Line(objTxn.Kind, objTxn.Amount), If(objTxn.CashOut <> 0, Line("CASH OUT", objTxn.CashOut) & vbCrLf, "") &
                    Line("TOTAL", objTxn.Amount + objTxn.CashOut), "REF " & objTxn.Reference, "AUTH " & objTxn.AuthCode, objTxn.Text)
                m_objMemory.Last = objTxn
                Remember()
                RaiseEvent Receipt(True, "MERCHANT COPY" & vbCrLf & objTxn.Receipt)
                RaiseEvent Receipt(False, "CUSTOMER COPY" & vbCrLf & objTxn.Receipt)
            End Sub,
            Sub() RaiseEvent Completed(objTxn))
    End Sub

    Public Sub Settle()
        m_blnCancelled = False
        Run(Sub() RaiseEvent Display("SETTLEMENT IN PROGRESS"),
            Sub()
                Dim objSettle As New TerminalResult With {.Kind = "SETTLEMENT", .Approved = Not m_blnCancelled, .Text = If(m_blnCancelled, "CANCELLED", "SETTLED")}
                If objSettle.Approved Then
                    Dim decPurchases As Decimal = m_objMemory.Batch.Where(Function(t) t.Kind = "PURCHASE").Sum(Function(t) t.Amount)
                    Dim decRefunds As Decimal = m_objMemory.Batch.Where(Function(t) t.Kind = "REFUND").Sum(Function(t) t.Amount)
                    objSettle.Amount = decPurchases - decRefunds
                    objSettle.CashOut = m_objMemory.Batch.Sum(Function(t) t.CashOut)
                    RaiseEvent Receipt(True, String.Join(vbCrLf, "SETTLEMENT", Line("PURCHASES", decPurchases), Line("REFUNDS", decRefunds),
                                                         Line("CASH OUT", objSettle.CashOut), Line("NET", objSettle.Amount + objSettle.CashOut)))
                    m_objMemory.Batch.Clear()
                    Remember()
                End If
                RaiseEvent Completed(objSettle)
            End Sub)
    End Sub

    ''' <summary>Answers the last transaction again, with its customer receipt; declined when there is none.</summary>
    Public Sub RecoverLast()
        Run(Sub()
                If m_objMemory.Last Is Nothing Then
                    RaiseEvent Completed(New TerminalResult With {.Kind = "PURCHASE", .Text = "NO LAST TRANSACTION"})
                Else
                    RaiseEvent Receipt(False, "CUSTOMER COPY" & vbCrLf & m_objMemory.Last.Receipt)
                    RaiseEvent Completed(m_objMemory.Last)
                End If
            End Sub)
    End Sub

    ''' <summary>The terminal's state, as its own menu shows it.</summary>
    Public Function Status() As String
        Return "Last transaction: " & If(m_objMemory.Last Is Nothing, "none", m_objMemory.Last.Kind & " " & m_objMemory.Last.Reference & " " & m_objMemory.Last.Text) & vbCrLf &
               "Unsettled transactions: " & m_objMemory.Batch.Count
    End Function

    Private Shared Function Line(strLabel As String, decValue As Decimal) As String
        Return strLabel.PadRight(20) & decValue.ToString("0.00", Globalization.CultureInfo.InvariantCulture).PadLeft(12)
    End Function

    Private Async Sub Run(ParamArray aactSteps As Action())
        For Each actStep As Action In aactSteps
            Await Task.Delay(StepDelay)
            actStep()
        Next
    End Sub
End Class
