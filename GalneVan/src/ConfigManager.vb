Imports Valtatia.Logging
Imports Microsoft.PointOfService
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

''' <summary>
''' Each public instance property that carries both a ConfigEntry and a Description attribute maps
''' to one row of the Config table, keyed by the attribute's ConfigName. The key string ties a value
''' to its row, not the property name. Renaming a property is harmless, but changing its ConfigName
''' leaves the old row unread and inserts a fresh row holding the default. A setting can only use a
''' type that both TryParseValue and SerializeValue handle.
''' </summary>
Public Class ConfigManager
    ''' <summary>
    ''' A new instance holds the field initializers until LoadConfig overwrites whatever the table
    ''' supplies.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens a connection only for this call. Using disposes it even when loading throws.
    ''' </summary>
    Public Sub LoadConfig(ByVal strConnectionString As String)
        ' A malformed connection string makes the SqlConnection constructor throw, and an
        ' unreachable server makes Open throw. In either case the connection-based overload never
        ' runs, so every property keeps the value it had before the call and no row is read or
        ' written.
        Using scConnection As New SqlConnection(strConnectionString)
            ' The overload below issues commands at once and expects an open connection. A
            ' SqlCommand run on a closed SqlConnection throws InvalidOperationException, so
            ' opening here must come first.
            scConnection.Open()
            ' Passing a SqlConnection rather than a String selects the other overload. All
            ' reading, description updates and inserts for this load then share this one
            ' connection.
            LoadConfig(scConnection)
            ' On the normal path Close returns the connection to the pool. When loading throws,
            ' this line is skipped and End Using disposes the connection instead, which has the
            ' same effect.
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The caller owns the connection and must pass it open; it is still open on return. Loading
    ''' also writes: differing descriptions are rewritten and missing rows inserted. The login
    ''' therefore needs UPDATE and INSERT rights on Config, not just SELECT.
    ''' </summary>
    Public Sub LoadConfig(ByVal scConnection As SqlConnection)
        ' GetConfig reads the whole table into memory and disposes its reader before anything else
        ' runs on this connection. The description updates and inserts below reuse the same
        ' connection. Without MARS, a SqlConnection rejects a second command while a reader is
        ' still open, so every row must be buffered first.
        Dim dctDatabaseConfig As Dictionary(Of String, ConfigValue) = GetConfig(scConnection)

        ' Each entry is handled on its own, with three outcomes. A matching row is parsed into the
        ' property. A missing row is inserted when the attribute allows it. A missing row that may
        ' not be inserted leaves the property untouched. Stored rows whose keys match no entry are
        ' never visited. Values are set on Me, so a second LoadConfig on the same instance applies
        ' the table over whatever the first load left, not over the initializers.
        For Each ciEntry As ConfigEntry In GetConfigProperties()
            ' Stored keys are trimmed and upper-cased when read, so matching ignores case and
            ' padding on the database side. ConfigName is only upper-cased, so a name declared
            ' with leading or trailing spaces never matches a stored row.
            If dctDatabaseConfig.ContainsKey(ciEntry.ConfigAttribute.ConfigName.ToUpper) Then
                ' The key expression is built exactly as in the ContainsKey test, so this indexer
                ' cannot miss. GetConfig also upper-cases with the culture-sensitive ToUpper in
                ' the same process, so declared and stored keys are folded the same way.
                Dim cvValue As ConfigValue = dctDatabaseConfig(ciEntry.ConfigAttribute.ConfigName.ToUpper)

                ' An empty description on the attribute never overwrites the stored one. A
                ' non-empty one wins: while it differs from the stored text, the row's description
                ' is rewritten on every load. This runs before the value is parsed, so it happens
                ' even when the stored value is rejected.
                If Not String.IsNullOrEmpty(ciEntry.Description.Description) AndAlso cvValue.Description <> ciEntry.Description.Description Then
                    ' The declared ConfigName is passed, not the stored, normalized key, and the
                    ' affected row count is not read. The in-memory cvValue keeps the old
                    ' description, and nothing after this line reads it.
                    UpdateDescription(scConnection, ciEntry.ConfigAttribute.ConfigName, ciEntry.Description.Description)
                End If

                ' Starting from Nothing makes the IsNot Nothing test below meaningful for any
                ' branch that returns True without assigning. A String setting whose stored value
                ' is empty parses to an empty string, which is not Nothing. So an empty row
                ' replaces a non-empty initializer such as the "Welcome" greeting.
                Dim objValue As Object = Nothing
                ' A failed parse, or one that yields Nothing, keeps whatever the property held
                ' before. A bad stored value silently falls back to the default rather than
                ' stopping the load.
                If TryParseValue(ciEntry.Prop, cvValue.Value, objValue) AndAlso objValue IsNot Nothing Then
                    ' SetValue goes through the public setter. TryParseValue hands back a boxed
                    ' value of the property's exact type, for example a boxed Integer for an
                    ' Integer setting or a boxed enum member for an enum setting. SetValue needs
                    ' that match and throws for a boxed value of another type.
                    ciEntry.Prop.SetValue(Me, objValue)
                End If
            ElseIf ciEntry.ConfigAttribute.AllowInsert Then
                ' The new row is created from the property's current value, which on a fresh
                ' instance is its field initializer. The DefaultValue attribute plays no part in
                ' what gets written. For a type SerializeValue does not handle, it throws here and
                ' ends the load. Descriptions and rows already written by earlier iterations stay
                ' written.
                AddConfig(scConnection, ciEntry.ConfigAttribute.ConfigName, SerializeValue(ciEntry.Prop, ciEntry.Prop.GetValue(Me)), ciEntry.Description.Description)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens a connection only for this call. Using disposes it even when saving throws.
    ''' </summary>
    Public Sub SaveConfig(ByVal strConnectionString As String)
        ' As with loading, a bad connection string or an unreachable server throws here, before
        ' any row is written.
        Using scConnection As New SqlConnection(strConnectionString)
            scConnection.Open()
            ' The connection-based overload runs one UPDATE, and sometimes one INSERT, per setting
            ' on this single connection.
            SaveConfig(scConnection)
            ' On the normal path Close returns the connection to the pool. If saving throws, End
            ' Using disposes it instead, and rows written before the failure stay written.
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The caller owns the open connection. Each property is written by its own command with no
    ''' transaction around the loop, so an exception partway leaves earlier rows already changed.
    ''' Only values are written here; descriptions are refreshed by LoadConfig.
    ''' </summary>
    Public Sub SaveConfig(ByVal scConnection As SqlConnection)
        ' Every setting is written on every save, changed or not. Rows edited in the table after
        ' this instance loaded, whether by hand or by another instance, are overwritten with this
        ' instance's values. Saving a fresh instance that was never loaded writes its field
        ' initializers over every stored value.
        For Each ciEntry As ConfigEntry In GetConfigProperties()
            ' Properties whose attribute does not allow updates are never written by SaveConfig,
            ' even when their row is missing.
            If ciEntry.ConfigAttribute.AllowUpdate Then
                ' The getter returns the live object. For a list setting, whatever the list
                ' contains at this moment is written, including items added through the getter.
                ' SerializeValue runs before UpdateValue, so an unsupported type throws before any
                ' SQL runs for this setting.
                Dim strValue As String = SerializeValue(ciEntry.Prop, ciEntry.Prop.GetValue(Me))
                ' An UPDATE matches every row carrying the key, so duplicate rows all receive the
                ' value.
                Dim intRows As Integer = UpdateValue(scConnection, ciEntry.ConfigAttribute.ConfigName, strValue)
                ' A count of 0 means no row carries this key, so one is inserted with the
                ' attribute's description. Any non-zero count skips the insert.
                If intRows = 0 AndAlso ciEntry.ConfigAttribute.AllowInsert Then AddConfig(scConnection, ciEntry.ConfigAttribute.ConfigName, strValue, ciEntry.Description.Description)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A property with ConfigEntry but no Description attribute is skipped entirely, so it is
    ''' neither loaded nor saved. Keep a Description on every setting, even an empty one as on the
    ''' SubOp lists.
    ''' </summary>
    Private Function GetConfigProperties() As List(Of ConfigEntry)
        ' A new list is built on every call, so LoadConfig and SaveConfig each reflect over the
        ' type afresh and share no cached state.
        Dim lstResult As New List(Of ConfigEntry)

        ' Reflection runs over GetType(ConfigManager), not the runtime type, so properties
        ' declared in a derived class are not seen. GetProperties returns no guaranteed order.
        ' Nothing may depend on the order of this list, including the order in which missing rows
        ' get inserted.
        For Each piProp As PropertyInfo In GetType(ConfigManager).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            ' IsDefined is a cheap pre-filter. The attribute arrays are fetched only for
            ' properties that carry ConfigEntry.
            If Attribute.IsDefined(piProp, GetType(ConfigEntryAttribute)) Then
                Dim objValues As Object() = piProp.GetCustomAttributes(GetType(ConfigEntryAttribute), False)
                ' GetCustomAttributes returns an empty array when the attribute is absent. The
                ' length checks below rely on that to skip a property that has ConfigEntry but no
                ' Description.
                Dim objDescriptions As Object() = piProp.GetCustomAttributes(GetType(DescriptionAttribute), False)
                ' Only the first attribute of each kind is used.
                If objValues.Length > 0 AndAlso TypeOf (objValues(0)) Is ConfigEntryAttribute AndAlso objDescriptions.Length > 0 AndAlso TypeOf (objDescriptions(0)) Is DescriptionAttribute Then
                    ' The array elements are typed Object. The TypeOf tests above guarantee that
                    ' the conversions to ConfigEntryAttribute and DescriptionAttribute in this
                    ' constructor call succeed.
                    lstResult.Add(New ConfigEntry(piProp, objValues(0), objDescriptions(0)))
                End If
            End If
        Next

        ' When no property is marked, the list is empty, and both LoadConfig and SaveConfig loop
        ' zero times without touching the table.
        Return lstResult
    End Function

    ''' <summary>
    ''' Keys become trimmed, upper-cased dictionary keys. Two rows whose keys differ only in case or
    ''' surrounding spaces collide, and Dictionary.Add throws, so such a table fails every load. The
    ''' key and value columns are read with CStr and must not be NULL. Only the description column
    ''' is checked for DBNull, and a NULL description becomes an empty string.
    ''' </summary>
    Private Function GetConfig(ByVal scConnection As SqlConnection) As Dictionary(Of String, ConfigValue)
        ' Dictionary here uses the default ordinal, case-sensitive string comparer. That is why
        ' keys are upper-cased both when they are added and when LoadConfig looks them up.
        Dim dctConfig As New Dictionary(Of String, ConfigValue)
        ' The whole table is read, including keys that no property declares. Those rows are
        ' ignored, and nothing here deletes them.
        Dim strQuery As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        ' The command is disposed after the reader. Both are released before GetConfig returns,
        ' which frees the connection for the UPDATE and INSERT commands that LoadConfig runs next.
        Using scCommand As New SqlCommand(strQuery, scConnection)
            ' ExecuteReader runs the SELECT on the caller's open connection. A missing Config
            ' table or column throws SqlException here, before any property has changed.
            Using sdrReader As SqlDataReader = scCommand.ExecuteReader()
                ' An empty table yields an empty dictionary. LoadConfig then takes the insert path
                ' for every setting, so the first load against an empty Config table creates one
                ' row per insertable setting from its current value.
                Do While sdrReader.Read()
                    ' Ordinals 0, 1 and 2 follow the column order of the SELECT above. Reordering
                    ' its select list changes what each index reads.
                    If (sdrReader.IsDBNull(2)) Then
                        ' A NULL description becomes empty text. For a setting with a non-empty
                        ' declared description, the stored text then differs, and LoadConfig fills
                        ' the column during the same load.
                        dctConfig.Add(CStr(sdrReader(0)).Trim.ToUpper, New ConfigValue(CStr(sdrReader(1)), String.Empty))
                    Else
                        ' The dictionary is filled completely before LoadConfig's loop starts. So
                        ' any exception on a row here, such as a duplicate normalized key, escapes
                        ' LoadConfig before the first property is set or any row is written.
                        dctConfig.Add(CStr(sdrReader(0)).Trim.ToUpper, New ConfigValue(CStr(sdrReader(1)), CStr(sdrReader(2))))
                    End If

                Loop
                ' Closing the reader ends its hold on the connection before the command is
                ' disposed. End Using would also close it.
                sdrReader.Close()
            End Using
        End Using

        Return dctConfig
    End Function

    ''' <summary>
    ''' Parameters are sent as VarChar, so text is held in the column's code page, and characters
    ''' outside it do not survive the round trip. There is no existence check. Callers reach this
    ''' only after a lookup or UPDATE found no row.
    ''' </summary>
    Private Sub AddConfig(ByVal scConnection As SqlConnection, ByVal strKey As String, ByVal strValue As String, ByVal strDescription As String)
        ' The three column names must match those in GetConfig's SELECT and in both UPDATE
        ' statements. The four statements name the same columns of the same table.
        Dim strQuery As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) VALUES (@Key, @Value, @Description)"
        Using scCommand As New SqlCommand(strQuery, scConnection)
            ' No Size is given, so the parameter length follows the length of the text assigned.
            scCommand.Parameters.Add("@Key", SqlDbType.VarChar).Value = strKey
            scCommand.Parameters.Add("@Value", SqlDbType.VarChar).Value = strValue
            ' An empty declared description is sent as empty text, not NULL. GetConfig then reads
            ' it back as empty, and LoadConfig never rewrites it.
            scCommand.Parameters.Add("@Description", SqlDbType.VarChar).Value = strDescription
            ' The affected count is not read. A failing insert surfaces as SqlException and ends
            ' the calling loop, and rows written earlier in that loop stay written.
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the affected row count, which SaveConfig reads to decide whether to insert. Here and
    ''' in UpdateDescription, the key is matched exactly as declared, not trimmed or upper-cased as
    ''' in GetConfig. Whether a stored key that differs in case matches depends on the column's
    ''' collation.
    ''' </summary>
    Private Function UpdateValue(ByVal scConnection As SqlConnection, ByVal strKey As String, ByVal strValue As String) As Integer
        ' Only the value column is written. The stored description is left as it is.
        Dim strQuery As String = "UPDATE [Config] SET [fldConfigValue] = @Value WHERE [fldConfigKey] = @Key"
        ' The count is declared outside the Using block so it is still readable after the command
        ' is disposed.
        Dim intRows As Integer
        Using scCommand As New SqlCommand(strQuery, scConnection)
            scCommand.Parameters.Add("@Key", SqlDbType.VarChar).Value = strKey
            scCommand.Parameters.Add("@Value", SqlDbType.VarChar).Value = strValue
            ' SQL Server counts the rows matched by the WHERE clause, even when the new value
            ' equals the old one. Saving an unchanged setting therefore returns 1 for a single row
            ' and does not trigger an insert. Two rows with the key return 2.
            intRows = scCommand.ExecuteNonQuery()
        End Using
        Return intRows
    End Function

    ''' <summary>
    ''' Called only from LoadConfig, when the attribute's non-empty description differs from the
    ''' stored one.
    ''' </summary>
    Private Sub UpdateDescription(ByVal scConnection As SqlConnection, ByVal strKey As String, ByVal strDescription As String)
        ' The key is compared in the same way as in UpdateValue, so both updates reach the same
        ' rows for a given ConfigName.
        Dim strQuery As String = "UPDATE [Config] SET [ConfigDescription] = @Description WHERE [fldConfigKey] = @Key"
        Using scCommand As New SqlCommand(strQuery, scConnection)
            scCommand.Parameters.Add("@Key", SqlDbType.VarChar).Value = strKey
            scCommand.Parameters.Add("@Description", SqlDbType.VarChar).Value = strDescription
            ' With duplicate rows for one key, every one of them receives the new description.
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns True only when objValue holds a usable value of the property's type. Types not
    ''' listed fall to Case Else and return False, so such a property never loads and keeps its
    ''' default.
    ''' </summary>
    Private Function TryParseValue(ByVal piProp As PropertyInfo, ByVal strValue As String, ByRef objValue As Object) As Boolean
        ' Enums are tested first because Select Case below compares exact Type objects, and no
        ' enum type would match a listed case.
        If piProp.PropertyType.IsEnum Then
            ' Only the parse is guarded. Any exception from it becomes a False result, and the
            ' caller keeps the current value.
            Try
                ' Enum.Parse here is case-sensitive and also accepts numeric text and
                ' comma-separated names. A name with the wrong letter case throws, is caught, and
                ' the property keeps its default. Numeric text parses even when no member has that
                ' value. Such a value then has no name for SerializeValue to write.
                objValue = System.Enum.Parse(piProp.PropertyType, strValue)
                ' The boxed result already has the property's enum type, which is the form
                ' SetValue needs.
                Return True
            Catch
                ' An empty stored value also throws in Enum.Parse and lands here. For example,
                ' SaleMode stored as empty text keeps Original on a fresh instance, or whatever a
                ' previous load set.
                Return False
            End Try
        Else
            ' Type matching is exact. Integer? or any other wrapper of a listed type is not
            ' matched and falls through to Case Else.
            Select Case piProp.PropertyType
                Case GetType(String)
                    ' The stored text is returned untouched. GetConfig trims keys but not values,
                    ' so a stored " Welcome" keeps its leading space.
                    objValue = strValue
                    Return True
                Case GetType(Boolean)
                    ' This case always succeeds, so unreadable text turns the setting off instead
                    ' of keeping its default. "true", "yes", "y" and "1" give True in any letter
                    ' case. Anything else gives False, including an empty value, "on" or "T". A
                    ' setting that defaults to True but has an empty stored value therefore loads
                    ' as False. Boolean.ToString writes "True" or "False", which both read back
                    ' correctly.
                    objValue = (strValue.ToUpper = "TRUE" OrElse strValue.ToUpper = "YES" OrElse strValue.ToUpper = "Y" OrElse strValue.ToUpper = "1")
                    Return True
                Case GetType(Integer)
                    ' Integer.TryParse allows surrounding spaces but no thousands separators.
                    ' "10000" loads, while "10,000" fails and keeps the default.
                    Return Integer.TryParse(strValue, objValue)
                Case GetType(Long)
                    ' Long accepts the same text as Integer over a wider range. "3000000000" loads
                    ' into a Long setting, while the Integer case rejects it and keeps the current
                    ' value.
                    Return Long.TryParse(strValue, objValue)
                Case GetType(Decimal)
                    ' Parsing here and ToString in SerializeValue both use the current culture. A
                    ' value saved as "0.1" under a culture with a '.' decimal separator does not
                    ' read back as 0.1 on a machine whose culture uses ','. All terminals sharing
                    ' the table need the same separator.
                    Return Decimal.TryParse(strValue, objValue)
                Case GetType(List(Of String))
                    ' Items are split on commas and not trimmed: "CASH, EFTPOS" gives "CASH" and "
                    ' EFTPOS". No item can contain a comma. An empty stored value, which is how an
                    ' empty list saves, reads back as an empty list.
                    objValue = If(strValue = "", New List(Of String), New List(Of String)(strValue.Split(",")))
                    Return True
                Case GetType(List(Of Integer))
                    ' A new list is created on each load and replaces the property's list through
                    ' SetValue, as in the other list cases. Code that kept the previous list from
                    ' the getter still holds its old contents after a reload.
                    Dim intValues As New List(Of Integer)
                    ' Items that fail to parse are dropped without error, and surrounding spaces
                    ' are allowed. So "3, x,5" gives {3, 5}, and an empty value gives an empty
                    ' list. This case always returns True.
                    For Each strInt As String In strValue.Split(",")
                        Dim intValue As Integer
                        If Integer.TryParse(strInt, intValue) Then intValues.Add(intValue)
                    Next
                    objValue = intValues
                    Return True
                Case GetType(List(Of Long))
                    Dim lonValues As New List(Of Long)
                    ' Same rules as the Integer list. Unparseable items are dropped, so an empty
                    ' value gives an empty list.
                    For Each strInt As String In strValue.Split(",")
                        Dim lonValue As Long
                        If Long.TryParse(strInt, lonValue) Then lonValues.Add(lonValue)
                    Next
                    objValue = lonValues
                    Return True
                Case GetType(System.Drawing.Color)
                    ' HexNumber also permits leading and trailing white space, and lower-case
                    ' digits parse too. So " 00ff00 " loads like "00FF00". A blank stored value
                    ' fails and keeps the current colour.
                    Dim intColor As Integer
                    ' Accepts up to eight hex digits with no "#" or "0x" prefix. "#00FFFF" fails
                    ' and the colour keeps its default, as does any text longer than eight digits,
                    ' which overflows.
                    If Integer.TryParse(strValue.ToUpper, Globalization.NumberStyles.HexNumber, Nothing, intColor) Then
                        ' Alpha is forced to FF whatever was stored, so colours always load
                        ' opaque. For example, "00FF00" becomes &H0000FF00 Or &HFF000000 =
                        ' &HFF00FF00, opaque green (0, 255, 0), and a stored "80FF0000" loads as
                        ' fully opaque red. The result is built from ARGB and carries no
                        ' known-colour name. Color equality compares the name as well, so this
                        ' loaded green is not equal to Color.Lime even though the channels are
                        ' identical.
                        objValue = System.Drawing.Color.FromArgb(intColor Or &HFF000000)
                        Return True
                    Else
                        Return False
                    End If
                Case GetType(DateOffset)
                    Dim ysmOffset As DateOffset
                    ' Loading relies on DateOffset.TryParse accepting the text that
                    ' DateOffset.ToString produces in SerializeValue.
                    If DateOffset.TryParse(strValue, ysmOffset) Then
                        objValue = ysmOffset
                        Return True
                    Else
                        Return False
                    End If
                Case Else
                    Return False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Produces the text TryParseValue reads back. Each branch must stay paired with the matching
    ''' case there. If one format changes without the other, stored values fail to parse on the next
    ''' load and silently revert to their defaults.
    ''' </summary>
    Private Function SerializeValue(ByVal piProp As PropertyInfo, ByVal objValue As Object) As String
        ' A null value is only logged, and conversion still runs. A null String comes back as
        ' Nothing, and a null list throws inside String.Join.
        If objValue Is Nothing Then Log.LogWarning(String.Format("Config field {0} is null!", piProp.Name))
        ' This test comes before the Select Case for the same reason as in TryParseValue. An enum
        ' property type never equals any listed Type.
        If piProp.PropertyType.IsEnum Then
            ' Writes the member name. Renaming an enum member orphans stored values, because they
            ' fail Enum.Parse and the setting reverts to its initializer. A value with no named
            ' member, such as an unmatched number or a flags combination, makes GetName return
            ' Nothing.
            Return [Enum].GetName(piProp.PropertyType, objValue)
        Else
            Select Case piProp.PropertyType
                Case GetType(String)
                    ' CStr leaves the text unchanged. An empty string saves as an empty value and
                    ' loads back as empty.
                    Return CStr(objValue)
                Case GetType(Boolean)
                    Return objValue.ToString
                Case GetType(Integer)
                    ' ToString with no format writes plain digits with no group separators, for
                    ' example 10000 as "10000". Integer.TryParse reads that back.
                    Return objValue.ToString
                Case GetType(Long)
                    ' Same form for Long. The customer ID default 1 writes "1".
                    Return objValue.ToString
                Case GetType(Decimal)
                    ' Decimal.ToString keeps the value's scale. 0.05D writes "0.05", and a value
                    ' entered as 0.10 writes "0.10". Both read back to the same number.
                    Return objValue.ToString
                Case GetType(List(Of String))
                    ' Items are joined with no spaces. The list defaults save as "EFTPOS" and
                    ' "CASH", and the ProductQueryFields default saves as
                    ' "ProductCode|1,Barcode|1,Description|1,WeightBased|0,PricePerUnitIncTax|0".
                    Return String.Join(",", CType(objValue, List(Of String)))
                Case GetType(List(Of Integer))
                    ' {3, 5} writes "3,5", and an empty list writes an empty value.
                    Return String.Join(",", CType(objValue, List(Of Integer)))
                Case GetType(List(Of Long))
                    Return String.Join(",", CType(objValue, List(Of Long)))
                Case GetType(System.Drawing.Color)
                    ' Alpha is dropped and six upper-case hex digits of RGB remain. For example,
                    ' Aqua is &HFF00FFFF, which masked with &HFFFFFF gives &H00FFFF, written
                    ' "00FFFF". White writes "FFFFFF", LightGreen "90EE90" and Black "000000". Any
                    ' transparency is lost, consistent with the alpha forced on load.
                    Return (CType(objValue, System.Drawing.Color).ToArgb() And &HFFFFFF).ToString("X6")
                Case GetType(DateOffset)
                    Return objValue.ToString
                Case Else
                    ' An unsupported property type throws a plain Exception with no message. This
                    ' stops SaveConfig, and also stops LoadConfig whenever that setting's row is
                    ' missing. A new setting type therefore needs a case here and one in
                    ' TryParseValue.
                    Throw New Exception
            End Select
        End If
    End Function

    ''' <summary>
    ''' Pairs a reflected property with its two attributes. GetConfigProperties builds one only when
    ''' both attributes are present, so ConfigAttribute and Description are never Nothing.
    ''' </summary>
    Private Class ConfigEntry
        ''' <summary>
        ''' Prop is used three ways. Its PropertyType picks the parse and serialize branch, GetValue
        ''' reads the current setting, and SetValue writes a parsed one, each against the
        ''' ConfigManager instance.
        ''' </summary>
        Public Property Prop As PropertyInfo
        Public Property ConfigAttribute As ConfigEntryAttribute
        Public Property Description As DescriptionAttribute

        ''' <summary>
        ''' GetConfigProperties passes the first attribute of each kind found on the property.
        ''' </summary>
        Public Sub New(ByVal piProp As PropertyInfo, ByVal ceaConfigEntry As ConfigEntryAttribute, ByVal deDescription As DescriptionAttribute)
            Prop = piProp
            ConfigAttribute = ceaConfigEntry
            Description = deDescription
        End Sub
    End Class

    ''' <summary>
    ''' One Config row as read by GetConfig. Description is never Nothing there, because a NULL
    ''' column becomes an empty string.
    ''' </summary>
    Private Class ConfigValue
        ''' <summary>
        ''' This is the raw stored text, untrimmed. Only the key is normalized by GetConfig.
        ''' </summary>
        Public Property Value As String
        Public Property Description As String

        Public Sub New(ByVal strValue As String, ByVal strDescription As String)
            Value = strValue
            Description = strDescription
        End Sub
    End Class

#Region "Debugging Properties"

    ''' <summary>
    ''' On a fresh instance, a missing row is created as "True" from this initializer. Because the
    ''' Boolean parser turns any unrecognised text into False, a stored "on" or an empty value loads
    ''' as False rather than keeping True.
    ''' </summary>
    Private _EnableDatabaseLog As Boolean = True
    <Category("Debugging")>
    <Description("(Boolean) When True, POS logs will be stored in the database.")>
    <DefaultValue(True)>
    <ConfigEntry("POSEnableDatabaseLog", True, True)>
    Public Property EnableDatabaseLog() As Boolean
        Get
            Return _EnableDatabaseLog
        End Get
        Set(value As Boolean)
            _EnableDatabaseLog = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a row created from this initializer holds "Info". The enum type
    ''' comes from the imported logging namespace, and a renamed member leaves stored names
    ''' unparseable there too.
    ''' </summary>
    Private _DatabaseLogLevel As LogLevel = LogLevel.Info
    <Category("Debugging")>
    <Description("(Enum) Specifies the minimum log level to store in the database.")>
    <DefaultValue(LogLevel.Info)>
    <ConfigEntry("POSDatabaseLogLevel", True, True)>
    Public Property DatabaseLogLevel() As LogLevel
        Get
            Return _DatabaseLogLevel
        End Get
        Set(value As LogLevel)
            _DatabaseLogLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True and is created as "True". Stored "yes", "Y" or "1" also load as True.
    ''' </summary>
    Private _DebugLogSaleStates As Boolean = True
    <Category("Debugging")>
    <Description("(Boolean) When True, sale states will be logged to the debug log during operation.")>
    <DefaultValue(True)>
    <ConfigEntry("POSDebugLogSaleStates", True, True)>
    Public Property DebugLogSaleStates() As Boolean
        Get
            Return _DebugLogSaleStates
        End Get
        Set(ByVal value As Boolean)
            _DebugLogSaleStates = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. Stored "False", "no", "0" or any other unrecognised text load as False.
    ''' </summary>
    Private _DebugLogEFTCalls As Boolean = True
    <Category("Debugging")>
    <Description("(Boolean) When True, all LinlyTCP EFT calls will be logged to the debug log during operation.")>
    <DefaultValue(True)>
    <ConfigEntry("POSDebugLogEFTCalls", True, True)>
    Public Property DebugLogEFTCalls() As Boolean
        Get
            Return _DebugLogEFTCalls
        End Get
        Set(ByVal value As Boolean)
            _DebugLogEFTCalls = value
        End Set
    End Property

#End Region

#Region "Appearance Properties"

    ''' <summary>
    ''' Stored verbatim, and a new row holds "Welcome". An empty stored value loads as empty text,
    ''' not as "Welcome", because the String case accepts any value.
    ''' </summary>
    Private _LineDisplayGreetingText As String = "Welcome"
    <Category("Appearance")>
    <Description("Text to display on line display when no sale is active")>
    <DefaultValue("Welcome")>
    <ConfigEntry("POSLineDisplayGreetingText", True, True)>
    Public Property LineDisplayGreetingText() As String
        Get
            Return _LineDisplayGreetingText
        End Get
        Set(ByVal value As String)
            _LineDisplayGreetingText = value
        End Set
    End Property

#End Region

#Region "Operational Properties"

    ''' <summary>
    ''' Created as "False". Only "true", "yes", "y" or "1", in any letter case, turn it on.
    ''' </summary>
    Private _SaleCompleteForceHotCashier As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When true, enable hot-cashier mode")>
    <DefaultValue(False)>
    <ConfigEntry("POSSaleCompleteForceHotCashier", True, True)>
    Public Property SaleCompleteForceHotCashier() As Boolean
        Get
            Return _SaleCompleteForceHotCashier
        End Get
        Set(ByVal value As Boolean)
            _SaleCompleteForceHotCashier = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer. Like every Boolean setting, it reads True only from
    ''' the four recognised words.
    ''' </summary>
    Private _AskForPostcode As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When true, force the cashier to enter the customer's postcode")>
    <DefaultValue(False)>
    <ConfigEntry("POSAskForPostcode", True, True)>
    Public Property AskForPostcode() As Boolean
        Get
            Return _AskForPostcode
        End Get
        Set(ByVal value As Boolean)
            _AskForPostcode = value
        End Set
    End Property

    ''' <summary>
    ''' Category differs from its neighbours, but Category plays no part in which row the setting
    ''' uses.
    ''' </summary>
    Private _ForceSingleMarkdown As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When true, only a single markdown can be applied to a line item")>
    <DefaultValue(False)>
    <ConfigEntry("POSForceSingleMarkdown", True, True)>
    Public Property ForceSingleMarkdown() As Boolean
        Get
            Return _ForceSingleMarkdown
        End Get
        Set(ByVal value As Boolean)
            _ForceSingleMarkdown = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under POSWeightDisplayDecimalPlaces, not the property name. A stored "3.0" or "three"
    ''' fails Integer.TryParse and leaves 3 in place. Nothing here limits the value, so "-1" loads
    ''' as -1.
    ''' </summary>
    Private _WeightDecimalPlaces As Integer = 3
    <Category("Operational")>
    <Description("Number of decimal places to display for weights")>
    <DefaultValue(3)>
    <ConfigEntry("POSWeightDisplayDecimalPlaces", True, True)>
    Public Property WeightDecimalPlaces() As Integer
        Get
            Return _WeightDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _WeightDecimalPlaces = value
        End Set
    End Property

    ''' <summary>
    ''' The key has no POS prefix, and the row is named exactly SiteName. An empty default is
    ''' created as an empty value.
    ''' </summary>
    Private _SiteName As String = ""
    <Category("Operational")>
    <Description("The name of the site where this database is used")>
    <DefaultValue("")>
    <ConfigEntry("SiteName", True, True)>
    Public Property SiteName() As String
        Get
            Return _SiteName
        End Get
        Set(ByVal value As String)
            _SiteName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under DefaultCustomerCustomization, a key unlike the property name. Searching the
    ''' table by the property name finds nothing.
    ''' </summary>
    Private _Customization As String = String.Empty
    <Category("Operational")>
    <Description("Internal customization indication")>
    <DefaultValue("")>
    <ConfigEntry("DefaultCustomerCustomization", True, True)>
    Public Property Customization() As String
        Get
            Return _Customization
        End Get
        Set(ByVal value As String)
            _Customization = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under DefaultSaleTax. The literal 0.1 converts to Decimal 0.1 and saves as "0.1".
    ''' Decimal.TryParse also accepts group separators, so under a culture that groups with ',' a
    ''' stored "0,1" loads as 1, not 0.1.
    ''' </summary>
    Private _TaxRate As Decimal = 0.1
    <Category("Operational")>
    <Description("Amount of sales tax to apply to taxable items")>
    <DefaultValue(GetType(Decimal), "0.1")>
    <ConfigEntry("DefaultSaleTax", True, True)>
    Public Property TaxRate() As Decimal
        Get
            Return _TaxRate
        End Get
        Set(ByVal value As Decimal)
            _TaxRate = value
        End Set
    End Property

    ''' <summary>
    ''' The list is held and returned by reference. Code that adds to the list returned by the
    ''' getter changes what SaveConfig writes without going through the setter.
    ''' </summary>
    Private _PaymentTypesAllowCashOut As List(Of String) = New List(Of String) From {"EFTPOS"}
    ''' <summary>
    ''' No DefaultValue attribute is given for this list. An item such as "Eftpos" is stored and
    ''' loaded with its letter case intact, because nothing here normalizes item text.
    ''' </summary>
    <Category("Operational")>
    <Description("(List) Payment type names that allow cash-out")>
    <ConfigEntry("POSPaymentTypesAllowCashOut", True, True)>
    <Editor(GetType(Valtatia.PropertyGridEditors.StringListEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property PaymentTypesAllowCashOut() As List(Of String)
        Get
            ' The getter returns the field's list itself, not a copy.
            Return _PaymentTypesAllowCashOut
        End Get
        Set(ByVal value As List(Of String))
            _PaymentTypesAllowCashOut = value
        End Set
    End Property

    ''' <summary>
    ''' Same storage as the cash-out list. It is created as "CASH", split on commas when loaded, and
    ''' returned by reference from the getter.
    ''' </summary>
    Private _PaymentTypesKickCashDrawer As List(Of String) = New List(Of String) From {"CASH"}
    <Category("Operational")>
    <Description("(List) Payment type names that should kick the cash drawer when used")>
    <ConfigEntry("POSPaymentTypesKickCashDrawer", True, True)>
    <Editor(GetType(Valtatia.PropertyGridEditors.StringListEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property PaymentTypesKickCashDrawer() As List(Of String)
        Get
            Return _PaymentTypesKickCashDrawer
        End Get
        Set(ByVal value As List(Of String))
            _PaymentTypesKickCashDrawer = value
        End Set
    End Property

#End Region

#Region "Options Properties"

    ''' <summary>
    ''' Created as "True". An empty stored value loads as False, not as this default.
    ''' </summary>
    Private _EftposPrintCustomerReceipt As Boolean = True
    <Category("Options")>
    <Description("(True/False) When true, a customer receipt is printed for EFTPOS sales")>
    <DefaultValue(True)>
    <ConfigEntry("POSEftposPrintCustomerReceipt", True, True)>
    Public Property EftposPrintCustomerReceipt() As Boolean
        Get
            Return _EftposPrintCustomerReceipt
        End Get
        Set(value As Boolean)
            _EftposPrintCustomerReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True", and stored independently of the customer receipt setting under its own
    ''' key.
    ''' </summary>
    Private _EftposPrintMerchantReceipt As Boolean = True
    <Category("Options")>
    <Description("(True/False) When true, a merchant receipt is printed for EFTPOS sales")>
    <DefaultValue(True)>
    <ConfigEntry("POSEftposPrintMerchantReceipt", True, True)>
    Public Property EftposPrintMerchantReceipt() As Boolean
        Get
            Return _EftposPrintMerchantReceipt
        End Get
        Set(value As Boolean)
            _EftposPrintMerchantReceipt = value
        End Set
    End Property

#End Region

#Region "Logic Properties"

    ''' <summary>
    ''' Created as "False". The Description text here is written to the row's description column and
    ''' rewritten on load whenever it changes.
    ''' </summary>
    Private _CalculateWeightFromPrice As Boolean = False
    <Category("Logic")>
    <Description("Use the entered price to calculate the weight of the item")>
    <DefaultValue(False)>
    <ConfigEntry("POSCalculateWeightFromPrice", True, True)>
    Public Property CalculateWeightFromPrice() As Boolean
        Get
            Return _CalculateWeightFromPrice
        End Get
        Set(value As Boolean)
            _CalculateWeightFromPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". Only the recognised true words switch it on.
    ''' </summary>
    Private _FullyCustomVariableMeasureBarcodeLogic As Boolean = False
    <Category("Logic")>
    <Description("Decode variable measure barcodes only through the configured barcode formats.")>
    <DefaultValue(False)>
    <ConfigEntry("POSFullyCustomVariableMeasureBarcodeLogic", True, True)>
    Public Property FullyCustomVariableMeasureBarcodeLogic() As Boolean
        Get
            Return _FullyCustomVariableMeasureBarcodeLogic
        End Get
        Set(value As Boolean)
            _FullyCustomVariableMeasureBarcodeLogic = value
        End Set
    End Property

    ''' <summary>
    ''' Category is Options while the region is Logic. Neither affects the stored key or value.
    ''' </summary>
    Private _RestrictTillOpen As Boolean = False
    <Category("Options")>
    <Description("Disable the till open button to the configured access list.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRestrictTillOpen", True, True)>
    Public Property RestrictTillOpen() As Boolean
        Get
            Return _RestrictTillOpen
        End Get
        Set(value As Boolean)
            _RestrictTillOpen = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim, and a new row holds "0200000VPPPPC". This class does not interpret the
    ''' characters, so any text, well-formed or not, loads unchanged.
    ''' </summary>
    Private _MarkdownBarcodeFormat As String = "0200000VPPPPC"
    <Category("Logic")>
    <Description("Format to follow when decoding markdown barcodes.")>
    <DefaultValue("0200000VPPPPC")>
    <ConfigEntry("POSMarkdownBarcodeFormat", True, True)>
    Public Property MarkdownBarcodeFormat() As String
        Get
            Return _MarkdownBarcodeFormat
        End Get
        Set(value As String)
            _MarkdownBarcodeFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under POSMarkdownBarcodePercentageFormat, with the words in a different order from
    ''' the property name. The row is found only by that key.
    ''' </summary>
    Private _MarkdownPercentageBarcodeFormat As String = "0200001VPPPPC"
    <Category("Logic")>
    <Description("Format to follow when decoding markdown percentage barcodes.")>
    <DefaultValue("0200001VPPPPC")>
    <ConfigEntry("POSMarkdownBarcodePercentageFormat", True, True)>
    Public Property MarkdownPercentageBarcodeFormat() As String
        Get
            Return _MarkdownPercentageBarcodeFormat
        End Get
        Set(value As String)
            _MarkdownPercentageBarcodeFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _NoDiscountOnMarkdowns As Boolean = False
    <Category("Logic")>
    <Description("If true, discounts will not be applied to sale items already marked down.")>
    <DefaultValue(False)>
    <ConfigEntry("POSNoDiscountOnMarkdowns", True, True)>
    Public Property NoDiscountOnMarkdowns() As Boolean
        Get
            Return _NoDiscountOnMarkdowns
        End Get
        Set(value As Boolean)
            _NoDiscountOnMarkdowns = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". A stored "1" loads as True.
    ''' </summary>
    Private _NoDiscountOnKits As Boolean = False
    <Category("Logic")>
    <Description("If true, discounts will not be applied to sale kits.")>
    <DefaultValue(False)>
    <ConfigEntry("POSNoDiscountOnKits", True, True)>
    Public Property NoDiscountOnKits() As Boolean
        Get
            Return _NoDiscountOnKits
        End Get
        Set(value As Boolean)
            _NoDiscountOnKits = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". A stored "T" loads as False, because it is not one of the recognised
    ''' words.
    ''' </summary>
    Private _AllowWeightOnQuantityItems As Boolean = False
    <Category("Options")>
    <Description("If true, allows Fixed Weight value to be used for quantity-based items.")>
    <DefaultValue(False)>
    <ConfigEntry("POSAllowWeightOnQuantityItems", True, True)>
    Public Property AllowWeightOnQuantityItems() As Boolean
        Get
            Return _AllowWeightOnQuantityItems
        End Get
        Set(value As Boolean)
            _AllowWeightOnQuantityItems = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False", independent of CalculateWeightFromPrice, which has its own key.
    ''' </summary>
    Private _EnableWeightCalcFromPrice As Boolean = False
    <Category("Logic")>
    <Description("If True, allows the calculation of the product weight from the price and price-per-kilo for weight-based items.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableWeightCalcFromPrice", True, True)>
    Public Property EnableWeightCalcFromPrice() As Boolean
        Get
            Return _EnableWeightCalcFromPrice
        End Get
        Set(value As Boolean)
            _EnableWeightCalcFromPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". The description is written to the table like any other.
    ''' </summary>
    Private _PartialTransactionItemSaleEnabled As Boolean = False
    <Category("Customer Specific")>
    <Description("If True, implements LandeNex custom stock logic.")>
    <DefaultValue(False)>
    <ConfigEntry("POSPartialTransactionItemSaleEnabled", True, True)>
    Public Property PartialTransactionItemSaleEnabled() As Boolean
        Get
            Return _PartialTransactionItemSaleEnabled
        End Get
        Set(value As Boolean)
            _PartialTransactionItemSaleEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" under POSRefundAskForReason.
    ''' </summary>
    Private _RefundAskForReason As Boolean = False
    <Category("Options")>
    <Description("If True, implements LandeNex custom stock logic.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRefundAskForReason", True, True)>
    Public Property RefundAskForReason() As Boolean
        Get
            Return _RefundAskForReason
        End Get
        Set(value As Boolean)
            _RefundAskForReason = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ProductMenuUseFixWeight As Boolean = False
    <Category("Logic")>
    <Description("If True, uses the product's FixWeight field for the weight")>
    <DefaultValue(False)>
    <ConfigEntry("POSProductMenuUseFixWeight", True, True)>
    Public Property ProductMenuUseFixWeight() As Boolean
        Get
            Return _ProductMenuUseFixWeight
        End Get
        Set(value As Boolean)
            _ProductMenuUseFixWeight = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ProductMenuUseProductPrice As Boolean = False
    <Category("Logic")>
    <Description("If True, uses the product's Price field when item is weight based")>
    <DefaultValue(False)>
    <ConfigEntry("POSProductMenuUseProductPrice", True, True)>
    Public Property ProductMenuUseProductPrice() As Boolean
        Get
            Return _ProductMenuUseProductPrice
        End Get
        Set(value As Boolean)
            _ProductMenuUseProductPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". Letter case of the stored word does not matter, so "YES" loads as True.
    ''' </summary>
    Private _OperatorSingleLogon As Boolean = False
    <Category("Options")>
    <Description("Only allow operator to log on to a single terminal")>
    <DefaultValue(False)>
    <ConfigEntry("POSOperatorSingleLogon", True, True)>
    Public Property OperatorSingleLogon() As Boolean
        Get
            Return _OperatorSingleLogon
        End Get
        Set(value As Boolean)
            _OperatorSingleLogon = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _CalculatePriceFromManualWeight As Boolean = False
    <Category("Logic")>
    <Description("If a weight is manually entered, use the configured price/kilo to calculcate the price.")>
    <DefaultValue(False)>
    <ConfigEntry("POSCalculatePriceFromManualWeight", True, True)>
    Public Property CalculatePriceFromManualWeight() As Boolean
        Get
            Return _CalculatePriceFromManualWeight
        End Get
        Set(value As Boolean)
            _CalculatePriceFromManualWeight = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False". The doubled quotes in the Description produce one quote character each
    ''' in the stored description text.
    ''' </summary>
    Private _EnableSeasonsMarkdownBarcode As Boolean = False
    <Category("Customer Specific")>
    <Description("The ""MD-"" style markdown barcodes from Ridgeway are enabled")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableSeasonsMarkdownBarcode", True, True)>
    Public Property EnableSeasonsMarkdownBarcode() As Boolean
        Get
            Return _EnableSeasonsMarkdownBarcode
        End Get
        Set(value As Boolean)
            _EnableSeasonsMarkdownBarcode = value
        End Set
    End Property

    ''' <summary>
    ''' Still loaded, saved and created like any other setting, whatever its description says.
    ''' </summary>
    Private _RoundByLineUnitPrice As Boolean = False
    <Category("Logic")>
    <Description("!DEFUNCT! Sale lines are rounded by the unit price, rather than the line total.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRoundByLineUnitPrice", True, True)>
    Public Property RoundByLineUnitPrice() As Boolean
        Get
            Return _RoundByLineUnitPrice
        End Get
        Set(value As Boolean)
            _RoundByLineUnitPrice = value
        End Set
    End Property

#End Region

#Region "Customer Screen Properties"

    ''' <summary>
    ''' Saved as "00FFFF". It reads back as an unnamed opaque colour with the same channels, so it
    ''' does not compare equal to Color.Aqua.
    ''' </summary>
    Private _CustomerDisplayBorderColor As System.Drawing.Color = System.Drawing.Color.Aqua
    ''' <summary>
    ''' DefaultValue names Aqua by colour name, while a loaded colour is unnamed. After any load,
    ''' this setting compares unequal to its DefaultValue even when the channels match.
    ''' </summary>
    <Category("Appearance")>
    <Description("(Color) Border color of customer-facing screen")>
    <DefaultValue(GetType(Color), "Aqua")>
    <ConfigEntry("POSCustomerDisplayBorderColor", True, True)>
    Public Property CustomerDisplayBorderColor() As System.Drawing.Color
        Get
            Return _CustomerDisplayBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _CustomerDisplayBorderColor = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An empty stored value loads as False.
    ''' </summary>
    Private _CustomerDisplayShowBorder As Boolean = True
    <Category("Appearance")>
    <Description("(Boolean) When True, border around the customer-facing screen will be shown.")>
    <DefaultValue(True)>
    <ConfigEntry("POSCustomerDisplayShowBorder", True, True)>
    Public Property CustomerDisplayShowBorder() As Boolean
        Get
            Return _CustomerDisplayShowBorder
        End Get
        Set(value As Boolean)
            _CustomerDisplayShowBorder = value
        End Set
    End Property

    ''' <summary>
    ''' A new row is created as "FFFFFF". A stored "FFFFFFFF" also loads as opaque white, because
    ''' all eight digits parse and alpha is forced anyway.
    ''' </summary>
    Private _CustomerDisplayBackColor As Color = Color.White
    <Category("Appearance")>
    <Description("(Color) Background color of customer-facing screen")>
    <DefaultValue(GetType(Color), "White")>
    <ConfigEntry("POSCustomerDisplayBackColor", True, True)>
    Public Property CustomerDisplayBackColor() As Color
        Get
            Return _CustomerDisplayBackColor
        End Get
        Set(value As Color)
            _CustomerDisplayBackColor = value
        End Set
    End Property

#End Region

#Region "Product Not Found Properties"

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ProductNotFoundAsMisc As Boolean = False
    <Category("Logic")>
    <Description("If true, enables logic to transform product-not-found scans into sales against a miscelaneous PLU.")>
    <DefaultValue(False)>
    <ConfigEntry("POSProductNotFoundAsMisc", True, True)>
    Public Property ProductNotFoundAsMisc() As Boolean
        Get
            Return _ProductNotFoundAsMisc
        End Get
        Set(value As Boolean)
            _ProductNotFoundAsMisc = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim, and a new row holds "M". An empty stored value loads as empty text.
    ''' </summary>
    Private _MiscProductCode As String = "M"
    <Category("Logic")>
    <Description("Miscelaneous product code.")>
    <DefaultValue("M")>
    <ConfigEntry("POSMiscProductCode", True, True)>
    Public Property MiscProductCode() As String
        Get
            Return _MiscProductCode
        End Get
        Set(value As String)
            _MiscProductCode = value
        End Set
    End Property

#End Region

#Region "Product Search Properties"

    ''' <summary>
    ''' Sits in the Product Search region, but its Category is Options. Regions and categories play
    ''' no part in storage.
    ''' </summary>
    Private _PrintCashDepositSlipOnShiftEnd As Boolean = False
    <Category("Options")>
    <Description("If True, till will emit a ""Cash Deposit"" slip when the operator ends shift.")>
    <DefaultValue(False)>
    <ConfigEntry("POSPrintCashDepositSlipOnShiftEnd", True, True)>
    Public Property PrintCashDepositSlipOnShiftEnd() As Boolean
        Get
            Return _PrintCashDepositSlipOnShiftEnd
        End Get
        Set(value As Boolean)
            _PrintCashDepositSlipOnShiftEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default and created as an empty value. Any stored prefix text loads unchanged,
    ''' spaces included.
    ''' </summary>
    Private _ProductSearchBarcodePrefixFilter As String = String.Empty
    <Category("Operational")>
    <Description("Defines the prefix characters to match on the product barcode to allow the item to be displayed in the Product Search.")>
    <DefaultValue("")>
    <ConfigEntry("POSProductSearchBarcodePrefixFilter", True, True)>
    Public Property ProductSearchBarcodePrefixFilter() As String
        Get
            Return _ProductSearchBarcodePrefixFilter
        End Get
        Set(value As String)
            _ProductSearchBarcodePrefixFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _SimplifiedManualEftpos As Boolean = False
    <Category("Operational")>
    <Description("When true, switches the EFTPOS payment type to work like the cash payment type.")>
    <DefaultValue(False)>
    <ConfigEntry("POSSimplifiedManualEftpos", True, True)>
    Public Property SimplifiedManualEftpos() As Boolean
        Get
            Return _SimplifiedManualEftpos
        End Get
        Set(value As Boolean)
            _SimplifiedManualEftpos = value
        End Set
    End Property

#End Region

#Region "Loyaltyapp Properties"

    ''' <summary>
    ''' Empty by default. A stored value loads verbatim.
    ''' </summary>
    Private _LoyaltyAppUser As String = String.Empty
    <Category("Integration")>
    <Description("Loyalty app account e-mail")>
    <DefaultValue("")>
    <ConfigEntry("POSLoyaltyAppUser", True, True)>
    Public Property LoyaltyAppUser() As String
        Get
            Return _LoyaltyAppUser
        End Get
        Set(value As String)
            _LoyaltyAppUser = value
        End Set
    End Property

    Private _LoyaltyAppPass As String = String.Empty
    <Category("Integration")>
    <Description("Loyalty app account password")>
    <DefaultValue("")>
    <ConfigEntry("POSLoyaltyAppPass", True, True)>
    Public Property LoyaltyAppPass() As String
        Get
            Return _LoyaltyAppPass
        End Get
        Set(value As String)
            _LoyaltyAppPass = value
        End Set
    End Property

    Private _LoyaltyAppPin As String = String.Empty
    <Category("Integration")>
    <Description("Loyalty app account PIN code")>
    <DefaultValue("")>
    <ConfigEntry("POSLoyaltyAppPin", True, True)>
    Public Property LoyaltyAppPin() As String
        Get
            Return _LoyaltyAppPin
        End Get
        Set(value As String)
            _LoyaltyAppPin = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An unrecognised stored word loads as False.
    ''' </summary>
    Private _LoyaltyAppEnableTimeout As Boolean = True
    <Category("Integration")>
    <Description("(Boolean) When True, a timeout will be placed on Loyaltyapp transactions.")>
    <DefaultValue(True)>
    <ConfigEntry("POSLoyaltyAppEnableTimeout", True, True)>
    Public Property LoyaltyAppEnableTimeout() As Boolean
        Get
            Return _LoyaltyAppEnableTimeout
        End Get
        Set(ByVal value As Boolean)
            _LoyaltyAppEnableTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "10000". A stored "10s" or "10000.0" fails Integer.TryParse and keeps 10000.
    ''' </summary>
    Private _LoyaltyAppEarnTimeout As Integer = 10000 '10 seconds
    <Category("Integration")>
    <Description("(Integer) Specifies the timeout, in ms, before aborting a Loyaltyapp points earn during tender.")>
    <DefaultValue(10000)>
    <ConfigEntry("POSLoyaltyAppEarnTimeout", True, True)>
    Public Property LoyaltyAppEarnTimeout() As Integer
        Get
            Return _LoyaltyAppEarnTimeout
        End Get
        Set(ByVal value As Integer)
            _LoyaltyAppEarnTimeout = value
        End Set
    End Property

#End Region

#Region "End Shift Properties"

    ''' <summary>
    ''' Enum settings are stored by member name, so this default is stored as "Original". They are
    ''' read case-sensitively, so the stored text must match a member name exactly.
    ''' </summary>
    Private _SaleMode As modEnums.SaleModeEnum = modEnums.SaleModeEnum.Original
    ''' <summary>
    ''' The key is SaleMode, with no prefix and the same spelling as the property.
    ''' </summary>
    <Category("Operational")>
    <Description("Whether to use the original sales screen, or the ""boutique"" scales screen.")>
    <DefaultValue(GetType(modEnums.SaleModeEnum), "Original")>
    <ConfigEntry("SaleMode", True, True)>
    Public Property SaleMode() As modEnums.SaleModeEnum
        Get
            Return _SaleMode
        End Get
        Set(ByVal value As modEnums.SaleModeEnum)
            _SaleMode = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under its own name without a POS prefix and created as "0". Nothing here checks that
    ''' the stored number is non-negative.
    ''' </summary>
    Private _SaleDemographicForceCaptureInterval As Integer = 0
    <Category("Operational")>
    <Description("How many sales before forcing the operator to capture demographic information.")>
    <DefaultValue(0)>
    <ConfigEntry("SaleDemographicForceCaptureInterval", True, True)>
    Public Property SaleDemographicForceCaptureInterval() As Integer
        Get
            Return _SaleDemographicForceCaptureInterval
        End Get
        Set(value As Integer)
            _SaleDemographicForceCaptureInterval = value
        End Set
    End Property
    ''' <summary>
    ''' A new row is created as "90EE90". A stored "#90EE90" fails the hex parse and keeps the
    ''' current colour.
    ''' </summary>
    Private _PosButtonSelectedForeColor As System.Drawing.Color = System.Drawing.Color.LightGreen
    <Category("Appearance")>
    <Description("For color for selected buttons in boutique mode")>
    <DefaultValue(GetType(Color), "LightGreen")>
    <ConfigEntry("POSButtonSelectedForeColor", True, True)>
    Public Property PosButtonSelectedForeColor() As Color
        Get
            Return _PosButtonSelectedForeColor
        End Get
        Set(value As Color)
            _PosButtonSelectedForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Black saves as "000000", which loads back as opaque black because alpha is forced to FF. An
    ''' all-zero stored value therefore never yields a transparent colour.
    ''' </summary>
    Private _PosButtonSelectedBackColor As System.Drawing.Color = System.Drawing.Color.Black
    <Category("Appearance")>
    <Description("Back color for selected buttons in boutique mode")>
    <DefaultValue(GetType(Color), "Black")>
    <ConfigEntry("POSButtonSelectedBackColor", True, True)>
    Public Property PosButtonSelectedBackColor() As Color
        Get
            Return _PosButtonSelectedBackColor
        End Get
        Set(value As Color)
            _PosButtonSelectedBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An empty stored value loads as False.
    ''' </summary>
    Private _PosPrintReceipt As Boolean = True
    <Category("Operational")>
    <Description("(True/False) When true, print receipts (???)")>
    <DefaultValue(True)>
    <ConfigEntry("POSPrintReceipt", True, True)>
    Public Property PosPrintReceipt() As Boolean
        Get
            Return _PosPrintReceipt
        End Get
        Set(value As Boolean)
            _PosPrintReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' CLng makes the attribute's value a Long. A boxed Integer 1 does not Equal a boxed Long 1, so
    ''' an Integer here would never compare equal to the property's value.
    ''' </summary>
    Private _PosDefaultSaleCustomerID As Long = 1
    ''' <summary>
    ''' Long.TryParse reads the stored text, so "1" loads as 1L. The row sits under
    ''' POSDefaultSaleCustomerID.
    ''' </summary>
    <Category("Logic")>
    <Description("Default CustomerID to use when no customer is selected")>
    <DefaultValue(CLng(1))>
    <ConfigEntry("POSDefaultSaleCustomerID", True, True)>
    Public Property PosDefaultSaleCustomerID() As Long
        Get
            Return _PosDefaultSaleCustomerID
        End Get
        Set(value As Long)
            _PosDefaultSaleCustomerID = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "Local". The stored text must name a member
    ''' exactly.
    ''' </summary>
    Private _PosGiftCardSource As modEnums.GiftCardSource = modEnums.GiftCardSource.Local
    <Category("Logic")>
    <Description("Where to query for gift cards")>
    <DefaultValue(GetType(modEnums.GiftCardSource), "Local")>
    <ConfigEntry("POSGiftCardSource", True, True)>
    Public Property PosGiftCardSource() As modEnums.GiftCardSource
        Get
            Return _PosGiftCardSource
        End Get
        Set(value As modEnums.GiftCardSource)
            _PosGiftCardSource = value
        End Set
    End Property

    ''' <summary>
    ''' Category Appearance has no effect on storage. The row is created as "False".
    ''' </summary>
    Private _PosEndShiftEnterDenominations As Boolean = False
    <Category("Appearance")>
    <Description("If true, the operator will be asked to enter denomination counts when ending shift")>
    <DefaultValue(False)>
    <ConfigEntry("POSEndShiftEnterDenominations", True, True)>
    Public Property PosEndShiftEnterDenominations() As Boolean
        Get
            Return _PosEndShiftEnterDenominations
        End Get
        Set(value As Boolean)
            _PosEndShiftEnterDenominations = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableAutoKitting As Boolean = False
    <Category("Logic")>
    <Description("When true, kits will be added to sale when tendering")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableAutoKitting", True, True)>
    Public Property EnableAutoKitting() As Boolean
        Get
            Return _EnableAutoKitting
        End Get
        Set(value As Boolean)
            _EnableAutoKitting = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under DefaultSaleAccountProduct, without a POS prefix. An empty default is created as
    ''' an empty value.
    ''' </summary>
    Private _DefaultSaleAccountProduct As String = String.Empty
    <Category("Logic")>
    <Description("Product PLU for invoice payments")>
    <DefaultValue("")>
    <ConfigEntry("DefaultSaleAccountProduct", True, True)>
    Public Property DefaultSaleAccountProduct() As String
        Get
            Return _DefaultSaleAccountProduct
        End Get
        Set(value As String)
            _DefaultSaleAccountProduct = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ShowExpectedCountOnShiftEnd As Boolean = False
    <Category("Appearance")>
    <Description("When true, the expected till count will be shown on the End Shift screen")>
    <DefaultValue(False)>
    <ConfigEntry("POSShowExpectedCountOnShiftEnd", True, True)>
    Public Property ShowExpectedCountOnShiftEnd() As Boolean
        Get
            Return _ShowExpectedCountOnShiftEnd
        End Get
        Set(value As Boolean)
            _ShowExpectedCountOnShiftEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "Ask".
    ''' </summary>
    Private _SecondReceiptPrintMode As modEnums.SecondReceiptPrintModeEnum = modEnums.SecondReceiptPrintModeEnum.Ask
    <Category("Operational")>
    <Description("How to handle the second receipt printer (do not print, print always, ask operator)")>
    <DefaultValue(GetType(modEnums.SecondReceiptPrintModeEnum), "Ask")>
    <ConfigEntry("POSSecondReceiptPrintMode", True, True)>
    Public Property SecondReceiptPrintMode() As modEnums.SecondReceiptPrintModeEnum
        Get
            Return _SecondReceiptPrintMode
        End Get
        Set(value As modEnums.SecondReceiptPrintModeEnum)
            _SecondReceiptPrintMode = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "Basic".
    ''' </summary>
    Private _ReceiptMethod As modEnums.ReceiptMethodEnum = modEnums.ReceiptMethodEnum.Basic
    <Category("Operational")>
    <Description("How to handle receipt printing - Basic = original default method, Popup = popup screen replacing the cash display")>
    <DefaultValue(GetType(modEnums.ReceiptMethodEnum), "Basic")>
    <ConfigEntry("POSReceiptMethod", True, True)>
    Public Property ReceiptMethod() As modEnums.ReceiptMethodEnum
        Get
            Return _ReceiptMethod
        End Get
        Set(value As modEnums.ReceiptMethodEnum)
            _ReceiptMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Layout names are stored verbatim with their inner spaces, so a new row holds "Serial
    ''' Receipt".
    ''' </summary>
    Private _ReceiptLayoutCamera As String = "Serial Receipt"
    <Category("Operational")>
    <Description("Which receipt layout to use for serial camera receipts")>
    <DefaultValue("Serial Receipt")>
    <ConfigEntry("POSReceiptLayoutCamera", True, True)>
    Public Property ReceiptLayoutCamera() As String
        Get
            Return _ReceiptLayoutCamera
        End Get
        Set(value As String)
            _ReceiptLayoutCamera = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Sale Receipt". The text is matched nowhere in this class.
    ''' </summary>
    Private _ReceiptLayoutCustomer As String = "Sale Receipt"
    <Category("Operational")>
    <Description("Which receipt layout to use for customer receipts.")>
    <DefaultValue("Sale Receipt")>
    <ConfigEntry("POSReceiptLayoutCustomer", True, True)>
    Public Property ReceiptLayoutCustomer() As String
        Get
            Return _ReceiptLayoutCustomer
        End Get
        Set(value As String)
            _ReceiptLayoutCustomer = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Sale Receipt 2", spaces and digit included.
    ''' </summary>
    Private _ReceiptLayoutKitchen As String = "Sale Receipt 2"
    <Category("Operational")>
    <Description("Which receipt layout to use for kitchen dockets.")>
    <DefaultValue("Sale Receipt 2")>
    <ConfigEntry("POSReceiptLayoutKitchen", True, True)>
    Public Property ReceiptLayoutKitchen() As String
        Get
            Return _ReceiptLayoutKitchen
        End Get
        Set(value As String)
            _ReceiptLayoutKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ReceiptLayoutOperatorChoose As Boolean = False
    <Category("Operational")>
    <Description("Operator chooses which receipt layout to use (customer or kitchen).")>
    <DefaultValue(False)>
    <ConfigEntry("POSReceiptLayoutOperatorChoose", True, True)>
    Public Property ReceiptLayoutOperatorChoose() As Boolean
        Get
            Return _ReceiptLayoutOperatorChoose
        End Get
        Set(value As Boolean)
            _ReceiptLayoutOperatorChoose = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default and stored verbatim. This class does not check the text's form.
    ''' </summary>
    Private _SyncServer As String = String.Empty
    <Category("Network")>
    <Description("Sync server address to use for POS terminals to talk to each other.")>
    <DefaultValue("")>
    <ConfigEntry("POSSyncServer", True, True)>
    Public Property SyncServer() As String
        Get
            Return _SyncServer
        End Get
        Set(value As String)
            _SyncServer = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "32019". Nothing here limits the value to a port range, so any Integer text
    ''' loads.
    ''' </summary>
    Private _SyncPort As Integer = 32019
    <Category("Network")>
    <Description("Sync server port to use for POS temrinals to talk to each other.")>
    <DefaultValue(32019)>
    <ConfigEntry("POSSyncPort", True, True)>
    Public Property SyncPort() As Integer
        Get
            Return _SyncPort
        End Get
        Set(value As Integer)
            _SyncPort = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _LabelPrintingForceOnGetWeight As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, a label is printed when a product is weighed on an attached scale.")>
    <DefaultValue(False)>
    <ConfigEntry("POSLabelPrintingForceOnGetWeight", True, True)>
    Public Property LabelPrintingForceOnGetWeight() As Boolean
        Get
            Return _LabelPrintingForceOnGetWeight
        End Get
        Set(value As Boolean)
            _LabelPrintingForceOnGetWeight = value
        End Set
    End Property

    ''' <summary>
    ''' A path is stored as one String, so backslashes and commas survive unchanged. Only list
    ''' settings are split.
    ''' </summary>
    Private _SupportExe As String = String.Empty
    <Category("Operational")>
    <Description("Path and file name to TeamViewerQS.exe. Local machine configuration can override this.")>
    <DefaultValue("")>
    <ConfigEntry("SupportExe", True, True)>
    Public Property SupportExe() As String
        Get
            Return _SupportExe
        End Get
        Set(value As String)
            _SupportExe = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. An empty stored value loads as empty text.
    ''' </summary>
    Private _CustomerScreenIdleText As String = String.Empty
    <Category("Appearance")>
    <Description("The text to display on the customer screen when no sale is active.")>
    <DefaultValue("")>
    <ConfigEntry("POSCustomerScreenIdleText", True, True)>
    Public Property CustomerScreenIdleText() As String
        Get
            Return _CustomerScreenIdleText
        End Get
        Set(value As String)
            _CustomerScreenIdleText = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _DisableTare As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, tares are disabled on the POS")>
    <DefaultValue(False)>
    <ConfigEntry("POSDisableTare", True, True)>
    Public Property DisableTare() As Boolean
        Get
            Return _DisableTare
        End Get
        Set(value As Boolean)
            _DisableTare = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _RemindGiveGiftCard As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, the operator will be reminded to give/return gift cards to customer.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRemindGiveGiftCard", True, True)>
    Public Property RemindGiveGiftCard() As Boolean
        Get
            Return _RemindGiveGiftCard
        End Get
        Set(value As Boolean)
            _RemindGiveGiftCard = value
        End Set
    End Property

    ''' <summary>
    ''' Saved as "0.05", keeping the two decimal places of 0.05D. A stored ".05" also parses to
    ''' 0.05.
    ''' </summary>
    Private _RemindGiveGiftCardMinValue As Decimal = 0.05D
    <Category("Operational")>
    <Description("The minimum value that needs to remain on the gift card for the operator to receive a reminder.")>
    <DefaultValue(GetType(Decimal), "0.05")>
    <ConfigEntry("POSRemindGiveGiftCardMinValue", True, True)>
    Public Property RemindGiveGiftCardMinValue() As Decimal
        Get
            Return _RemindGiveGiftCardMinValue
        End Get
        Set(value As Decimal)
            _RemindGiveGiftCardMinValue = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "32020". It is stored independently of SyncPort, and nothing here keeps the two
    ''' apart.
    ''' </summary>
    Private _SyncMonitorPort As Integer = 32020
    <Category("Network")>
    <Description("Sync server monitor port to use for the POS Monitor application.")>
    <DefaultValue(32020)>
    <ConfigEntry("POSSyncMonitorPort", True, True)>
    Public Property SyncMonitorPort() As Integer
        Get
            Return _SyncMonitorPort
        End Get
        Set(value As Integer)
            _SyncMonitorPort = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _MarkdownAdvanced As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, markdown entry will use the new dollar/pecent option.")>
    <DefaultValue(False)>
    <ConfigEntry("POSMarkdownAdvanced", True, True)>
    Public Property MarkdownAdvanced() As Boolean
        Get
            Return _MarkdownAdvanced
        End Get
        Set(value As Boolean)
            _MarkdownAdvanced = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ForceLoyaltyApp As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, Loyalty app vouchers will be generated without asking.")>
    <DefaultValue(False)>
    <ConfigEntry("POSForceLoyaltyApp", True, True)>
    Public Property ForceLoyaltyApp() As Boolean
        Get
            Return _ForceLoyaltyApp
        End Get
        Set(value As Boolean)
            _ForceLoyaltyApp = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "0". A stored "0x5" fails Integer.TryParse and keeps 0.
    ''' </summary>
    Private _PublicHolidayDefaultDiscountTypeID As Integer = 0
    <Category("Logic")>
    <Description("Defines the default Discount Type to use on public holidays.")>
    <DefaultValue(0)>
    <ConfigEntry("POSPublicHolidayDefaultDiscountTypeID", True, True)>
    Public Property PublicHolidayDefaultDiscountTypeID() As Integer
        Get
            Return _PublicHolidayDefaultDiscountTypeID
        End Get
        Set(value As Integer)
            _PublicHolidayDefaultDiscountTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "0" under its own key, separate from the discount type setting.
    ''' </summary>
    Private _PublicHolidayDefaultDiscountReasonID As Integer = 0
    <Category("Logic")>
    <Description("Defines the default Discount Reason to use on public holidays.")>
    <DefaultValue(0)>
    <ConfigEntry("POSPublicHolidayDefaultDiscountReasonID", True, True)>
    Public Property PublicHolidayDefaultDiscountReasonID() As Integer
        Get
            Return _PublicHolidayDefaultDiscountReasonID
        End Get
        Set(value As Integer)
            _PublicHolidayDefaultDiscountReasonID = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _HotCashierRequirePassword As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, selecting a hot cashier button will ask for that cashier's password.")>
    <DefaultValue(False)>
    <ConfigEntry("POSHotCashierRequirePassword", True, True)>
    Public Property HotCashierRequirePassword() As Boolean
        Get
            Return _HotCashierRequirePassword
        End Get
        Set(value As Boolean)
            _HotCashierRequirePassword = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "6". Nothing here checks that the stored number is positive.
    ''' </summary>
    Private _HotCashierNumButtonsHorizontal As Integer = 6
    <Category("Appearance")>
    <Description("(Integer) The number of buttons to display horizontally on the Hot Cashier screen.")>
    <DefaultValue(6)>
    <ConfigEntry("POSHotCashierNumButtonsHorizontal", True, True)>
    Public Property HotCashierNumButtonsHorizontal() As Integer
        Get
            Return _HotCashierNumButtonsHorizontal
        End Get
        Set(value As Integer)
            _HotCashierNumButtonsHorizontal = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "2", stored independently of the horizontal count.
    ''' </summary>
    Private _HotCashierNumButtonsVertical As Integer = 2
    <Category("Appearance")>
    <Description("(Integer) The number of buttons to display vertically on the Hot Cashier screen.")>
    <DefaultValue(2)>
    <ConfigEntry("POSHotCashierNumButtonsVertical", True, True)>
    Public Property HotCashierNumButtonsVertical() As Integer
        Get
            Return _HotCashierNumButtonsVertical
        End Get
        Set(value As Integer)
            _HotCashierNumButtonsVertical = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ShowPricePerUnit As Boolean = False
    <Category("Appearance")>
    <Description("(True/False) When True, the Price/Unit column is shown on the POS.")>
    <DefaultValue(False)>
    <ConfigEntry("POSShowPricePerUnit", True, True)>
    Public Property ShowPricePerUnit() As Boolean
        Get
            Return _ShowPricePerUnit
        End Get
        Set(value As Boolean)
            _ShowPricePerUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _MarkdownUseUnitPrice As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, markdowns will use the unit price, rather than the line total.")>
    <DefaultValue(False)>
    <ConfigEntry("POSMarkdownUseUnitPrice", True, True)>
    Public Property MarkdownUseUnitPrice() As Boolean
        Get
            Return _MarkdownUseUnitPrice
        End Get
        Set(value As Boolean)
            _MarkdownUseUnitPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "SaleBegin". The names listed in the Description
    ''' are text only and are not checked against the enum.
    ''' </summary>
    Private _ProductCacheTrigger As modEnums.ProductCacheTriggerEnum = modEnums.ProductCacheTriggerEnum.SaleBegin
    <Category("Logic")>
    <Description("(SaleBegin/LogIn/OperatorSelect) Determines when the local data cache is refreshed.")>
    <DefaultValue(GetType(modEnums.ProductCacheTriggerEnum), "SaleBegin")>
    <ConfigEntry("POSProductCacheTrigger", True, True)>
    Public Property ProductCacheTrigger() As modEnums.ProductCacheTriggerEnum
        Get
            Return _ProductCacheTrigger
        End Get
        Set(value As modEnums.ProductCacheTriggerEnum)
            _ProductCacheTrigger = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableRestarauntMode As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, restaraunt features will be enabled.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableRestarauntMode", True, True)>
    Public Property EnableRestarauntMode() As Boolean
        Get
            Return _EnableRestarauntMode
        End Get
        Set(value As Boolean)
            _EnableRestarauntMode = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _CreateGiftCardOnSale As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, gift cards will be created when sold, if they don't exist.")>
    <DefaultValue(False)>
    <ConfigEntry("POSCreateGiftCardOnSale", True, True)>
    Public Property CreateGiftCardOnSale() As Boolean
        Get
            Return _CreateGiftCardOnSale
        End Get
        Set(value As Boolean)
            _CreateGiftCardOnSale = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _AllowCreateManualGiftCard As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, operator can create a gift card from the Check Value screen, if they don't exist.")>
    <DefaultValue(False)>
    <ConfigEntry("POSAllowCreateManualGiftCard", True, True)>
    Public Property AllowCreateManualGiftCard() As Boolean
        Get
            Return _AllowCreateManualGiftCard
        End Get
        Set(value As Boolean)
            _AllowCreateManualGiftCard = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim. Nothing here validates the pattern, so an invalid expression loads as
    ''' ordinary text.
    ''' </summary>
    Private _GiftCardRegEx As String = String.Empty
    <Category("Logic")>
    <Description("(Regex) Regular expression used to determine if a scan is a gift card. Disabled if blank.")>
    <DefaultValue("")>
    <ConfigEntry("POSGiftCardRegex", True, True)>
    Public Property GiftCardRegEx() As String
        Get
            Return _GiftCardRegEx
        End Get
        Set(value As String)
            _GiftCardRegEx = value
        End Set
    End Property

    ''' <summary>
    ''' Each item is a "name|digit" pair, and the list is saved joined with commas, so neither part
    ''' may contain a comma.
    ''' </summary>
    Private _ProductQueryFields As New List(Of String)({"ProductCode|1", "Barcode|1", "Description|1", "WeightBased|0", "PricePerUnitIncTax|0"})
    ''' <summary>
    ''' No DefaultValue attribute is given. The row is created with the five pairs joined by commas.
    ''' A stored item without a pipe still loads, because the String list parser checks nothing
    ''' inside items.
    ''' </summary>
    <Category("Operational")>
    <Description("(String List) Which fields to display in Product Query window.")>
    <ConfigEntry("POSProductQueryFields", True, True)>
    <Editor(GetType(ProductQueryFieldsEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ProductQueryFields() As List(Of String)
        Get
            Return _ProductQueryFields
        End Get
        Set(value As List(Of String))
            _ProductQueryFields = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _RemindLoyaltyApp As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, POS will remind operator to ask customer if they have Loyalty app.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRemindLoyaltyApp", True, True)>
    Public Property RemindLoyaltyApp() As Boolean
        Get
            Return _RemindLoyaltyApp
        End Get
        Set(value As Boolean)
            _RemindLoyaltyApp = value
        End Set
    End Property

    ''' <summary>
    ''' An empty list saves as an empty string and loads back empty, because the Integer list parser
    ''' drops blank items.
    ''' </summary>
    Private _ProductQueryTypeFilter As New List(Of Integer)
    ''' <summary>
    ''' A stored "4,x,7" loads as {4, 7}. The dropped item is lost at the next save, which writes
    ''' "4,7".
    ''' </summary>
    <Category("Operational")>
    <Description("(Integer List) Which product type IDs to show in Product Query window. LEave blank to enable all.")>
    <ConfigEntry("POSProductQueryTypeFilter", True, True)>
    <Editor(GetType(ProductQueryTypeFilterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ProductQueryTypeFilter() As List(Of Integer)
        Get
            Return _ProductQueryTypeFilter
        End Get
        Set(value As List(Of Integer))
            _ProductQueryTypeFilter = value
        End Set
    End Property

    ''' <summary>
    ''' A String setting is stored whole. Only List properties are split on commas, so the commas in
    ''' this text are safe.
    ''' </summary>
    Private _LoyaltyVoucherBlurb As String = "Loyalty app is a free, easy-to-use rewards program where you earn and use Loyalty app points* redeemable at this store. To redeem your points, simply download Loyalty app from the App Store or Google Play, follow the sign-up instructions, then tap ""Earn"" and than the code below to add points to your account."
    ''' <summary>
    ''' The DefaultValue repeats the initializer text, including the doubled quotes that each stand
    ''' for one quote character.
    ''' </summary>
    <Category("Operational")>
    <Description("(String) Short blurb to display on ""Earn Points"" Loyalty app vouchers.")>
    <DefaultValue("Loyalty app is a free, easy-to-use rewards program where you earn and use Loyalty app points* redeemable at this store. To redeem your points, simply download Loyalty app from the App Store or Google Play, follow the sign-up instructions, then tap ""Earn"" and than the code below to add points to your account.")>
    <ConfigEntry("POSLoyaltyVoucherBlurb", True, True)>
    Public Property LoyaltyVoucherBlurb() As String
        Get
            Return _LoyaltyVoucherBlurb
        End Get
        Set(value As String)
            _LoyaltyVoucherBlurb = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _NoDiscountOnPriceBreak As Boolean = False
    <Category("Logic")>
    <Description("If true, discounts will not be applied to sale items that are part of a price break.")>
    <DefaultValue(False)>
    <ConfigEntry("POSNoDiscountOnPriceBreak", True, True)>
    Public Property NoDiscountOnPriceBreak() As Boolean
        Get
            Return _NoDiscountOnPriceBreak
        End Get
        Set(value As Boolean)
            _NoDiscountOnPriceBreak = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _MarkdownMultiMode As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, markdown entry will use the multi-mode entry (line/item/percent).")>
    <DefaultValue(False)>
    <ConfigEntry("POSMarkdownMultiMode", True, True)>
    Public Property MarkdownMultiMode() As Boolean
        Get
            Return _MarkdownMultiMode
        End Get
        Set(value As Boolean)
            _MarkdownMultiMode = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An empty stored value loads as False.
    ''' </summary>
    Private _ShowWeightColumn As Boolean = True
    <Category("Appearance")>
    <Description("(True/False) When True, the Weight column is shown on the POS.")>
    <DefaultValue(True)>
    <ConfigEntry("POSShowWeightColumn", True, True)>
    Public Property ShowWeightColumn() As Boolean
        Get
            Return _ShowWeightColumn
        End Get
        Set(value As Boolean)
            _ShowWeightColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default and stored verbatim like any other String setting.
    ''' </summary>
    Private _EberApiKey As String = String.Empty
    <Category("Integration")>
    <Description("(String) API key to use for Eber integration. If blank, Eber will be disabled.")>
    <DefaultValue("")>
    <ConfigEntry("POSEberApiKey", True, True)>
    Public Property EberApiKey() As String
        Get
            Return _EberApiKey
        End Get
        Set(value As String)
            _EberApiKey = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the full address text. Any string loads, so a trailing slash or other variation is
    ''' kept exactly as stored.
    ''' </summary>
    Private _EberBaseUrl As String = "https://api.eber.co/v3/public/integration"
    <Category("Integration")>
    <Description("(String) Address of the Eber API; point it at a local stand-in to run without the Eber servers.")>
    <DefaultValue("https://api.eber.co/v3/public/integration")>
    <ConfigEntry("POSEberBaseUrl", True, True)>
    Public Property EberBaseUrl() As String
        Get
            Return _EberBaseUrl
        End Get
        Set(value As String)
            _EberBaseUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "ProductType".
    ''' </summary>
    Private _EberCategorySource As modEnums.EberCategorySourceEnum = modEnums.EberCategorySourceEnum.ProductType
    <Category("Integration")>
    <Description("(Enum) What category source to use when sending sale lines to Eber. Values: ProductType, ProductCategory, ProductGrade.")>
    <DefaultValue(GetType(modEnums.EberCategorySourceEnum), "ProductType")>
    <ConfigEntry("POSEberCategorySource", True, True)>
    Public Property EberCategorySource() As modEnums.EberCategorySourceEnum
        Get
            Return _EberCategorySource
        End Get
        Set(value As modEnums.EberCategorySourceEnum)
            _EberCategorySource = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. A stored product code loads unchanged.
    ''' </summary>
    Private _EberDollarOffPLU As String = String.Empty
    <Category("Integration")>
    <Description("(String) PLU to use for $-off reward products.")>
    <DefaultValue("")>
    <ConfigEntry("POSEberDollarOffPLU", True, True)>
    Public Property EberDollarOffPLU() As String
        Get
            Return _EberDollarOffPLU
        End Get
        Set(value As String)
            _EberDollarOffPLU = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ForceEber As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, Eber points will be issued without asking.")>
    <DefaultValue(False)>
    <ConfigEntry("POSForceEber", True, True)>
    Public Property ForceEber() As Boolean
        Get
            Return _ForceEber
        End Get
        Set(value As Boolean)
            _ForceEber = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EberUseCustomer As Boolean = False
    <Category("Integration")>
    <Description("(True/False) When True, PCS customers will be used to match Eber customers.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEberUseCustomer", True, True)>
    Public Property EberUseCustomer() As Boolean
        Get
            Return _EberUseCustomer
        End Get
        Set(value As Boolean)
            _EberUseCustomer = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False", independent of EberUseCustomer.
    ''' </summary>
    Private _EberUseCustomerAutoAdd As Boolean = False
    <Category("Integration")>
    <Description("(True/False) When True, if an Eber customer is not found in PCS, it will be added.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEberUseCustomerAutoAdd", True, True)>
    Public Property EberUseCustomerAutoAdd() As Boolean
        Get
            Return _EberUseCustomerAutoAdd
        End Get
        Set(value As Boolean)
            _EberUseCustomerAutoAdd = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "0". A stored "5.5" fails Integer.TryParse and keeps the current value.
    ''' </summary>
    Private _ChangeDisplayTimeout As Integer = 0
    <Category("Operational")>
    <Description("(Integer) Number of seconds to display 'cash change' screen. 0 to disable timeout.")>
    <DefaultValue(0)>
    <ConfigEntry("POSChangeDisplayTimeout", True, True)>
    Public Property ChangeDisplayTimeout() As Integer
        Get
            Return _ChangeDisplayTimeout
        End Get
        Set(value As Integer)
            _ChangeDisplayTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Stored by member name, so a new row holds "PercentageOff".
    ''' </summary>
    Private _MarkdownPercentageMethod As modEnums.PercentageMarkdownTypeEnum = modEnums.PercentageMarkdownTypeEnum.PercentageOff
    <Category("Operational")>
    <Description("(Enum) Percentage markdown method to use when operator changes price by percentage.")>
    <DefaultValue(GetType(modEnums.PercentageMarkdownTypeEnum), "PercentageOff")>
    <ConfigEntry("POSMarkdownPercentageMethod", True, True)>
    Public Property MarkdownPercentageMethod() As modEnums.PercentageMarkdownTypeEnum
        Get
            Return _MarkdownPercentageMethod
        End Get
        Set(value As modEnums.PercentageMarkdownTypeEnum)
            _MarkdownPercentageMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". The doubled quotes in the Description store one quote character each.
    ''' </summary>
    Private _LabelPrintDefaultUseIW As Boolean = True
    <Category("Operational")>
    <Description("(True/False) When True, label printing from POS will default to selecting ""IW"" packaging type, if exists.")>
    <DefaultValue(True)>
    <ConfigEntry("POSLabelPrintDefaultUseIW", True, True)>
    Public Property LabelPrintDefaultUseIW() As Boolean
        Get
            Return _LabelPrintDefaultUseIW
        End Get
        Set(value As Boolean)
            _LabelPrintDefaultUseIW = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _CashTenderDenomAdditiveMode As Boolean = False
    <Category("Operational")>
    <Description("(True/False) When True, denomination buttons add to the cash total, rather than replace total.")>
    <DefaultValue(False)>
    <ConfigEntry("POSCashTenderDenomAdditiveMode", True, True)>
    Public Property CashTenderDenomAdditiveMode() As Boolean
        Get
            Return _CashTenderDenomAdditiveMode
        End Get
        Set(value As Boolean)
            _CashTenderDenomAdditiveMode = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _PriceBreaksAsKits As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, price breaks will be treated as kits.")>
    <DefaultValue(False)>
    <ConfigEntry("POSPriceBreaksAsKits", True, True)>
    Public Property PriceBreaksAsKits() As Boolean
        Get
            Return _PriceBreaksAsKits
        End Get
        Set(value As Boolean)
            _PriceBreaksAsKits = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An unrecognised stored word loads as False.
    ''' </summary>
    Private _ShowSafeDropButton As Boolean = True
    <Category("Appearance")>
    <Description("(True/False) When True, the Safe Drop button is shown on the sales screen.")>
    <DefaultValue(True)>
    <ConfigEntry("POSShowSafeDropButton", True, True)>
    Public Property ShowSafeDropButton() As Boolean
        Get
            Return _ShowSafeDropButton
        End Get
        Set(value As Boolean)
            _ShowSafeDropButton = value
        End Set
    End Property

#End Region

#Region "Sale Button Highlight Properties"

    ''' <summary>
    ''' Each highlight setting in this region is stored by member name. All default to "None" except
    ''' the Tender button, whose row is created as "Green".
    ''' </summary>
    Private _ButtonHighlightCancelEntry As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Cancel Entry button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightCancelEntry", True, True)>
    Public Property ButtonHighlightCancelEntry() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightCancelEntry
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightCancelEntry = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "None", stored under its own key.
    ''' </summary>
    Private _ButtonHighlightDeleteRow As ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Delete Row button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightDeleteRow", True, True)>
    Public Property ButtonHighlightDeleteRow() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightDeleteRow
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightDeleteRow = value
        End Set
    End Property

    Private _ButtonHighlightChangeQty As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Change Wt/Qty button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightChangeQty", True, True)>
    Public Property ButtonHighlightChangeQty() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightChangeQty
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightChangeQty = value
        End Set
    End Property

    Private _ButtonHighlightPrintLabel As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Print Label button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightPrintLabel", True, True)>
    Public Property ButtonHighlightPrintLabel() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightPrintLabel
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightPrintLabel = value
        End Set
    End Property

    Private _ButtonHighlightProductMenu As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Product Menu button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightProductMenu", True, True)>
    Public Property ButtonHighlightProductMenu() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightProductMenu
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightProductMenu = value
        End Set
    End Property

    Private _ButtonHighlightClearSale As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Clear Sale button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightClearSale", True, True)>
    Public Property ButtonHighlightClearSale() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightClearSale
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightClearSale = value
        End Set
    End Property

    Private _ButtonHighlightRefundRow As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Refund Row button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightRefundRow", True, True)>
    Public Property ButtonHighlightRefundRow() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightRefundRow
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightRefundRow = value
        End Set
    End Property

    Private _ButtonHighlightSearch As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Search button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightSearch", True, True)>
    Public Property ButtonHighlightSearch() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightSearch
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightSearch = value
        End Set
    End Property

    Private _ButtonHighlightReprintReceipt As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Reprint Receipt button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightReprintReceipt", True, True)>
    Public Property ButtonHighlightReprintReceipt() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightReprintReceipt
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightReprintReceipt = value
        End Set
    End Property

    Private _ButtonHighlightHeldSales As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Held Sales button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightHeldSales", True, True)>
    Public Property ButtonHighlightHeldSales() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightHeldSales
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightHeldSales = value
        End Set
    End Property

    Private _ButtonHighlightPriceChange As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Price Change button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightPriceChange", True, True)>
    Public Property ButtonHighlightPriceChange() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightPriceChange
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightPriceChange = value
        End Set
    End Property

    Private _ButtonHighlightCashier As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Cashier button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightCashier", True, True)>
    Public Property ButtonHighlightCashier() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightCashier
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightCashier = value
        End Set
    End Property

    ''' <summary>
    ''' The one highlight setting here whose row is created as "Green" rather than "None".
    ''' </summary>
    Private _ButtonHighlightTender As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.Green
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Tender button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "Green")>
    <ConfigEntry("POSButtonHighlightTender", True, True)>
    Public Property ButtonHighlightTender() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightTender
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightTender = value
        End Set
    End Property

    Private _ButtonHighlightNoSale As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the No Sale button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightNoSale", True, True)>
    Public Property ButtonHighlightNoSale() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightNoSale
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightNoSale = value
        End Set
    End Property

    Private _ButtonHighlightInvoice As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Invoice button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightInvoice", True, True)>
    Public Property ButtonHighlightInvoice() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightInvoice
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightInvoice = value
        End Set
    End Property

    Private _ButtonHighlightAddAmount As modEnums.ButtonHighlightType = modEnums.ButtonHighlightType.None
    <Category("Appearance")>
    <Description("(Enum) Specifies any highlight color for the Add Amount button on the sales screen.")>
    <DefaultValue(GetType(modEnums.ButtonHighlightType), "None")>
    <ConfigEntry("POSButtonHighlightAddAmount", True, True)>
    Public Property ButtonHighlightAddAmount() As modEnums.ButtonHighlightType
        Get
            Return _ButtonHighlightAddAmount
        End Get
        Set(value As modEnums.ButtonHighlightType)
            _ButtonHighlightAddAmount = value
        End Set
    End Property

#End Region

#Region "Product menu reopen"

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ProductMenuReopen As Boolean = False
    <Category("Logic")>
    <Description("(True/False) When True, product menu will reopen after product selection.")>
    <DefaultValue(False)>
    <ConfigEntry("POSProductMenuReopen", True, True)>
    Public Property ProductMenuReopen() As Boolean
        Get
            Return _ProductMenuReopen
        End Get
        Set(ByVal value As Boolean)
            _ProductMenuReopen = value
        End Set
    End Property
#End Region

#Region "Valtatia Loyalty points"

    ''' <summary>
    ''' Using the formula in the description, $20.00 at the default rate of 1 earns 20 points.
    ''' </summary>
    Private _LoyaltyEarnRate As Decimal = 1F
    ''' <summary>
    ''' The 1F literal is a Single converted to Decimal 1, which saves as "1".
    ''' </summary>
    <Category("Logic")>
    <Description("(Decimal) Multiplier to use whem earning Valtatia loyalty points. points = dollars * rate")>
    <DefaultValue(GetType(Decimal), "1")>
    <ConfigEntry("POSLoyaltyEarnRate", True, True)>
    Public Property LoyaltyEarnRate() As [Decimal]
        Get
            Return _LoyaltyEarnRate
        End Get
        Set(ByVal value As [Decimal])
            _LoyaltyEarnRate = value
        End Set
    End Property

    ''' <summary>
    ''' Using the formula in the description, 1000 points at the default 0.005 redeem for $5.00.
    ''' </summary>
    Private _LoyaltyRedeemRate As Decimal = 0.005D
    ''' <summary>
    ''' Saved as "0.005". A stored "1/200" fails Decimal.TryParse and keeps 0.005.
    ''' </summary>
    <Category("Logic")>
    <Description("(Decimal) Multiplier to use when redeeming Valtatia loyalty points. dollars = points * rate")>
    <DefaultValue(GetType(Decimal), "0.005")>
    <ConfigEntry("POSLoyaltyRedeemRate", True, True)>
    Public Property LoyaltyRedeemRate() As Decimal
        Get
            Return _LoyaltyRedeemRate
        End Get
        Set(ByVal value As Decimal)
            _LoyaltyRedeemRate = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under POSLocaltyCardRegex, spelled as declared here, and a row keyed by the
    ''' property's own spelling is not read. The default pattern accepts only text made entirely of
    ''' digits that begins with 2731 and has at least one more digit.
    ''' </summary>
    Private _LoyaltyCardRegex As String = "^(2731[0-9]+)$"
    <Category("Logic")>
    <Description("(String) RegEx for identifying scanned cards at the POS.")>
    <DefaultValue("^(2731[0-9]+)$")>
    <ConfigEntry("POSLocaltyCardRegex", True, True)>
    Public Property LoyaltyCardRegex() As String
        Get
            Return _LoyaltyCardRegex
        End Get
        Set(ByVal value As String)
            _LoyaltyCardRegex = value
        End Set
    End Property

#End Region

#Region "Checkout quote"

    ''' <summary>
    ''' Empty by default and created as an empty value.
    ''' </summary>
    Private _QuoteReceiptFormatName As String = String.Empty
    <Category("Logic")>
    <Description("(String) Which receipt format to use when printing quote receipts. If not specified, defaults to ""Sale Receipt"".")>
    <DefaultValue("")>
    <ConfigEntry("POSQuoteReceiptFormatName", True, True)>
    Public Property QuoteReceiptFormatName() As String
        Get
            Return _QuoteReceiptFormatName
        End Get
        Set(value As String)
            _QuoteReceiptFormatName = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Sale Transfer", stored verbatim.
    ''' </summary>
    Private _TransferDocketFormatName As String = "Sale Transfer"
    <Category("Logic")>
    <Description("(String) Which receipt format to use when printing a sale transfer docket.")>
    <DefaultValue("Sale Transfer")>
    <ConfigEntry("POSTransferDocketFormatName", True, True)>
    Public Property TransferDocketFormatName() As String
        Get
            Return _TransferDocketFormatName
        End Get
        Set(value As String)
            _TransferDocketFormatName = value
        End Set
    End Property

#End Region

#Region "Product Menu Ask For Quantity"

    ''' <summary>
    ''' Created as "True". An empty stored value loads as False.
    ''' </summary>
    Private _ProductMenuAskForQuantity As Boolean = True
    <Category("Operational")>
    <Description("(True/False) When True, quantity-based items from the product menu will allow the operator to enter a quantity.")>
    <DefaultValue(True)>
    <ConfigEntry("POSProductMenuAskForQuantity", True, True)>
    Public Property ProductMenuAskForQuantity() As Boolean
        Get
            Return _ProductMenuAskForQuantity
        End Get
        Set(value As Boolean)
            _ProductMenuAskForQuantity = value
        End Set
    End Property

#End Region

#Region "Shopify Online Orders"

    ''' <summary>
    ''' Created as "False". The doubled quotes in the Description store one quote character each.
    ''' </summary>
    Private _EnableShopifyPicking As Boolean = False
    <Category("Integration")>
    <Description("(True/False) When True, the ""Online Order Pick"" menu item is shown.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableShopifyPicking", True, True)>
    Public Property EnableShopifyPicking() As Boolean
        Get
            Return _EnableShopifyPicking
        End Get
        Set(value As Boolean)
            _EnableShopifyPicking = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "30". Nothing here checks the range of the stored number.
    ''' </summary>
    Private _ShopifyPickingDaysLimit As Integer = 30
    <Category("Integration")>
    <Description("(Integer) The number of days to keep Shopify picking orders visible on the POS.")>
    <DefaultValue(30)>
    <ConfigEntry("POSShopifyPickingDaysLimit", True, True)>
    Public Property ShopifyPickingDaysLimit() As Integer
        Get
            Return _ShopifyPickingDaysLimit
        End Get
        Set(value As Integer)
            _ShopifyPickingDaysLimit = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. A stored product code loads unchanged.
    ''' </summary>
    Private _ShopifyShippingPLU As String = String.Empty
    <Category("Integration")>
    <Description("(String) The product code to use for shipping costs in Shopify orders, if used.")>
    <DefaultValue("")>
    <ConfigEntry("POSShopifyShippingPLU", True, True)>
    Public Property ShopifyShippingPLU() As String
        Get
            Return _ShopifyShippingPLU
        End Get
        Set(value As String)
            _ShopifyShippingPLU = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default, unlike the other layout settings, which start with a layout name.
    ''' </summary>
    Private _ReceiptLayoutPickSlip As String = String.Empty
    <Category("Operational")>
    <Description("Which receipt layout to use for picking slips")>
    <DefaultValue("")>
    <ConfigEntry("POSReceiptLayoutPickSlip", True, True)>
    Public Property ReceiptLayoutPickSlip() As String
        Get
            Return _ReceiptLayoutPickSlip
        End Get
        Set(value As String)
            _ReceiptLayoutPickSlip = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableAutomaticCustomerDiscount As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, default discount details for a selected customer will be automatically set when customer is selected.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableAutomaticCustomerDiscount", True, True)>
    Public Property EnableAutomaticCustomerDiscount() As Boolean
        Get
            Return _EnableAutomaticCustomerDiscount
        End Get
        Set(ByVal value As Boolean)
            _EnableAutomaticCustomerDiscount = value
        End Set
    End Property

#Region "SMS DB Connection"
    ''' <summary>
    ''' Stored whole as one String under SQLConnectionSMS, without a POS prefix. The semicolons and
    ''' equals signs of a connection string pass through unchanged, because only list settings are
    ''' split.
    ''' </summary>
    Private _SQLConnectionSMS As String = String.Empty

    <Category("Connection")>
    <Description("SQL Connection SMS")>
    <DefaultValue("")>
    <ConfigEntry("SQLConnectionSMS", True, True)>
    <Editor(GetType(Valtatia.PropertyGridEditors.ConnectionStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property SQLConnectionSMS() As String
        Get
            Return _SQLConnectionSMS
        End Get
        Set(ByVal Value As String)
            _SQLConnectionSMS = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _AllowLoginWithOperatorBarcode As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, operators may log in to the POS using their operator's card barcode.")>
    <DefaultValue(False)>
    <ConfigEntry("POSAllowLoginWithOperatorBarcode", True, True)>
    Public Property AllowLoginWithOperatorBarcode() As Boolean
        Get
            Return _AllowLoginWithOperatorBarcode
        End Get
        Set(ByVal value As Boolean)
            _AllowLoginWithOperatorBarcode = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An unrecognised stored word loads as False.
    ''' </summary>
    Private _AllowSendSaleToWastage As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) When True, operators may send the current sale to wastage.")>
    <DefaultValue(True)>
    <ConfigEntry("POSAllowSendSaleToWastage", True, True)>
    Public Property AllowSendSaleToWastage() As Boolean
        Get
            Return _AllowSendSaleToWastage
        End Get
        Set(ByVal value As Boolean)
            _AllowSendSaleToWastage = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True" from the initializer.
    ''' </summary>
    Private _AllowStocktake As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) When True, operators may perform stocktake from the POS.")>
    <DefaultValue(True)>
    <ConfigEntry("POSAllowStocktake", True, True)>
    Public Property AllowStocktake() As Boolean
        Get
            Return _AllowStocktake
        End Get
        Set(ByVal value As Boolean)
            _AllowStocktake = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True" from the initializer.
    ''' </summary>
    Private _AllowStockAdjust As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) When True, operators may perform stock adjustments from the POS.")>
    <DefaultValue(True)>
    <ConfigEntry("POSAllowStockAdjust", True, True)>
    Public Property AllowStockAdjust() As Boolean
        Get
            Return _AllowStockAdjust
        End Get
        Set(ByVal value As Boolean)
            _AllowStockAdjust = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True" from the initializer.
    ''' </summary>
    Private _AllowWastage As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) When True, operators may enter product wastage from the POS.")>
    <DefaultValue(True)>
    <ConfigEntry("POSAllowWastage", True, True)>
    Public Property AllowWastage() As Boolean
        Get
            Return _AllowWastage
        End Get
        Set(ByVal value As Boolean)
            _AllowWastage = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableSMSLoadOrder As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, orders from SMS can be loaded into the POS.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableSMSLoadOrder", True, True)>
    Public Property EnableSMSLoadOrder() As Boolean
        Get
            Return _EnableSMSLoadOrder
        End Get
        Set(ByVal value As Boolean)
            _EnableSMSLoadOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False", independent of EnableSMSLoadOrder, which has its own key.
    ''' </summary>
    Private _EnableSMSLoadOrderPickAtPos As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, orders loaded from SMS can be picked from the POS.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableSMSLoadOrderPickAtPos", True, True)>
    Public Property EnableSMSLoadOrderPickAtPos() As Boolean
        Get
            Return _EnableSMSLoadOrderPickAtPos
        End Get
        Set(ByVal value As Boolean)
            _EnableSMSLoadOrderPickAtPos = value
        End Set
    End Property

    ''' <summary>
    ''' Group 1 carries the digits, so "#1234#" gives "1234". Because the pattern is anchored at
    ''' both ends, a scan with any other characters fails to match.
    ''' </summary>
    Private _SMSLoadOrderRegex As String = "^#([0-9]+)#$"
    ''' <summary>
    ''' The DefaultValue repeats the initializer, so design tools treat the unchanged pattern as the
    ''' default.
    ''' </summary>
    <Category("Operational")>
    <Description("(String) RegEx to use when attempting to exctact SMS OrderID from scanned barcode.")>
    <DefaultValue("^#([0-9]+)#$")>
    <ConfigEntry("POSSMSLoadOrderRegex", True, True)>
    Public Property SMSLoadOrderRegex() As String
        Get
            Return _SMSLoadOrderRegex
        End Get
        Set(ByVal value As String)
            _SMSLoadOrderRegex = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableSaleTransfer As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, sale barcodes can be scanned from the POS to transfer the sale to this terminal.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableSaleTransfer", True, True)>
    Public Property EnableSaleTransfer() As Boolean
        Get
            Return _EnableSaleTransfer
        End Get
        Set(ByVal value As Boolean)
            _EnableSaleTransfer = value
        End Set
    End Property

    ''' <summary>
    ''' Group 1 carries the digits, so "ST:57" gives "57". The pattern is anchored at both ends.
    ''' </summary>
    Private _SaleTransferBarcodeRegex As String = "^ST:([0-9]+)$"
    <Category("Operational")>
    <Description("(String) RegEx to use when attempting to exctact sale transfer ID from scanned barcode.")>
    <DefaultValue("^ST:([0-9]+)$")>
    <ConfigEntry("POSSaleTransferBarcodeRegex", True, True)>
    Public Property SaleTransferBarcodeRegex() As String
        Get
            Return _SaleTransferBarcodeRegex
        End Get
        Set(ByVal value As String)
            _SaleTransferBarcodeRegex = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _ProductMenuAcceptZeroDollar As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, items chosen from the product menu will accept zero-dollar products rather than asking for price.")>
    <DefaultValue(False)>
    <ConfigEntry("POSProductMenuAcceptZeroDollar", True, True)>
    Public Property ProductMenuAcceptZeroDollar() As Boolean
        Get
            Return _ProductMenuAcceptZeroDollar
        End Get
        Set(ByVal value As Boolean)
            _ProductMenuAcceptZeroDollar = value
        End Set
    End Property

#Region "Receipt print popup"

    ''' <summary>
    ''' Button texts are stored verbatim, and a new row holds "Print Receipt 1".
    ''' </summary>
    Private _RecptButtonReceipt1Print1Text As String = "Print Receipt 1"
    <Category("Appearance")>
    <Description("(String) The text to display on the Receipt1Print1 button in the receipt printing popup.")>
    <DefaultValue("Print Receipt 1")>
    <ConfigEntry("POSRecptButtonReceipt1Print1Text", True, True)>
    Public Property RecptButtonReceipt1Print1Text() As String
        Get
            Return _RecptButtonReceipt1Print1Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt1Print1Text = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Print Receipt 2".
    ''' </summary>
    Private _RecptButtonReceipt1Print2Text As String = "Print Receipt 2"
    <Category("Appearance")>
    <Description("(String) The text to display on the Receipt1Print2 button in the receipt printing popup.")>
    <DefaultValue("Print Receipt 2")>
    <ConfigEntry("POSRecptButtonReceipt1Print2Text", True, True)>
    Public Property RecptButtonReceipt1Print2Text() As String
        Get
            Return _RecptButtonReceipt1Print2Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt1Print2Text = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Cust Receipt Printer 1".
    ''' </summary>
    Private _RecptButtonReceipt2Print1Text As String = "Cust Receipt Printer 1"
    <Category("Appearance")>
    <Description("(String) The text to display on the eceipt2Print1 button in the receipt printing popup.")>
    <DefaultValue("Cust Receipt Printer 1")>
    <ConfigEntry("POSRecptButtonReceipt2Print1Text", True, True)>
    Public Property RecptButtonReceipt2Print1Text() As String
        Get
            Return _RecptButtonReceipt2Print1Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt2Print1Text = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Cust Receipt Printer 2".
    ''' </summary>
    Private _RecptButtonReceipt2Print2Text As String = "Cust Receipt Printer 2"
    <Category("Appearance")>
    <Description("(String) The text to display on the Receipt2Print2 button in the receipt printing popup.")>
    <DefaultValue("Cust Receipt Printer 2")>
    <ConfigEntry("POSRecptButtonReceipt2Print2Text", True, True)>
    Public Property RecptButtonReceipt2Print2Text() As String
        Get
            Return _RecptButtonReceipt2Print2Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt2Print2Text = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Kitchen Docket Printer 1".
    ''' </summary>
    Private _RecptButtonReceipt2Print3Text As String = "Kitchen Docket Printer 1"
    <Category("Appearance")>
    <Description("(String) The text to display on the Receipt2Print3 button in the receipt printing popup.")>
    <DefaultValue("Kitchen Docket Printer 1")>
    <ConfigEntry("POSRecptButtonReceipt2Print3Text", True, True)>
    Public Property RecptButtonReceipt2Print3Text() As String
        Get
            Return _RecptButtonReceipt2Print3Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt2Print3Text = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Kitchen Docket Printer 2". An empty stored value loads as empty text.
    ''' </summary>
    Private _RecptButtonReceipt2Print4Text As String = "Kitchen Docket Printer 2"
    <Category("Appearance")>
    <Description("(String) The text to display on the Receipt2Print4 button in the receipt printing popup.")>
    <DefaultValue("Kitchen Docket Printer 2")>
    <ConfigEntry("POSRecptButtonReceipt2Print4Text", True, True)>
    Public Property RecptButtonReceipt2Print4Text() As String
        Get
            Return _RecptButtonReceipt2Print4Text
        End Get
        Set(ByVal value As String)
            _RecptButtonReceipt2Print4Text = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableVariableCodeExtractOnGTIN As Boolean = False
    <Category("Logic")>
    <Description("(Boolean) When True, EAN-128 GTIN barcodes will be run through the PosBarcodeFormats table to extract the product code.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableVariableCodeExtractOnGTIN", True, True)>
    Public Property EnableVariableCodeExtractOnGTIN() As Boolean
        Get
            Return _EnableVariableCodeExtractOnGTIN
        End Get
        Set(ByVal value As Boolean)
            _EnableVariableCodeExtractOnGTIN = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableProductOptionsAddons As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, product options and addon functionality will be enabled.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableProductOptionsAddons", True, True)>
    Public Property EnableProductOptionsAddons() As Boolean
        Get
            Return _EnableProductOptionsAddons
        End Get
        Set(ByVal value As Boolean)
            _EnableProductOptionsAddons = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under POSRequireCustomerForAccountTenderType, which adds a word the property name
    ''' lacks.
    ''' </summary>
    Private _RequireCustomerForAccountTender As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, a customer must be selected for the sale before the 'Account' tender process can be used.")>
    <DefaultValue(False)>
    <ConfigEntry("POSRequireCustomerForAccountTenderType", True, True)>
    Public Property RequireCustomerForAccountTender() As Boolean
        Get
            Return _RequireCustomerForAccountTender
        End Get
        Set(ByVal value As Boolean)
            _RequireCustomerForAccountTender = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default and stored verbatim.
    ''' </summary>
    Private _SurchargeProductPLU As String = String.Empty
    <Category("Logic")>
    <Description("Product PLU of the product to use for recording surcharges in a sale.")>
    <DefaultValue("")>
    <ConfigEntry("POSSurchargeProductPLU", True, True)>
    Public Property SurchargeProductPLU() As String
        Get
            Return _SurchargeProductPLU
        End Get
        Set(value As String)
            _SurchargeProductPLU = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EmailReceiptEnable As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When True, if the currently selected customer has an e-mail addres set, the POS will query the operator if they want to send the sale receipt via e-mail.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEmailReceiptEnable", True, True)>
    Public Property EmailReceiptEnable() As Boolean
        Get
            Return _EmailReceiptEnable
        End Get
        Set(value As Boolean)
            _EmailReceiptEnable = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. The stored text loads verbatim.
    ''' </summary>
    Private _EmailReceiptFrom As String = String.Empty
    <Category("Operational")>
    <Description("(String) When e-mailing a receipt to a customer, this is the e-mail address that the e-mail will come from.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEmailReceiptFrom", True, True)>
    Public Property EmailReceiptFrom() As [String]
        Get
            Return _EmailReceiptFrom
        End Get
        Set(ByVal value As [String])
            _EmailReceiptFrom = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "Customer Receipt Email Template", stored verbatim.
    ''' </summary>
    Private _EmailReceiptTemplateName As String = "Customer Receipt Email Template"
    <Category("Operational")>
    <Description("(String) When e-mailing a receipt to a customer, this is the e-mail template that will be used.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEmailReceiptTemplateName", True, True)>
    Public Property EmailReceiptTemplateName() As [String]
        Get
            Return _EmailReceiptTemplateName
        End Get
        Set(ByVal value As [String])
            _EmailReceiptTemplateName = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EFTNoKick As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, EFT transactions will not open the cash drawer.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEFTNoKick", True, True)>
    Public Property EFTNoKick() As Boolean
        Get
            Return _EFTNoKick
        End Get
        Set(value As Boolean)
            _EFTNoKick = value
        End Set
    End Property


    ''' <summary>
    ''' Created as "False". The doubled quotes in the Description store one quote character each.
    ''' </summary>
    Private _WindowEnableGoPCS As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, the ""Go PCS"" menu option will be available.")>
    <DefaultValue(False)>
    <ConfigEntry("POSWindowEnableGoPCS", True, True)>
    Public Property WindowEnableGoPCS() As Boolean
        Get
            Return _WindowEnableGoPCS
        End Get
        Set(value As Boolean)
            _WindowEnableGoPCS = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _WindowEnableGoRAM As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, the ""Go RAM"" menu option will be available.")>
    <DefaultValue(False)>
    <ConfigEntry("POSWindowEnableGoRAM", True, True)>
    Public Property WindowEnableGoRAM() As Boolean
        Get
            Return _WindowEnableGoRAM
        End Get
        Set(value As Boolean)
            _WindowEnableGoRAM = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "96". Width and height are separate rows with separate keys.
    ''' </summary>
    Private _ProductButtonWidth As Integer = 96
    <Category("Appearance")>
    <Description("(Integer) Determines the width of product buttons in the alternate sales screen layout.")>
    <DefaultValue(96)>
    <ConfigEntry("POSProductButtonWidth", True, True)>
    Public Property ProductButtonWidth() As Integer
        Get
            Return _ProductButtonWidth
        End Get
        Set(value As Integer)
            _ProductButtonWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "96" from the initializer.
    ''' </summary>
    Private _ProductButtonHeight As Integer = 96
    <Category("Appearance")>
    <Description("(Integer) Determines the height of product buttons in the alternate sales screen layout.")>
    <DefaultValue(96)>
    <ConfigEntry("POSProductButtonHeight", True, True)>
    Public Property ProductButtonHeight() As Integer
        Get
            Return _ProductButtonHeight
        End Get
        Set(value As Integer)
            _ProductButtonHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "96" from the initializer.
    ''' </summary>
    Private _CategoryButtonWidth As Integer = 96
    <Category("Appearance")>
    <Description("(Integer) Determines the width of category buttons in the alternate sales screen layout.")>
    <DefaultValue(96)>
    <ConfigEntry("POSCategoryButtonWidth", True, True)>
    Public Property CategoryButtonWidth() As Integer
        Get
            Return _CategoryButtonWidth
        End Get
        Set(value As Integer)
            _CategoryButtonWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "63", the only button size here not defaulting to 96.
    ''' </summary>
    Private _CategoryButtonHeight As Integer = 63
    <Category("Appearance")>
    <Description("(Integer) Determines the height of category buttons in the alternate sales screen layout.")>
    <DefaultValue(63)>
    <ConfigEntry("POSCategoryButtonHeight", True, True)>
    Public Property CategoryButtonHeight() As Integer
        Get
            Return _CategoryButtonHeight
        End Get
        Set(value As Integer)
            _CategoryButtonHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "96" from the initializer.
    ''' </summary>
    Private _KitButtonWidth As Integer = 96
    <Category("Appearance")>
    <Description("(Integer) Determines the width of kit buttons in the alternate sales screen layout.")>
    <DefaultValue(96)>
    <ConfigEntry("POSKitButtonWidth", True, True)>
    Public Property KitButtonWidth() As Integer
        Get
            Return _KitButtonWidth
        End Get
        Set(value As Integer)
            _KitButtonWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "96" from the initializer.
    ''' </summary>
    Private _KitButtonHeight As Integer = 96
    <Category("Appearance")>
    <Description("(Integer) Determines the height of kit buttons in the alternate sales screen layout.")>
    <DefaultValue(96)>
    <ConfigEntry("POSKitButtonHeight", True, True)>
    Public Property KitButtonHeight() As Integer
        Get
            Return _KitButtonHeight
        End Get
        Set(value As Integer)
            _KitButtonHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default: no filter.
    ''' </summary>
    Private _CategoryDisplayList As New List(Of String)
    ''' <summary>
    ''' A category name containing a comma, such as "Fruit, Veg", is stored as one item but loads
    ''' back as two items, "Fruit" and " Veg".
    ''' </summary>
    <Category("Operational")>
    <Description("(String List) List of product category names to filter the stocktake/wastage product categories to.")>
    <ConfigEntry("POSCategoryDisplayList", True, True)>
    <Editor(GetType(ProductCategoryFilterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property CategoryDisplayList() As List(Of String)
        Get
            Return _CategoryDisplayList
        End Get
        Set(value As List(Of String))
            _CategoryDisplayList = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableSaleLogging As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, changes and deletions of sale line items will be logged to the LogSales and LogSalesProducts tables.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableSaleLogging", True, True)>
    Public Property EnableSaleLogging() As Boolean
        Get
            Return _EnableSaleLogging
        End Get
        Set(value As Boolean)
            _EnableSaleLogging = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _AllowSaleStatistics As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, the operator can access the hourly sale statistics from the menu bar.")>
    <DefaultValue(False)>
    <ConfigEntry("POSAllowSaleStatistics", True, True)>
    Public Property AllowSaleStatistics() As Boolean
        Get
            Return _AllowSaleStatistics
        End Get
        Set(value As Boolean)
            _AllowSaleStatistics = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True", independent of AllowSaleStatistics.
    ''' </summary>
    Private _AllowSaleStatisticsHistory As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) When true, the operator can access historical hourly sale statistics.")>
    <DefaultValue(True)>
    <ConfigEntry("POSAllowSaleStatisticsHistory", True, True)>
    Public Property AllowSaleStatisticsHistory() As Boolean
        Get
            Return _AllowSaleStatisticsHistory
        End Get
        Set(value As Boolean)
            _AllowSaleStatisticsHistory = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "0". Decimal.TryParse allows a leading sign, so "-1" loads, and nothing here
    ''' checks the range.
    ''' </summary>
    Private _ManualWeightEntryWarnLevel As Decimal = 0
    <Category("Operational")>
    <Description("(Decimal) When > 0, the POS will pop up a warning to the operator when a manual weight entry is above this amount.")>
    <DefaultValue(GetType(Decimal), "0")>
    <ConfigEntry("POSManualWeightEntryWarnLevel", True, True)>
    Public Property ManualWeightEntryWarnLevel() As Decimal
        Get
            Return _ManualWeightEntryWarnLevel
        End Get
        Set(value As Decimal)
            _ManualWeightEntryWarnLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer and no DefaultValue. Until a stored value parses, this holds DateOffset's
    ''' default, and LoadConfig inserts that default for a missing row. The value is saved with
    ''' DateOffset.ToString and read back with DateOffset.TryParse.
    ''' </summary>
    Private _GiftCardExpiryOffset As DateOffset
    ''' <summary>
    ''' The TypeConverter attribute serves design tools. Storage goes through the DateOffset cases
    ''' in TryParseValue and SerializeValue, not through this converter.
    ''' </summary>
    <Category("Operational")>
    <Description("(y/m/d) The years, months and days to offset a gift card's expiry date. Used in conjunction with GiftCardSetExpiryOnActivate and GiftCardSetExpiryOnRecharge.")>
    <TypeConverter(GetType(DateOffset.DateOffsetTypeConverter))>
    <ConfigEntry("POSGiftCardExpiryOffset", True, True)>
    Public Property GiftCardExpiryOffset() As DateOffset
        Get
            Return _GiftCardExpiryOffset
        End Get
        Set(value As DateOffset)
            _GiftCardExpiryOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _GiftCardSetExpiryOnActivate As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, sets the gift card's expiry when the card is activated. Uses GiftCardExpiryOffset for the offset from today's date.")>
    <DefaultValue(False)>
    <ConfigEntry("POSGiftCardSetExpiryOnActivate", True, True)>
    Public Property GiftCardSetExpiryOnActivate() As Boolean
        Get
            Return _GiftCardSetExpiryOnActivate
        End Get
        Set(value As Boolean)
            _GiftCardSetExpiryOnActivate = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _GiftCardSetExpiryOnRecharge As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, sets the gift card's expiry when the card has money added to it on the POS. Uses GiftCardExpiryOffset for the offset from today's date.")>
    <DefaultValue(False)>
    <ConfigEntry("POSGiftCardSetExpiryOnRecharge", True, True)>
    Public Property GiftCardSetExpiryOnRecharge() As Boolean
        Get
            Return _GiftCardSetExpiryOnRecharge
        End Get
        Set(value As Boolean)
            _GiftCardSetExpiryOnRecharge = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under PCSMobileNonTraceablePerTransaction, a key with a different prefix from the POS
    ''' settings, matched as written.
    ''' </summary>
    Private _NonTraceablePerTransaction As Boolean = False
    <Category("Logic")>
    <Description("(Boolean) When true, each instance of a non-traceable item is stored as a separate transaction instead of using the stock quantity field.")>
    <DefaultValue(False)>
    <ConfigEntry("PCSMobileNonTraceablePerTransaction", True, True)>
    Public Property NonTraceablePerTransaction() As Boolean
        Get
            Return _NonTraceablePerTransaction
        End Get
        Set(value As Boolean)
            _NonTraceablePerTransaction = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "=". An empty stored value loads as empty text, not as "=".
    ''' </summary>
    Private _GiftCardEntryMacro1 As String = "="
    <Category("Appearance")>
    <Description("(String) Value to use for gift card manual entry macro button #1.")>
    <DefaultValue("=")>
    <ConfigEntry("POSGiftCardEntryMacro1", True, True)>
    Public Property GiftCardEntryMacro1() As String
        Get
            Return _GiftCardEntryMacro1
        End Get
        Set(value As String)
            _GiftCardEntryMacro1 = value
        End Set
    End Property

    ''' <summary>
    ''' A new row holds "+", stored verbatim.
    ''' </summary>
    Private _GiftCardEntryMacro2 As String = "+"
    <Category("Appearance")>
    <Description("(String) Value to use for gift card manual entry macro button #2.")>
    <DefaultValue("+")>
    <ConfigEntry("POSGiftCardEntryMacro2", True, True)>
    Public Property GiftCardEntryMacro2() As String
        Get
            Return _GiftCardEntryMacro2
        End Get
        Set(value As String)
            _GiftCardEntryMacro2 = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "False" from the initializer.
    ''' </summary>
    Private _EnableShiftEndCoinWeigh As Boolean = False
    <Category("Operational")>
    <Description("(Boolean) When true, allows the operator to weigh coins during an end-shift, rather than counting.")>
    <DefaultValue(False)>
    <ConfigEntry("POSEnableShiftEndCoinWeigh", True, True)>
    Public Property EnableShiftEndCoinWeigh() As Boolean
        Get
            Return _EnableShiftEndCoinWeigh
        End Get
        Set(value As Boolean)
            _EnableShiftEndCoinWeigh = value
        End Set
    End Property

    ''' <summary>
    ''' The empty Description must stay, because without a Description attribute the property drops
    ''' out of loading and saving. Being empty, it is inserted as an empty description and never
    ''' refreshed by LoadConfig. An empty list here reloads as one blank item.
    ''' </summary>
    Private _SubOpBatchExcludeProductType As New List(Of String)
    ''' <summary>
    ''' The Editor attribute only affects how design tools edit the list. Storage follows the
    ''' List(Of String) cases.
    ''' </summary>
    <Category("Operational")>
    <Description("")>
    <ConfigEntry("SubOpBatchExcludeProductType", True, True)>
    <Editor(GetType(ProductTypeFilterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property SubOpBatchExcludeProductType() As List(Of String)
        Get
            Return _SubOpBatchExcludeProductType
        End Get
        Set(value As List(Of String))
            _SubOpBatchExcludeProductType = value
        End Set
    End Property

    ''' <summary>
    ''' Same storage rules as SubOpBatchExcludeProductType. The empty Description keeps the property
    ''' persisted, and an empty list reloads as one blank item.
    ''' </summary>
    Private _SubOpBatchRemovalIncludeProductType As New List(Of String)
    <Category("Operational")>
    <Description("")>
    <ConfigEntry("SubOpBatchRemovalIncludeProductType", True, True)>
    <Editor(GetType(ProductTypeFilterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property SubOpBatchRemovalIncludeProductType() As List(Of String)
        Get
            Return _SubOpBatchRemovalIncludeProductType
        End Get
        Set(value As List(Of String))
            _SubOpBatchRemovalIncludeProductType = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under its own name, without a POS prefix, and created as "True".
    ''' </summary>
    Private _NonTraceableSubOpCheckStockQty As Boolean = True
    <Category("Operational")>
    <Description("(Boolean) Check stock qty for non-traceable or oldest transaction.")>
    <DefaultValue(True)>
    <ConfigEntry("NonTraceableSubOpCheckStockQty", True, True)>
    Public Property NonTraceableSubOpCheckStockQty() As Boolean
        Get
            Return _NonTraceableSubOpCheckStockQty
        End Get
        Set(value As Boolean)
            _NonTraceableSubOpCheckStockQty = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True" from the initializer.
    ''' </summary>
    Private _TransactionUpdatePalletQuantities As Boolean = True
    <Category("Transactional")>
    <Description("(Boolean) When True, the POS will update the quantities on pallets when an item from a pallet is sold.")>
    <DefaultValue(True)>
    <ConfigEntry("POSTransactionUpdatePalletQuantities", True, True)>
    Public Property TransactionUpdatePalletQuantities() As Boolean
        Get
            Return _TransactionUpdatePalletQuantities
        End Get
        Set(value As Boolean)
            _TransactionUpdatePalletQuantities = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True" from the initializer.
    ''' </summary>
    Private _TransactionSellPacketsWhenCartonSold As Boolean = True
    <Category("Transactional")>
    <Description("(Boolean) When True, the POS will mark all packets in a carton as sold if the carton itself is scanned and sold. Only effective if packet logic is active.")>
    <DefaultValue(True)>
    <ConfigEntry("POSTransactionSellPacketsWhenCartonSold", True, True)>
    Public Property TransactionSellPacketsWhenCartonSold() As Boolean
        Get
            Return _TransactionSellPacketsWhenCartonSold
        End Get
        Set(value As Boolean)
            _TransactionSellPacketsWhenCartonSold = value
        End Set
    End Property

    ''' <summary>
    ''' Created as "True". An unrecognised stored word loads as False.
    ''' </summary>
    Private _TransactionSellCartonWhenEmpty As Boolean = True
    <Category("Transactional")>
    <Description("(Boolean) When True, the POS will check the containing carton of a scanned item and mark the carton as sold if this was the last item in the carton. Only effective if packet logic is active.")>
    <DefaultValue(True)>
    <ConfigEntry("POSTransactionSellCartonWhenEmpty", True, True)>
    Public Property TransactionSellCartonWhenEmpty() As Boolean
        Get
            Return _TransactionSellCartonWhenEmpty
        End Get
        Set(value As Boolean)
            _TransactionSellCartonWhenEmpty = value
        End Set
    End Property

End Class
