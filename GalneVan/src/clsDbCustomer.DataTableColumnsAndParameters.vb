' Defines the typed Customer table and the shared helpers that build SqlParameters and read
' customer data. Each Param helper returns a SqlParameter named "@" plus a column name, typed to
' match that column; the Like helpers return a contains-pattern instead. LookupDataTableFromTable
' uses the same parameters without a database: it strips the "@" from each name, treats the rest
' as a column name, builds a DataTable.Select filter and copies the matching rows into a new
' clsDtCustomer. GetCustomerDictionary reads every customer's ID and name straight from the
' database into a dictionary.
Imports System.Data.SqlClient
Imports Valtatia.Logging.clsLogging
Imports GalneVan.clsDbCustomer.clsDtCustomer
Imports System.Globalization


Partial Public NotInheritable Class clsDbCustomer

    Partial Public Class clsDtCustomer
        Inherits TypedTableBase(Of clsDrCustomer)

        ''' <summary>
        ''' Each field backs one of the read-only Column properties below. Those properties return
        ''' the field without any check, so a caller gets Nothing until the field has been set.
        ''' </summary>
        Private m_dcfldCustomerID As DataColumn
        Private m_dcfldCustomerCode As DataColumn
        Private m_dcfldCustomerName As DataColumn
        Private m_dcfldCustomerAddress As DataColumn
        Private m_dcfldCustomerCity As DataColumn
        Private m_dcfldCustomerState As DataColumn
        Private m_dcfldCustomerPostcode As DataColumn
        Private m_dcfldCustomerTel As DataColumn
        Private m_dcfldCustomerFax As DataColumn
        Private m_dcfldCustomerEmail As DataColumn
        Private m_dcfldCustomerWeb As DataColumn
        Private m_dcfldCustomerABN As DataColumn
        Private m_dcfldCustomerContact1 As DataColumn
        Private m_dcfldCustomerContact2 As DataColumn
        Private m_dcfldCustomerActive As DataColumn
        Private m_dcfldCustomerPoints As DataColumn
        Private m_dcIsPosCustomer As DataColumn
        Private m_dcPosDiscountTypeID As DataColumn
        Private m_dcPosDiscountReasonID As DataColumn
        ''' <summary>
        ''' Names the table "Customer" before initialisation. InitClass runs between BeginInit and
        ''' EndInit, so the DataTable defers the setup it batches until EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Customer"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub
        ''' <summary>
        ''' Copies settings from an untyped table but not its columns or rows. table.DataSet must
        ''' not be Nothing, because all three comparisons dereference it. CaseSensitive, Locale and
        ''' Namespace are set only where the table differs from its DataSet, so an unset value keeps
        ''' following the DataSet. Locale is compared by its string name.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        ''' <summary>
        ''' The base constructor restores the serialized table first, and InitVars then runs against
        ''' that restored state.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub
        ''' <summary>
        ''' Each of these properties returns its stored DataColumn as is; none of them creates or
        ''' looks up a column.
        ''' </summary>
        Public ReadOnly Property fldCustomerIDColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerID
            End Get
        End Property
        Public ReadOnly Property fldCustomerCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerCode
            End Get
        End Property
        Public ReadOnly Property fldCustomerNameColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerName
            End Get
        End Property
        Public ReadOnly Property fldCustomerAddressColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerAddress
            End Get
        End Property
        Public ReadOnly Property fldCustomerCityColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerCity
            End Get
        End Property
        Public ReadOnly Property fldCustomerStateColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerState
            End Get
        End Property
        Public ReadOnly Property fldCustomerPostcodeColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerPostcode
            End Get
        End Property
        Public ReadOnly Property fldCustomerTelColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerTel
            End Get
        End Property
        Public ReadOnly Property fldCustomerFaxColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerFax
            End Get
        End Property
        Public ReadOnly Property fldCustomerEmailColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerEmail
            End Get
        End Property
        Public ReadOnly Property fldCustomerWebColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerWeb
            End Get
        End Property
        Public ReadOnly Property fldCustomerABNColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerABN
            End Get
        End Property
        Public ReadOnly Property fldCustomerContact1Column() As DataColumn
            Get
                Return Me.m_dcfldCustomerContact1
            End Get
        End Property
        Public ReadOnly Property fldCustomerContact2Column() As DataColumn
            Get
                Return Me.m_dcfldCustomerContact2
            End Get
        End Property
        Public ReadOnly Property fldCustomerActiveColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerActive
            End Get
        End Property
        Public ReadOnly Property fldCustomerPointsColumn() As DataColumn
            Get
                Return Me.m_dcfldCustomerPoints
            End Get
        End Property
        Public ReadOnly Property IsPosCustomerColumn() As DataColumn
            Get
                Return Me.m_dcIsPosCustomer
            End Get
        End Property
        Public ReadOnly Property PosDiscountTypeIDColumn() As DataColumn
            Get
                Return Me.m_dcPosDiscountTypeID
            End Get
        End Property
        Public ReadOnly Property PosDiscountReasonIDColumn() As DataColumn
            Get
                Return Me.m_dcPosDiscountReasonID
            End Get
        End Property
        ''' <summary>
        ''' Counts every entry in Rows, which includes rows marked Deleted that have not yet been
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        ''' <summary>
        ''' The index is zero-based into Rows, and an out-of-range index throws from the collection.
        ''' The cast throws InvalidCastException if a row is not a clsDrCustomer.
        ''' </summary>
        Public Default ReadOnly Property Item(index As Integer) As clsDrCustomer
            Get
                Return CType(Me.Rows(index), clsDrCustomer)
            End Get
        End Property
        Public Event CustomerRowChanging As CustomerRowChangeEventHandler
        Public Event CustomerRowChanged As CustomerRowChangeEventHandler
        Public Event CustomerRowDeleting As CustomerRowChangeEventHandler
    End Class

    ''' <summary>
    ''' Lookup a set of rows matching the specified parameters.
    ''' </summary>
    ''' <param name="aspParams">Parameters containing the field values of the rows to lookup</param>
    ''' <returns>Return a table holding the matching rows.</returns>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtCustomer, ParamArray aspParams() As SqlParameter) As clsDtCustomer

        ' The trace object wraps the whole filter, so any exception raised inside is logged
        ' through it before being rethrown.
        Using otrace As New modPerformance.TraceObject()

            ' Collects one "column = literal" clause per parameter; the clauses are joined with
            ' AND below.
            Dim alstParams As List(Of String) = New List(Of String)
            Dim drRows As clsDrCustomer()
            Dim dtRtn As clsDtCustomer

            Try
                ' The result is always a new, separate table; the source table is only read, never
                ' changed.
                dtRtn = New clsDtCustomer

                For Each spParam In aspParams
                    ' The name must start with "@", because each branch below drops the first
                    ' character with Substring(1) to get the column name.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Select datatype
                    If TypeOf (spParam.Value) Is String Then
                        ' Single quotes are doubled so the value stays one literal. For example,
                        ' @fldCustomerCode = "O'Neil" becomes fldCustomerCode = 'O''Neil'.
                        alstParams.Add(spParam.ParameterName.Substring(1) & " = '" & (CType(spParam.Value, String)).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        ' CBool concatenated into a string gives "True" or "False", so the clause
                        ' reads, for example, fldCustomerActive = 'True'.
                        alstParams.Add(spParam.ParameterName.Substring(1) & " = '" & CBool(spParam.Value) & "'")
                    ElseIf TypeOf (spParam.Value) Is DateTime Then
                        ' Dates use the invariant month-first pattern inside # delimiters with
                        ' seven fractional digits, so the result does not depend on the current
                        ' culture.
                        alstParams.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Strings are tested first, so only non-string values reach this branch.
                        ' Formatting with the invariant culture keeps a decimal point, so 1.5 is
                        ' written as 1.5 and never as 1,5. For example, @fldCustomerID = 42 gives
                        ' fldCustomerID = 42.
                        alstParams.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        ' The Guid is written in its default hyphenated text form, quoted.
                        alstParams.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Reached for DBNull, which the nullable Param helpers produce from
                        ' Nothing, so those parameters cannot be filtered on. A Value of Nothing
                        ' fails at GetType with a NullReferenceException instead.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the joined filter is an empty string, and Select then returns
                ' every row, so the whole table is copied.
                drRows = dtTable.Select(String.Join(" AND ", alstParams.ToArray))

                If drRows IsNot Nothing Then
                    For Each drRow In drRows
                        ' ImportRow copies each row's values and its row state into the new table.
                        dtRtn.ImportRow(drRow)
                    Next
                End If

            Catch xThreadEx As Threading.ThreadAbortException
                ' A thread abort is rethrown unwrapped and, unlike the other errors, is not
                ' logged.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' Every other error, including the ApplicationExceptions thrown above, is logged
                ' and wrapped again. The message therefore gains this method's prefix on top of
                ' the original text.
                Throw New ApplicationException("clsDbCustomer.LookupDataTableFromTable: Error filtering data in table ""Customer"": " & ex.Message, ex)
            End Try

            Return dtRtn

        End Using

    End Function

    ''' <summary>
    ''' The argument is a non-nullable Long, so this parameter always carries a value and never
    ''' DBNull.
    ''' </summary>
    Friend Shared Function ParamfldCustomerID(lngfldCustomerID As Long) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerID"
        sp.SqlDbType = SqlDbType.BigInt
        sp.Value = lngfldCustomerID

        Return sp

    End Function

    ''' <summary>
    ''' Unlike the address helper and those after it, Nothing is stored as is here and is not
    ''' converted to DBNull.
    ''' </summary>
    Friend Shared Function ParamfldCustomerCode(strfldCustomerCode As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerCode"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = strfldCustomerCode

        Return sp

    End Function

    ''' <summary>
    ''' Uses the same parameter name as the exact-match helper, so the command text decides whether
    ''' the value is compared with = or used as a LIKE pattern.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerCode(strfldCustomerCode As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerCode"
        sp.SqlDbType = SqlDbType.VarChar
        ' The argument must not be Nothing, because Replace is called on it. A literal '[', '%' or
        ' '_' is bracketed so it is not treated as a pattern character, and the value is wrapped
        ' for a contains-match: "10%" becomes "%10[%]%".
        sp.Value = "%" & strfldCustomerCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    ''' <summary>
    ''' As with the customer code, Nothing is passed through rather than mapped to DBNull.
    ''' </summary>
    Friend Shared Function ParamfldCustomerName(strfldCustomerName As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerName"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = strfldCustomerName

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerName(strfldCustomerName As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerName"
        sp.SqlDbType = SqlDbType.VarChar
        ' The "[" replacement must run first. For example, "[%" becomes "[[]%" and then "[[][%]",
        ' wrapped as "%[[][%]%". If "%" were escaped first, the brackets it adds would be escaped
        ' again and the pattern would no longer match a literal "%".
        sp.Value = "%" & strfldCustomerName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerAddress(strfldCustomerAddress As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerAddress"
        sp.SqlDbType = SqlDbType.VarChar
        ' Nothing becomes DBNull so the column is sent as NULL. An empty string is not treated as
        ' Nothing and is sent as "".
        If strfldCustomerAddress Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerAddress
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerAddress(strfldCustomerAddress As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerAddress"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same escaping and wrapping as the other Like helpers. Nothing is not mapped to DBNull
        ' here and makes Replace throw.
        sp.Value = "%" & strfldCustomerAddress.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerCity(strfldCustomerCity As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerCity"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerCity Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerCity
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerCity(strfldCustomerCity As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerCity"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerCity.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerState(strfldCustomerState As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerState"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerState Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerState
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerState(strfldCustomerState As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerState"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same escaping order as the name helper. For example, "N_T" becomes "%N[_]T%".
        sp.Value = "%" & strfldCustomerState.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerPostcode(strfldCustomerPostcode As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerPostcode"
        sp.SqlDbType = SqlDbType.VarChar
        ' A postcode stays a string, so any leading zeros are kept as typed.
        If strfldCustomerPostcode Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerPostcode
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerPostcode(strfldCustomerPostcode As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerPostcode"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerPostcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerTel(strfldCustomerTel As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerTel"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerTel Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerTel
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerTel(strfldCustomerTel As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerTel"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerTel.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerFax(strfldCustomerFax As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerFax"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerFax Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerFax
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerFax(strfldCustomerFax As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerFax"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerFax.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerEmail(strfldCustomerEmail As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerEmail"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerEmail Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerEmail
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerEmail(strfldCustomerEmail As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerEmail"
        sp.SqlDbType = SqlDbType.VarChar
        ' An underscore is common in addresses of this kind, and it is escaped so "a_b" becomes
        ' "%a[_]b%" and matches only a literal underscore.
        sp.Value = "%" & strfldCustomerEmail.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerWeb(strfldCustomerWeb As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerWeb"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerWeb Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerWeb
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerWeb(strfldCustomerWeb As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerWeb"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerWeb.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerABN(strfldCustomerABN As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerABN"
        sp.SqlDbType = SqlDbType.VarChar
        ' The value is kept as text, so spacing and leading zeros are not normalised here.
        If strfldCustomerABN Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerABN
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerABN(strfldCustomerABN As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerABN"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerABN.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerContact1(strfldCustomerContact1 As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerContact1"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerContact1 Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerContact1
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerContact1(strfldCustomerContact1 As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerContact1"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerContact1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerContact2(strfldCustomerContact2 As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerContact2"
        sp.SqlDbType = SqlDbType.VarChar
        ' Same Nothing-to-DBNull rule as the address parameter.
        If strfldCustomerContact2 Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = strfldCustomerContact2
        End If

        Return sp

    End Function

    Friend Shared Function LikeParamfldCustomerContact2(strfldCustomerContact2 As String) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerContact2"
        sp.SqlDbType = SqlDbType.VarChar
        sp.Value = "%" & strfldCustomerContact2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerActive(blnfldCustomerActive As Boolean?) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerActive"
        sp.SqlDbType = SqlDbType.Bit
        ' An empty Boolean? becomes DBNull. A set one boxes as its plain Boolean value, so the Bit
        ' parameter receives True or False.
        If blnfldCustomerActive Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = blnfldCustomerActive
        End If

        Return sp

    End Function

    Friend Shared Function ParamfldCustomerPoints(lngfldCustomerPoints As Long?) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@fldCustomerPoints"
        sp.SqlDbType = SqlDbType.BigInt
        ' An empty Long? becomes DBNull, while zero is a real value and is sent as 0.
        If lngfldCustomerPoints Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = lngfldCustomerPoints
        End If

        Return sp

    End Function

    Friend Shared Function ParamIsPosCustomer(blnIsPosCustomer As Boolean?) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@IsPosCustomer"
        sp.SqlDbType = SqlDbType.Bit
        ' Same rule as ParamfldCustomerActive: an empty value becomes DBNull and a set value is
        ' sent as a Bit.
        If blnIsPosCustomer Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = blnIsPosCustomer
        End If

        Return sp

    End Function

    Friend Shared Function ParamPosDiscountTypeID(lngPosDiscountTypeID As Long?) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@PosDiscountTypeID"
        sp.SqlDbType = SqlDbType.BigInt
        ' An empty value becomes DBNull; any set value, zero included, is sent as a BigInt.
        If lngPosDiscountTypeID Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = lngPosDiscountTypeID
        End If

        Return sp

    End Function

    Friend Shared Function ParamPosDiscountReasonID(lngPosDiscountReasonID As Long?) As SqlParameter

        Dim sp As New System.Data.SqlClient.SqlParameter

        sp.ParameterName = "@PosDiscountReasonID"
        sp.SqlDbType = SqlDbType.BigInt
        ' Same rule as ParamPosDiscountTypeID: empty becomes DBNull and any set value is sent.
        If lngPosDiscountReasonID Is Nothing Then
            sp.Value = System.DBNull.Value
        Else
            sp.Value = lngPosDiscountReasonID
        End If

        Return sp

    End Function

    Friend Shared Function GetCustomerDictionary() As Dictionary(Of Integer, String)

        Using otrace As New modPerformance.TraceObject

            Dim dicCustomer As Dictionary(Of Integer, String)

            ' The dictionary is created before the query, so a table with no rows returns an empty
            ' dictionary rather than Nothing.
            dicCustomer = New Dictionary(Of Integer, String)
            Dim strSql As String
            Dim dtrReader As SqlDataReader

            Try
                ' Reads every row with no filter or ordering, so the whole table is read on each
                ' call.
                strSql = "SELECT [fldCustomerID], [fldCustomerName] FROM [Customer]"

                ' Each call opens its own connection, and the Using block disposes it even when
                ' reading fails.
                Using conCN As New SqlConnection(g_strConnectionString)
                    conCN.Open()

                    Using comCom As New SqlClient.SqlCommand(strSql, conCN)

                        dtrReader = comCom.ExecuteReader

                        While dtrReader.Read

                            ' CInt throws OverflowException for an ID outside the Int32 range. Add
                            ' throws on a duplicate ID, and CStr throws on a DBNull name. Any of
                            ' these ends the read, and the error is raised to the caller.
                            dicCustomer.Add(CInt(dtrReader(0)), CStr(dtrReader(1)))

                        End While

                        ' The reader is closed before the command and connection are disposed.
                        ' This line is reached only if the loop finishes without an error.
                        dtrReader.Close()
                        dtrReader = Nothing

                    End Using

                    ' Closing explicitly is followed by disposal at End Using, which has no
                    ' further effect on a closed connection.
                    conCN.Close()

                End Using
            Catch xThreadEx As Threading.ThreadAbortException
                ' Unlike the filter method above, a thread abort here is logged before being
                ' rethrown unwrapped.
                otrace.Exception(xThreadEx)
                Throw
            Catch ex As Exception
                ' Errors other than a thread abort are logged and wrapped with the original as the
                ' inner exception.
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetCustomerDictionary: Error reading data from table ""Customer"": " & ex.Message, ex)
            End Try

            ' Keys are the customer IDs narrowed to Integer, each mapped to that customer's name.
            Return dicCustomer

        End Using

    End Function
End Class
