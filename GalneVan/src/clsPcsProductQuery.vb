' Looks up a product's stock level either in the local database or from a remote site's SOAP
' service. Each lookup runs on a BackgroundWorker started by BeginQuery. On completion it stores
' either a result or an exception and moves SearchState to Complete or Errored, raising
' PropertyChanged for each property it changes. GetSites supplies the active remote sites; a query
' with no site reads the local Product table. PcsProductQueryCollection hooks each contained
' query's PropertyChanged as items are inserted, replaced, removed or cleared, and re-raises it as
' ContainedItemChanged. A listener can therefore follow every query through one event.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Collections.ObjectModel

Public Class PcsProductQuery
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Reads the active rows of xDBSynch into Site objects using the three-argument constructor, so
    ''' Password stays Nothing on every site returned.
    ''' </summary>
    Public Shared Function GetSites() As List(Of Site)
        Dim lstSites As New List(Of Site)

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            Dim strCommandText = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL] FROM [xDBSynch] WHERE [DBSynchIsActive] = 1;"

            Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                Using drReader As SqlDataReader = cmdCommand.ExecuteReader
                    Try
                        While drReader.Read
                            ' DirectCast requires the ID column to come back as a Guid, otherwise
                            ' it throws.
                            lstSites.Add(New Site(DirectCast(drReader("DBSynchID"), Guid), drReader("DBSynchSiteName"), drReader("DBSynchURL")))
                        End While
                    Catch
                        Throw
                    Finally
                        drReader.Close()
                    End Try
                End Using
            End Using

            scConnection.Close()
        End Using

        Return lstSites
    End Function

    Private WithEvents m_bwSearchWorker As BackgroundWorker
    ''' <summary>
    ''' Moves to Searching in BeginQuery, then to Complete or Errored when the worker finishes.
    ''' </summary>
    Private m_ssSearchState As SearchStateEnum = SearchStateEnum.NotStarted
    Private m_slSearchResult As PCSWebService.StockLevel
    Private m_eError As Exception

    ''' <summary>
    ''' A Nothing site makes the query read the local database instead of a web service.
    ''' </summary>
    Public Sub New(sSite As Site, strProductCode As String, strProductName As String)
        _Site = sSite
        _ProductCode = strProductCode
        _ProductName = strProductName

        m_bwSearchWorker = New BackgroundWorker
    End Sub

    Public ReadOnly Property Site As Site
    Public ReadOnly Property ProductCode As String
    Public ReadOnly Property ProductName As String

    Public Property SearchState As SearchStateEnum
        Get
            Return m_ssSearchState
        End Get
        Private Set(ByVal value As SearchStateEnum)
            ' Raises PropertyChanged only when the state actually changes.
            If m_ssSearchState <> value Then
                m_ssSearchState = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(SearchState)))
            End If
        End Set
    End Property

    Public Property SearchResult As PCSWebService.StockLevel
        Get
            Return m_slSearchResult
        End Get
        Private Set(value As PCSWebService.StockLevel)
            ' Object.Equals compares by reference unless StockLevel overrides Equals.
            If Not Object.Equals(m_slSearchResult, value) Then
                m_slSearchResult = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(SearchResult)))
            End If
        End Set
    End Property

    Public Property SearchError As Exception
        Get
            Return m_eError
        End Get
        Private Set(value As Exception)
            ' Unlike the other setters, this raises PropertyChanged even when the value is
            ' unchanged.
            m_eError = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(SearchError)))
        End Set
    End Property

    ''' <summary>
    ''' The state is set before the worker starts, so listeners see Searching first. RunWorkerAsync
    ''' throws InvalidOperationException if this query's worker is still busy.
    ''' </summary>
    Public Sub BeginQuery()
        SearchState = SearchStateEnum.Searching
        m_bwSearchWorker.RunWorkerAsync(ProductCode)
    End Sub

    Private Sub m_bwSearchWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_bwSearchWorker.DoWork
        ' Runs on a thread-pool thread. The outcome reaches RunWorkerCompleted only through
        ' e.Result or a thrown exception.
        Dim strProductCode As String = e.Argument
        Dim slResult As PCSWebService.StockLevel = Nothing

        If Me.Site Is Nothing Then
            ' Query this database

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Dim strCommandText = "SELECT [fldProductCode], [fldProductDescription], [fldProductWeightBase], [fldProductPrice], [fldProductValue], [fldProductTax], [fldProductLevel], [fldProductLevelWeight]" & vbCrLf &
                    "FROM [Product]" & vbCrLf &
                    "WHERE [fldProductActive] = 1 AND [fldProductCode] = @ProductCode"

                Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                    ' The product code is passed as a parameter, not concatenated into the SQL
                    ' text.
                    cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode

                    Using drReader As SqlDataReader = cmdCommand.ExecuteReader
                        ' Only the first matching row is used. If no active product has the code,
                        ' the result stays Nothing and the query still completes.
                        If drReader.Read Then
                            slResult = New PCSWebService.StockLevel()
                            slResult.ProductCode = drReader("fldProductCode")
                            slResult.Description = drReader("fldProductDescription")
                            slResult.WeightBased = drReader("fldProductWeightBase")
                            slResult.PriceExTax = drReader("fldProductPrice")
                            ' The inc-tax price is computed only for taxable products. A price of
                            ' 10.00 with a TaxRate of 15 gives 11.50.
                            slResult.PriceIncTax = If(CBool(drReader("fldProductTax")), CDec(drReader("fldProductPrice")) * (1 + (Config.TaxRate / 100)), CDec(drReader("fldProductPrice")))
                            slResult.Cost = drReader("fldProductValue")
                            slResult.Taxable = drReader("fldProductTax")
                            slResult.Quantity = drReader("fldProductLevel")
                            slResult.Weight = drReader("fldProductLevelWeight")
                        End If
                    End Using
                End Using

                scConnection.Close()
            End Using
            e.Result = slResult
        Else
            ' The binding and address are built in code, so the service URL comes from the site
            ' record rather than from configuration.
            Dim bndPcsBinding As New BasicHttpBinding With {.Name = "PCSWebServicesSoap"}
            Dim epaPcsAddress As New EndpointAddress(Me.Site.Url)

            Dim pcsWebService As New PCSWebService.PCSWebServicesSoapClient(bndPcsBinding, epaPcsAddress)
            Try
                pcsWebService.Open()

                ' Invoke the necessary method on the web service to actually find the product
                slResult = pcsWebService.QueryProduct(strProductCode)
                pcsWebService.Close()
            Catch
                ' Abort releases a channel that may be faulted. The rethrow lets the exception
                ' reach RunWorkerCompleted as e.Error.
                pcsWebService.Abort()
                Throw
            End Try

            e.Result = slResult
        End If
    End Sub

    Private Sub m_bwSearchWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_bwSearchWorker.RunWorkerCompleted
        Dim slResult As PCSWebService.StockLevel

        Try
            ' When DoWork threw, the previous SearchResult is left as it was.
            If e.Error IsNot Nothing Then
                SearchError = e.Error
                SearchState = SearchStateEnum.Errored
            Else
                slResult = e.Result
                SearchResult = slResult
                SearchState = SearchStateEnum.Complete
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class

