' Maps rows of the Customer table to a plain object and writes them back. Load and LoadByID read
' through a SqlDataReader: column positions are resolved once per result set by the nested
' Ordinals class, then passed to a private constructor for each row. A second constructor copies
' from a clsDbCustomer row, and Filter searches the in-memory Cache.Customers collection rather
' than the database. Insert and Update send parameterized commands. Every database method takes a
' caller-supplied connection that must already be open; none of them opens or closes it.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.ComTypes
Imports Valtatia.PosSync

Public Class Customer
#Region " Properties "

    ''' <summary>
    ''' Database identity of the row; Insert fills it in from the new identity value, and Update
    ''' uses it as the only key in its WHERE clause.
    ''' </summary>
    Public Property ID As Long
    Public Property Code As String
    Public Property Name As String
    Public Property Address As String
    Public Property City As String
    Public Property State As String
    Public Property Postcode As String
    Public Property Telephone As String
    Public Property Fax As String
    Public Property Email As String
    Public Property Web As String

    ''' <summary>
    ''' Resolves each column's position by name once per result set, so the per-row constructor can
    ''' index the reader by integer. GetOrdinal throws IndexOutOfRangeException if a name is
    ''' missing, so every column named here must also appear in the SELECT lists of Load and
    ''' LoadByID.
    ''' </summary>
    Private Class Ordinals
        Public Sub New(drReader As SqlDataReader)
            fldCustomerID = drReader.GetOrdinal("fldCustomerID")
            fldCustomerCode = drReader.GetOrdinal("fldCustomerCode")
            fldCustomerName = drReader.GetOrdinal("fldCustomerName")
            fldCustomerAddress = drReader.GetOrdinal("fldCustomerAddress")
            fldCustomerCity = drReader.GetOrdinal("fldCustomerCity")
            fldCustomerState = drReader.GetOrdinal("fldCustomerState")
            fldCustomerPostcode = drReader.GetOrdinal("fldCustomerPostcode")
            fldCustomerTel = drReader.GetOrdinal("fldCustomerTel")
            fldCustomerFax = drReader.GetOrdinal("fldCustomerFax")
            fldCustomerEmail = drReader.GetOrdinal("fldCustomerEmail")
            fldCustomerWeb = drReader.GetOrdinal("fldCustomerWeb")
        End Sub

        Public ReadOnly fldCustomerID As Integer
        Public ReadOnly fldCustomerCode As Integer
        Public ReadOnly fldCustomerName As Integer
        Public ReadOnly fldCustomerAddress As Integer
        Public ReadOnly fldCustomerCity As Integer
        Public ReadOnly fldCustomerState As Integer
        Public ReadOnly fldCustomerPostcode As Integer
        Public ReadOnly fldCustomerTel As Integer
        Public ReadOnly fldCustomerFax As Integer
        Public ReadOnly fldCustomerEmail As Integer
        Public ReadOnly fldCustomerWeb As Integer
    End Class

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves every property at its default, Nothing for strings and 0 for ID; Filter relies on
    ''' this with an object initializer.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' ID, Code and Name are copied without a null check. Each optional column is tested with its
    ''' Is...Null member first, and a null becomes String.Empty rather than Nothing.
    ''' </summary>
    Public Sub New(drCustomer As clsDbCustomer.clsDrCustomer)
        ID = drCustomer.fldCustomerID
        Code = drCustomer.fldCustomerCode
        Name = drCustomer.fldCustomerName
        Address = If(drCustomer.IsfldCustomerAddressNull, String.Empty, drCustomer.fldCustomerAddress)
        City = If(drCustomer.IsfldCustomerCityNull, String.Empty, drCustomer.fldCustomerCity)
        State = If(drCustomer.IsfldCustomerStateNull, String.Empty, drCustomer.fldCustomerState)
        Postcode = If(drCustomer.IsfldCustomerPostcodeNull, String.Empty, drCustomer.fldCustomerPostcode)
        Telephone = If(drCustomer.IsfldCustomerTelNull, String.Empty, drCustomer.fldCustomerTel)
        Fax = If(drCustomer.IsfldCustomerFaxNull, String.Empty, drCustomer.fldCustomerFax)
        Email = If(drCustomer.IsfldCustomerEmailNull, String.Empty, drCustomer.fldCustomerEmail)
        Web = If(drCustomer.IsfldCustomerWebNull, String.Empty, drCustomer.fldCustomerWeb)
    End Sub

    ''' <summary>
    ''' Called only by Load and LoadByID, with ordinals built from the same reader. CLng and CStr
    ''' are applied directly to ID, Code and Name, so a DBNull in those columns raises an
    ''' InvalidCastException. Each optional column goes through ItemIfNull with String.Empty as the
    ''' fallback, so customers loaded here never carry Nothing in those properties.
    ''' </summary>
    Private Sub New(drReader As SqlDataReader,
                    oOrds As Ordinals)
        ID = CLng(drReader(oOrds.fldCustomerID))
        Code = CStr(drReader(oOrds.fldCustomerCode))
        Name = CStr(drReader(oOrds.fldCustomerName))
        Address = CStr(ItemIfNull(drReader, oOrds.fldCustomerAddress, String.Empty))
        City = CStr(ItemIfNull(drReader, oOrds.fldCustomerCity, String.Empty))
        State = CStr(ItemIfNull(drReader, oOrds.fldCustomerState, String.Empty))
        Postcode = CStr(ItemIfNull(drReader, oOrds.fldCustomerPostcode, String.Empty))
        Telephone = CStr(ItemIfNull(drReader, oOrds.fldCustomerTel, String.Empty))
        Fax = CStr(ItemIfNull(drReader, oOrds.fldCustomerFax, String.Empty))
        Email = CStr(ItemIfNull(drReader, oOrds.fldCustomerEmail, String.Empty))
        Web = CStr(ItemIfNull(drReader, oOrds.fldCustomerWeb, String.Empty))
    End Sub

#End Region

#Region " Load "

    ''' <summary>
    ''' Returns one Customer per row of the table, in whatever order the server returns them; an
    ''' empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function Load(scConnection As SqlConnection) As List(Of Customer)
        Dim lstAccounts As New List(Of Customer)

        Dim strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                     "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                     "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb]" & vbNewLine & _
                     "FROM [Customer]"

        Using scCommand = New SqlCommand(strSQL, scConnection)
            Using drReader = scCommand.ExecuteReader
                ' Built after ExecuteReader and before the loop, because ordinals depend on the
                ' column layout of this result set and are the same for every row in it.
                Dim oOrds = New Ordinals(drReader)
                While drReader.Read
                    lstAccounts.Add(New Customer(drReader, oOrds))
                End While
                drReader.Close()
            End Using
        End Using

        Return lstAccounts
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the given ID. If several rows matched, only the first one
    ''' read would be used.
    ''' </summary>
    Public Shared Function LoadByID(lngCustomerID As Long, scConnection As SqlConnection) As Customer
        Dim cCustomer As Customer = Nothing

        Dim strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                     "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                     "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb]" & vbNewLine & _
                     "FROM [Customer]" & vbNewLine & _
                     "WHERE [fldCustomerID] = @fldCustomerID"

        Using scCommand = New SqlCommand(strSQL, scConnection)
            ' BigInt matches the Long ID, so the value is sent without narrowing.
            scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngCustomerID
            Using drReader = scCommand.ExecuteReader
                Dim oOrds = New Ordinals(drReader)
                If drReader.Read Then
                    cCustomer = New Customer(drReader, oOrds)
                End If
                drReader.Close()
            End Using
        End Using

        Return cCustomer
    End Function

