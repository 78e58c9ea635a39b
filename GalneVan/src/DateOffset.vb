Imports System.Text.RegularExpressions
Imports System.ComponentModel

''' <summary>
''' Value type holding a calendar offset of whole years, months and days. Parts are kept separately
''' and never normalised, so 0/12/0 and 1/0/0 stay distinct.
''' </summary>
<Serializable()> _
Public Structure DateOffset
    Implements Runtime.Serialization.ISerializable ' for serialization scenarios
    Implements IEquatable(Of DateOffset)

#Region "Main properties of this class"
    ''' <summary>
    ''' The Years
    ''' </summary>
    Public Years As Integer

    ''' <summary>
    ''' The Months
    ''' </summary>
    Public Months As Integer

    ''' <summary>
    ''' The Days
    ''' </summary>
    Public Days As Integer
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates instance of DateOffset type
    ''' </summary>
    Public Sub New(intYears As Integer, intMonths As Integer, intDays As Integer)
        ' No range check is made here. Negative parts are accepted, though Parse only ever
        ' produces non-negative ones.
        Years = intYears
        Months = intMonths
        Days = intDays
    End Sub
#End Region

#Region "ISerializable and IEquatable interface implementaions"
    ''' <summary>
    ''' Implementation of ISerializable inteerface, please see MSDN documentation for details
    ''' </summary>
    Public Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        If info Is Nothing Then
            Throw New ArgumentNullException("info")
        Else
            ' Each part is stored under its own field name as the key.
            info.AddValue("Years", Years)
            info.AddValue("Months", Months)
            info.AddValue("Days", Days)
        End If
    End Sub

    ''' <summary>
    ''' Implementation of IEquatable(Of DateOffset)
    ''' </summary>
    ''' <returns>True if values of two correspond</returns>
    Public Overloads Function Equals(other As DateOffset) As Boolean Implements System.IEquatable(Of DateOffset).Equals
        ' Compares part by part without normalising, so 0/12/0 is not equal to 1/0/0 even though
        ' both usually move a date by a year.
        Return other.Years = Years AndAlso other.Months = Months AndAlso other.Days = Days
    End Function
#End Region

#Region "String conversions"

    ''' <summary>
    ''' Years/Months/Days, e.g. "1/6/15". Parse reads this back only when all three parts are
    ''' non-negative, because the pattern has no sign.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}/{1}/{2}", Years, Months, Days)
    End Function

    ''' <summary>
    ''' The whole string must be three digit runs separated by "/" or "\", with no spaces or sign.
    ''' For example "1/6/15" and "1\6\15" both match.
    ''' </summary>
    Private Shared ms_rParse As New Regex("^(\d+)[\\/](\d+)[\\/](\d+)$")

    ''' <summary>
    ''' Parses string and returns DateOffset instance if success. Throws an exception otherwise.
    ''' </summary>
    ''' <param name="strValue">String for parsing</param>
    ''' <returns>New Instance of DateOffset</returns>
    Public Shared Function Parse(strValue As String) As DateOffset
        ' Regex.Match throws ArgumentNullException on Nothing, so a null string never reaches the
        ' FormatException.
        Dim m As Match = ms_rParse.Match(strValue)
        Dim iYears, iMonths, iDays As Integer
        ' A run of digits too large for Integer still matches the pattern, but fails
        ' Integer.TryParse and is reported as a format error.
        If m.Success AndAlso m.Groups.Count = 4 AndAlso _
            Not String.IsNullOrEmpty(m.Groups(1).Value) AndAlso Not String.IsNullOrEmpty(m.Groups(2).Value) AndAlso Not String.IsNullOrEmpty(m.Groups(3).Value) AndAlso _
            Integer.TryParse(m.Groups(1).Value, iYears) AndAlso Integer.TryParse(m.Groups(2).Value, iMonths) AndAlso Integer.TryParse(m.Groups(3).Value, iDays) Then
            Return New DateOffset(iYears, iMonths, iDays)
        Else
            Throw New FormatException("Incorrect format for DateOffset value")
        End If
    End Function

    ''' <summary>
    ''' Tries to parse string and return DateOffset instance.
    ''' </summary>
    ''' <param name="strValue">String for parsing</param>
    ''' <param name="doOffset">By Ref parameter, if parsing is successful it wil contain parsing result</param>
    ''' <returns></returns>
    Public Shared Function TryParse(strValue As String, ByRef doOffset As DateOffset) As Boolean
        ' On failure doOffset is left as passed in. A null string throws here rather than
        ' returning False.
        Dim m As Match = ms_rParse.Match(strValue)
        Dim iYears, iMonths, iDays As Integer
        If m.Success AndAlso m.Groups.Count = 4 AndAlso _
            Not String.IsNullOrEmpty(m.Groups(1).Value) AndAlso Not String.IsNullOrEmpty(m.Groups(2).Value) AndAlso Not String.IsNullOrEmpty(m.Groups(3).Value) AndAlso _
            Integer.TryParse(m.Groups(1).Value, iYears) AndAlso Integer.TryParse(m.Groups(2).Value, iMonths) AndAlso Integer.TryParse(m.Groups(3).Value, iDays) Then
            doOffset = New DateOffset(iYears, iMonths, iDays)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Type converter of DateOffset
    ''' </summary>
    Public Class DateOffsetTypeConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
            Return sourceType Is GetType(String)
        End Function

        Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            ' A FormatException from Parse is not caught, so bad text typed into a property grid
            ' surfaces as that exception.
            If TypeOf value Is String Then
                Return DateOffset.Parse(CStr(value))
            ElseIf TypeOf value Is DateOffset Then
                Return value.ToString
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, destinationType As System.Type) As Boolean
            Return destinationType Is GetType(DateOffset) OrElse destinationType Is GetType(String)
        End Function

        Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
            If TypeOf value Is DateOffset AndAlso destinationType Is GetType(String) Then
                Return value.ToString
            ElseIf TypeOf value Is String AndAlso destinationType Is GetType(DateOffset) Then
                Return DateOffset.Parse(CStr(value))
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function IsValid(context As ITypeDescriptorContext, value As Object) As Boolean
            If TypeOf value Is DateOffset Then
                Return True
            ElseIf TypeOf value Is String Then
                ' The parsed value is thrown away; only the success flag matters.
                Return DateOffset.TryParse(CStr(value), New DateOffset)
            Else
                Return False
            End If
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Adds DateOffset to DateTime instance
    ''' </summary>
    ''' <param name="dDate">Instance of DateTime</param>
    ''' <param name="doOffset">DateOffset</param>
    Public Shared Operator +(dDate As DateTime, doOffset As DateOffset) As DateTime
        ' Years, then months, then days, each clamped by DateTime. For example, 31 Jan 2020 +
        ' 0/1/1 becomes 29 Feb after the month step, then 1 Mar.
        Dim dTmp As DateTime = dDate.AddYears(doOffset.Years)
        dTmp = dTmp.AddMonths(doOffset.Months)
        Return dTmp.AddDays(doOffset.Days)
    End Operator

    ''' <summary>
    ''' Subtracks DateOffset from DateTime instance and returns the resulting DateTime
    ''' </summary>
    Public Shared Operator -(dDate As DateTime, doOffset As DateOffset) As DateTime
        ' The steps run in the same order as in +, so subtraction does not always undo addition.
        ' For example, 31 Mar 2021 + 0/1/0 gives 30 Apr, and 30 Apr - 0/1/0 gives 30 Mar.
        Dim dTmp As DateTime = dDate.AddYears(-1 * doOffset.Years)
        dTmp = dTmp.AddMonths(-1 * doOffset.Months)
        Return dTmp.AddDays(-1 * doOffset.Days)
    End Operator
End Structure