Public Class Site
    Public ReadOnly Property ID As Guid
    Public ReadOnly Property Name As String
    Public ReadOnly Property Url As String
    ''' <summary>
    ''' Set only by the four-argument constructor.
    ''' </summary>
    Public ReadOnly Property Password As String

    Public Sub New(gID As Guid, strName As String, strUrl As String)
        Me._ID = gID
        Me._Name = strName
        Me._Url = strUrl
    End Sub

    Public Sub New(gID As Guid, strName As String, strUrl As String, strPassword As String)
        Me._ID = gID
        Me._Name = strName
        Me._Url = strUrl
        Me._Password = strPassword
    End Sub
End Class

Public Class PcsProductQueryCollection
    Inherits ObservableCollection(Of PcsProductQuery)
    Implements IContainedItemChanged

    ''' <summary>
    ''' Each query starts its own worker, so all lookups run concurrently and finish in any order.
    ''' </summary>
    Public Sub StartQueries()
        For Each pqPcsProductQuery As PcsProductQuery In Me
            pqPcsProductQuery.BeginQuery()
        Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As PcsProductQuery)
        ' Every item in the collection is subscribed exactly once. The overrides below remove the
        ' handler whenever an item leaves, so removed queries stop reporting through this
        ' collection.
        AddHandler item.PropertyChanged, AddressOf OnContentPropertyChanged
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        RemoveHandler Me(index).PropertyChanged, AddressOf OnContentPropertyChanged
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As PcsProductQuery)
        ' Me(index) is still the outgoing item here, because the base replacement happens
        ' afterwards.
        RemoveHandler Me(index).PropertyChanged, AddressOf OnContentPropertyChanged
        AddHandler item.PropertyChanged, AddressOf OnContentPropertyChanged
        MyBase.SetItem(index, item)
    End Sub

    Protected Overrides Sub ClearItems()
        For Each pqPcsProductQuery As PcsProductQuery In Me
            ' Handlers are detached before the base call empties the list. Afterwards the items
            ' could no longer be reached to unsubscribe them.
            RemoveHandler pqPcsProductQuery.PropertyChanged, AddressOf OnContentPropertyChanged
        Next
        MyBase.ClearItems()
    End Sub

    Private Sub OnContentPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Item is the query that changed, and PropertyName is the property it reported.
        RaiseEvent ContainedItemChanged(Me, New ContainedItemChangedEventArgs(sender, e.PropertyName))
    End Sub

    Public Event ContainedItemChanged As IContainedItemChanged.ContainedItemChangedEventHandler Implements IContainedItemChanged.ContainedItemChanged
End Class

Public Class ContainedItemChangedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal objItem As Object, ByVal strPropertyName As String)
        Me._Item = objItem
        Me._PropertyName = strPropertyName
    End Sub

    Public ReadOnly Property Item As Object
    Public ReadOnly Property PropertyName As String
End Class
