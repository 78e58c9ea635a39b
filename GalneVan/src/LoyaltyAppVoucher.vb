' Builds a loyalty voucher image for a transaction from a layout template held in the database.
' Construction loads every file record into a name-keyed dictionary and parses the named template
' from it. The same dictionary then answers the layout's RequestFile event during rendering.
' Rendering adds a blurb and an expiry date to the transaction's data.
Imports System.Data.SqlClient
Imports Valtatia.LoyaltyAppApi

Public Class LoyaltyAppVoucher
    Private WithEvents m_lalLayout As LoyaltyAppLayout
    ''' <summary>
    ''' Kept after construction so ReplaceLayout and RequestFile can look files up by name without
    ''' going back to the database.
    ''' </summary>
    Private m_dicFiles As Dictionary(Of String, LoyaltyAppFile)
    Public Property Transaction As Transaction

    Public Sub New(ByVal strTemplate As String, tTransaction As Transaction)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            m_dicFiles = LoyaltyAppFile.LoadDictionary(scConnection)

            scConnection.Close()
        End Using

        ' The Dictionary indexer throws KeyNotFoundException if no file has the template's name.
        m_lalLayout = LoyaltyAppLayout.Load(m_dicFiles(strTemplate).FileData)
        Me.Transaction = tTransaction
    End Sub

    ''' <summary>
    ''' Uses the caller's connection and leaves it in whatever state it was given.
    ''' </summary>
    Public Sub New(ByVal scConnection As SqlConnection, ByVal strTemplate As String, ByVal tTransaction As Transaction)
        m_dicFiles = LoyaltyAppFile.LoadDictionary(scConnection)
        m_lalLayout = LoyaltyAppLayout.Load(m_dicFiles(strTemplate).FileData)
        Me.Transaction = tTransaction
    End Sub

    Public Sub ReplaceLayout(ByVal strTemplate As String)
        m_lalLayout = LoyaltyAppLayout.Load(m_dicFiles(strTemplate).FileData)
    End Sub

    Public Function RenderReceptBitmap(intWidth As Integer) As Bitmap
        Dim dicData As Dictionary(Of String, Object) = LoyaltyAppLayout.GetDataFromTransaction(Transaction, Config.SiteName)

        dicData.Add("Blurb", Config.LoyaltyVoucherBlurb)
        ' Expiry is the local transaction time plus seven days, so a sale at 10:00 on day 1 gives
        ' 10:00 on day 8.
        dicData.Add("Expiry", Transaction.TransactionTimestamp.ToLocalTime.AddDays(7))

        Return m_lalLayout.Render(intWidth, dicData)
    End Function

    Private Sub m_lalLayout_RequestFile(sender As Object, e As RequestFileEventArgs) Handles m_lalLayout.RequestFile
        e.Bytes = m_dicFiles(e.FileName).FileData
    End Sub
End Class