#End Region

#Region " Filter "

    ''' <summary>
    ''' Checks each text field in turn and returns True at the first one containing strMatch, using
    ''' the current culture and ignoring case. For example, "smi" matches a Name of "Smith". An
    ''' empty strMatch matches every customer, because IndexOf returns 0 for an empty value. Code
    ''' and Name are passed to IndexOf without a null check, and IndexOf throws on a null source, so
    ''' they must be set; the other fields are tested for Nothing first.
    ''' </summary>
    Private Function SearchMatch(strMatch As String) As Boolean
        If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Code, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
            Return True
        End If
        If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Name, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
            Return True
        End If
        If Address IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Address, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If City IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(City, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If State IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(State, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If Postcode IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Postcode, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If Telephone IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Telephone, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If Fax IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Fax, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If Email IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Email, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If
        If Web IsNot Nothing Then
            If System.Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(Web, strMatch, System.Globalization.CompareOptions.IgnoreCase) >= 0 Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Projects each cached row into a new Customer and keeps those for which SearchMatch succeeds,
    ''' in cache order. Fields are copied as they stand without the String.Empty substitution the
    ''' constructors apply, so optional properties can be Nothing here. The results are separate
    ''' objects, so changing one does not alter the cache row it came from.
    ''' </summary>
    Public Shared Function Filter(strMatch As String) As List(Of Customer)
        Dim lstCustomers As New List(Of Customer)

        For Each cCustomer In Cache.Customers.Select(Function(c) New Customer With {.ID = c.fldCustomerID, .Code = c.fldCustomerCode, .Name = c.fldCustomerName, .Address = c.fldCustomerAddress, .City = c.fldCustomerCity, .State = c.fldCustomerState, .Postcode = c.fldCustomerPostcode, .Telephone = c.fldCustomerTel, .Fax = c.fldCustomerFax, .Email = c.fldCustomerEmail, .Web = c.fldCustomerWeb})
            If cCustomer.SearchMatch(strMatch) Then
                lstCustomers.Add(cCustomer)
            End If
        Next
        Return lstCustomers
    End Function

#End Region

#Region " Insert "

    ''' <summary>
    ''' Runs the INSERT and SELECT SCOPE_IDENTITY() as one batch, so the value returned is the
    ''' identity generated by this insert in this scope. That value is written to cCustomer.ID and
    ''' also returned; cCustomer.ID is ignored as input. Columns that Customer does not model are
    ''' given fixed values: ABN, Contact2 and Points are NULL, Contact1 is set to the name, and
    ''' Active and IsPosCustomer are True.
    ''' </summary>
    Public Shared Function Insert(scConnection As SqlConnection, cCustomer As Customer) As Long

        Dim strSQL As String = "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], " & _
            "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
            "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
            "[fldCustomerActive], [fldCustomerPoints], [IsPosCustomer]) VALUES (@fldCustomerCode, " & _
            "@fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, " & _
            "@fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, " & _
            "@fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, " & _
            "@fldCustomerActive, @fldCustomerPoints, @IsPosCustomer); SELECT SCOPE_IDENTITY();"

        Using scCommand = New SqlCommand(strSQL, scConnection)
            scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = cCustomer.Code
            scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = cCustomer.Name
            ' If() replaces Nothing with DBNull so the column stores NULL. An empty string is
            ' stored as an empty string, so a customer loaded with String.Empty for a NULL column
            ' writes back '' instead of NULL.
            scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = If(cCustomer.Address, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = If(cCustomer.City, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = If(cCustomer.State, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = If(cCustomer.Postcode, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = If(cCustomer.Telephone, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = If(cCustomer.Fax, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = If(cCustomer.Email, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = If(cCustomer.Web, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
            ' The contact column is filled from the customer name, because this class has no
            ' separate contact property.
            scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = cCustomer.Name
            scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
            scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = True
            scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
            scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = True
            ' ExecuteScalar returns the first column of the first row produced, which here is the
            ' SCOPE_IDENTITY value; the INSERT itself yields no rows.
            Dim objCustomerID = scCommand.ExecuteScalar
            ' SCOPE_IDENTITY gives NULL when no identity value was generated in this scope, so
            ' both Nothing and DBNull are treated as failure.
            If objCustomerID IsNot Nothing AndAlso Not TypeOf objCustomerID Is DBNull Then
                cCustomer.ID = CType(objCustomerID, Long)
                Return CType(objCustomerID, Long)
            End If
        End Using

        ' Reached only when no usable identity came back, so a caller never receives a meaningless
        ' ID.
        Throw New Exception("Failed to save new customer to database.")
    End Function

#End Region

#Region " Update "

    ''' <summary>
    ''' Overwrites the ten editable columns of the row whose ID equals cCustomer.ID; the other
    ''' columns that Insert sets stay unchanged. Returns True if at least one row was affected. A
    ''' customer whose ID is still 0 from the parameterless constructor returns False unless a row
    ''' with ID 0 exists.
    ''' </summary>
    Public Shared Function Update(scConnection As SqlConnection, cCustomer As Customer) As Boolean
        Dim strSQL As String = "UPDATE [Customer] SET [fldCustomerCode] = @fldCustomerCode, " & _
            "[fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, " & _
            "[fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, " & _
            "[fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, " & _
            "[fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, " & _
            "[fldCustomerWeb] = @fldCustomerWeb WHERE [fldCustomerID] = @fldCustomerID;"
        Using scCommand = New SqlCommand(strSQL, scConnection)
            ' SqlClient binds parameters by name, so the order in which they are added does not
            ' have to follow their order in the SQL text.
            scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = cCustomer.ID
            scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = cCustomer.Code
            scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = cCustomer.Name
            scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = If(cCustomer.Address, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = If(cCustomer.City, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = If(cCustomer.State, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = If(cCustomer.Postcode, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = If(cCustomer.Telephone, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = If(cCustomer.Fax, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = If(cCustomer.Email, DBNull.Value)
            scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = If(cCustomer.Web, DBNull.Value)
            Return (scCommand.ExecuteNonQuery > 0)
        End Using
    End Function

#End Region

End Class
