Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

''' <summary>
''' Small shared helpers of the data layer and its callers: database values that may be NULL,
''' money rounding, byte arrays, a CSV copy of a table, and the program's folder.
''' </summary>
Public Module modHelpers

    ''' <summary>
    ''' The value, or objDefault when it is Nothing or DBNull.
    ''' </summary>
    Public Function DefaultIfNull(objValue As Object, objDefault As Object) As Object
        Return If(objValue Is Nothing OrElse TypeOf objValue Is DBNull, objDefault, objValue)
    End Function

    ''' <summary>
    ''' The reader's value at the ordinal, or objDefault when it is NULL.
    ''' </summary>
    Public Function ItemIfNull(drReader As SqlDataReader, intOrdinal As Integer, objDefault As Object) As Object
        Return If(drReader.IsDBNull(intOrdinal), objDefault, drReader(intOrdinal))
    End Function

    ''' <summary>
    ''' The reader's value at the ordinal, or an empty Nullable when it is NULL.
    ''' </summary>
    Public Function ItemNull(Of T As Structure)(drReader As SqlDataReader, intOrdinal As Integer) As Nullable(Of T)
        Return If(drReader.IsDBNull(intOrdinal), New Nullable(Of T), CType(drReader(intOrdinal), T))
    End Function

    Public Function ItemNull(Of T As Structure)(drReader As SqlDataReader, strColumn As String) As Nullable(Of T)
        Return ItemNull(Of T)(drReader, drReader.GetOrdinal(strColumn))
    End Function

    ''' <summary>
    ''' Rounds to the cent, halves away from zero: 1.005 gives 1.01.
    ''' </summary>
    <Extension()>
    Public Function RoundMoneyToWholeCents(decValue As Decimal) As Decimal
        Return Math.Round(decValue, 2, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Rounds to the nearest five cents, as cash is paid, halves away from zero: 1.025 gives 1.05.
    ''' </summary>
    <Extension()>
    Public Function RoundMoneyToFiveCents(decValue As Decimal) As Decimal
        Return Math.Round(decValue * 20D, 0, MidpointRounding.AwayFromZero) / 20D
    End Function

    ''' <summary>
    ''' Rounds to the nearest multiple of decPrecision (a scale's resolution); a precision of 0 or
    ''' less leaves the value as it is.
    ''' </summary>
    Public Function RoundToPrecision(decValue As Decimal, decPrecision As Decimal) As Decimal
        If decPrecision <= 0D Then Return decValue
        Return Math.Round(decValue / decPrecision, 0, MidpointRounding.AwayFromZero) * decPrecision
    End Function

    ''' <summary>
    ''' The arrays one after another in one array.
    ''' </summary>
    Public Function ConcatArrays(ParamArray aabytArrays As Byte()()) As Byte()
        Return aabytArrays.SelectMany(Function(abyt) abyt).ToArray()
    End Function

    Public Function GetImageFromByteArray(abytImage As Byte()) As Image
        Using msStream As New IO.MemoryStream(abytImage), bmpSource As New Bitmap(msStream)
            Return New Bitmap(bmpSource)
        End Using
    End Function

    ''' <summary>
    ''' Writes the table as CSV: a header of column names, then one line per row. A field with a
    ''' comma, quote or line break is quoted, its quotes doubled; NULL is written empty.
    ''' </summary>
    Public Sub WriteDataTableToCsv(dtTable As DataTable, strFilePath As String)
        Dim sbCsv As New Text.StringBuilder
        sbCsv.AppendLine(String.Join(",", dtTable.Columns.Cast(Of DataColumn).Select(Function(dc) CsvField(dc.ColumnName))))
        For Each drRow As DataRow In dtTable.Rows
            sbCsv.AppendLine(String.Join(",", drRow.ItemArray.Select(Function(obj) CsvField(If(TypeOf obj Is DBNull, String.Empty, Convert.ToString(obj))))))
        Next
        IO.File.WriteAllText(strFilePath, sbCsv.ToString())
    End Sub

    Private Function CsvField(strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return strValue
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' The folder that the program runs from.
    ''' </summary>
    Public ReadOnly Property AppPath As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' An element named strName holding the object for an e-mail template: a dictionary gives one
    ''' child per key, any other object one child per readable public property of a simple type.
    ''' Nothing gives an empty element.
    ''' </summary>
    Public Function ToXElement(objValue As Object, strName As String) As XElement
        Dim xeResult As New XElement(strName)
        If objValue Is Nothing Then Return xeResult
        Dim dicValues As IDictionary = TryCast(objValue, IDictionary)
        If dicValues IsNot Nothing Then
            For Each deEntry As DictionaryEntry In dicValues
                xeResult.Add(New XElement(Xml.XmlConvert.EncodeName(CStr(deEntry.Key)), If(deEntry.Value, "")))
            Next
            Return xeResult
        End If
        For Each piProperty As Reflection.PropertyInfo In objValue.GetType().GetProperties()
            If Not piProperty.CanRead OrElse piProperty.GetIndexParameters().Length > 0 Then Continue For
            Dim tType As Type = If(Nullable.GetUnderlyingType(piProperty.PropertyType), piProperty.PropertyType)
            If tType.IsPrimitive OrElse tType.IsEnum OrElse tType Is GetType(String) OrElse tType Is GetType(Decimal) OrElse
                tType Is GetType(Date) OrElse tType Is GetType(Guid) Then
                xeResult.Add(New XElement(piProperty.Name, If(piProperty.GetValue(objValue), "")))
            End If
        Next
        Return xeResult
    End Function
End Module
