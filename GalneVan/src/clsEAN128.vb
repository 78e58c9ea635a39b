''' <summary>
''' Parses a GS1-128 style element string into typed values for a fixed set of application
''' identifiers, all during construction. The constructor drops an optional three-character prefix
''' starting with "]" and passes the rest to ParseBarcode. ParseBarcode cuts the string into
''' elements, using GetDataBlockLength to choose between a fixed length and reading up to the next
''' GS character (ChrW(29)). ParseEntry switches on each element's first two digits and stores the
''' result in a pair of fields, a Has flag and a value, with GetDate and GetWeight converting dates
''' and implied-decimal numbers. Nothing changes after construction; the public properties only
''' return those fields.
''' </summary>
Public Class clsEAN128

#Region "Property Attributes"

    ''' <summary>
    ''' Each flag starts False and is set True only by ParseEntry when its element is found, so a
    ''' False flag means the matching value field still holds its type's default.
    ''' </summary>
    Private m_blnPropHasGTIN As Boolean
    Private m_blnPropHasGTINContained As Boolean
    Private m_blnPropHasBatchNumber As Boolean
    Private m_blnPropHasProductionDate As Boolean
    Private m_blnPropHasDueDate As Boolean
    Private m_blnPropHasPackagingDate As Boolean
    Private m_blnPropHasBestBeforeDate As Boolean
    Private m_blnPropHasExpirationDate As Boolean
    ''' <summary>
    ''' Set only for a 23 element whose third character is 0; other 23x elements are ignored.
    ''' </summary>
    Private m_blnPropHasLotNumber0 As Boolean
    ''' <summary>
    ''' Set only for 310x elements; other 31x elements are consumed as 10-character blocks but
    ''' dropped.
    ''' </summary>
    Private m_blnPropHasNetWeight As Boolean
    Private m_blnPropHasAmountPayable As Boolean
    Private m_blnPropHasQuantity As Boolean
    Private m_blnPropHasSerialNo As Boolean
    Private m_blnPropHasCount As Boolean


#End Region

#Region "Property Value Attributes"

    ''' <summary>
    ''' A value is meaningful only when its flag is True; if an identifier appears twice, the later
    ''' element overwrites the earlier one.
    ''' </summary>
    Private m_strPropValueGTIN As String
    Private m_strPropValueGTINContained As String
    Private m_strPropValueBatchNumber As String
    ''' <summary>
    ''' Date fields stay DateTime.MinValue when the element is absent.
    ''' </summary>
    Private m_dPropValueProductionDate As DateTime
    Private m_dPropValueDueDate As DateTime
    Private m_dPropValuePackagingDate As DateTime
    Private m_dPropValueBestBeforeDate As DateTime
    Private m_dPropValueExpirationDate As DateTime
    Private m_strPropValueLotNumber0 As String
    Private m_decPropValueNetWeight As Decimal
    Private m_decPropValueAmountPayable As Decimal
    Private m_decPropValueQuantity As Decimal
    Private m_strPropValueSerialNo As String
    Private m_intPropValueCount As Integer

#End Region

#Region "Properties"

#Region "Has properties"

    ''' <summary>
    ''' Test the Has property before reading the matching value, since an absent element leaves
    ''' Nothing, zero or DateTime.MinValue there.
    ''' </summary>
    Public ReadOnly Property HasGTIN() As Boolean
        Get
            Return m_blnPropHasGTIN
        End Get
    End Property

    Public ReadOnly Property HasGTINContained() As Boolean
        Get
            Return m_blnPropHasGTINContained
        End Get
    End Property

    Public ReadOnly Property HasBatchNumber() As Boolean
        Get
            Return m_blnPropHasBatchNumber
        End Get
    End Property

    Public ReadOnly Property HasProductionDate() As Boolean
        Get
            Return m_blnPropHasProductionDate
        End Get
    End Property

    Public ReadOnly Property HasDueDate() As Boolean
        Get
            Return m_blnPropHasDueDate
        End Get
    End Property

    Public ReadOnly Property HasPackagingDate() As Boolean
        Get
            Return m_blnPropHasPackagingDate
        End Get
    End Property

    Public ReadOnly Property HasBestBeforeDate() As Boolean
        Get
            Return m_blnPropHasBestBeforeDate
        End Get
    End Property

    Public ReadOnly Property HasExpirationDate() As Boolean
        Get
            Return m_blnPropHasExpirationDate
        End Get
    End Property

    Public ReadOnly Property HasLotNumber0() As Boolean
        Get
            Return m_blnPropHasLotNumber0
        End Get
    End Property

    Public ReadOnly Property HasNetWeight() As Boolean
        Get
            Return m_blnPropHasNetWeight
        End Get
    End Property

    Public ReadOnly Property HasAmountPayable() As Boolean
        Get
            Return m_blnPropHasAmountPayable
        End Get
    End Property

    Public ReadOnly Property HasQuantity() As Boolean
        Get
            Return m_blnPropHasQuantity
        End Get
    End Property

    Public ReadOnly Property HasSerialNo() As Boolean
        Get
            Return m_blnPropHasSerialNo
        End Get
    End Property

    Public ReadOnly Property HasCount() As Boolean
        Get
            Return m_blnPropHasCount
        End Get
    End Property

#End Region

#Region "Property values"

    Public ReadOnly Property ValueGTIN() As String
        Get
            Return m_strPropValueGTIN
        End Get
    End Property

    Public ReadOnly Property ValueGTINContained() As String
        Get
            Return m_strPropValueGTINContained
        End Get
    End Property

    Public ReadOnly Property ValueBatchNumber() As String
        Get
            Return m_strPropValueBatchNumber
        End Get
    End Property

    Public ReadOnly Property ValueProductionDate() As DateTime
        Get
            Return m_dPropValueProductionDate
        End Get
    End Property

    Public ReadOnly Property ValueDueDate() As DateTime
        Get
            Return m_dPropValueDueDate
        End Get
    End Property

    Public ReadOnly Property ValuePackagingDate() As DateTime
        Get
            Return m_dPropValuePackagingDate
        End Get
    End Property

    Public ReadOnly Property ValueBestBeforeDate() As DateTime
        Get
            Return m_dPropValueBestBeforeDate
        End Get
    End Property

    Public ReadOnly Property ValueExpirationDate() As DateTime
        Get
            Return m_dPropValueExpirationDate
        End Get
    End Property

    Public ReadOnly Property ValueLotNumber0() As String
        Get
            Return m_strPropValueLotNumber0
        End Get
    End Property

    Public ReadOnly Property ValueNetWeight() As Decimal
        Get
            Return m_decPropValueNetWeight
        End Get
    End Property

    Public ReadOnly Property ValueAmountPayable() As Decimal
        Get
            Return m_decPropValueAmountPayable
        End Get
    End Property

    Public ReadOnly Property ValueQuantity() As Decimal
        Get
            Return m_decPropValueQuantity
        End Get
    End Property

    Public ReadOnly Property SerialNo() As String
        Get
            Return m_strPropValueSerialNo
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_intPropValueCount
        End Get
    End Property



#End Region

#End Region

#Region "Constructors"

    ''' <summary>
    ''' strData must not be Nothing, because StartsWith is called on it directly; exceptions from
    ''' the parsing helpers, such as a Substring past the end or a non-numeric date, propagate out
    ''' of the constructor.
    ''' </summary>
    Public Sub New(ByVal strData As String)
        '11010402002800171790050748101455^[FNC1]10CT173556-SS4
        If strData.StartsWith("]") Then strData = strData.Substring(3)
        ParseBarcode(strData)
    End Sub

#End Region

#Region "Methods that implement functionality"

    ''' <summary>
    ''' Walks strData with intIndex as a cursor, and every branch moves it forward by at least one,
    ''' so the loop ends. Example: "0101234567890128" &amp; "17250630" &amp; "10ABC" &amp; GS &amp;
    ''' "21X" yields a 16-character GTIN block, an 8-character expiration block, then "10ABC" read
    ''' up to the GS, then "21X" read to the end.
    ''' </summary>
    Private Sub ParseBarcode(ByVal strData As String)
        Dim intIndex As Integer = 0
        Dim intDataBlockLength As Integer
        Do
            intDataBlockLength = GetDataBlockLength(strData, intIndex)
            ' Two or fewer characters remain, so they are stepped over one at a time without being
            ' parsed.
            If intDataBlockLength = 0 Then
                intIndex += 1
            ElseIf intDataBlockLength = -1 Then
                ' Variable-length element: it ends at the next GS or at the end of the data.
                Dim intSepIndex As Integer = strData.IndexOf(ChrW(29), intIndex)
                ' A GS at the cursor, such as one following a fixed-length element, is skipped on
                ' its own.
                If intSepIndex = intIndex Then
                    intIndex += 1
                ElseIf intSepIndex >= 0 Then
                    ParseEntry(strData.Substring(intIndex, intSepIndex - intIndex))
                    intIndex = intSepIndex + 1
                Else
                    ParseEntry(strData.Substring(intIndex))
                    intIndex = strData.Length
                End If
            Else
                ' The block length includes the two-digit prefix; if fewer characters remain than
                ' that, Substring throws ArgumentOutOfRangeException.
                ParseEntry(strData.Substring(intIndex, intDataBlockLength))
                intIndex += intDataBlockLength
            End If
        Loop Until intIndex >= strData.Length
    End Sub

    ''' <summary>
    ''' Switches on the first two characters only, so the remaining identifier digits stay in the
    ''' data for the inner checks and GetWeight. Unknown prefixes are ignored. strData needs at
    ''' least two characters, and three for the 23, 31 and 39 cases, or Substring throws.
    ''' </summary>
    Private Sub ParseEntry(ByVal strData As String)
        Select Case strData.Substring(0, 2)
            Case "01"
                m_blnPropHasGTIN = True
                m_strPropValueGTIN = strData.Substring(2)
            Case "02"
                m_blnPropHasGTINContained = True
                m_strPropValueGTINContained = strData.Substring(2)
            Case "10"
                m_blnPropHasBatchNumber = True
                m_strPropValueBatchNumber = strData.Substring(2)
            Case "11"
                m_blnPropHasProductionDate = True
                m_dPropValueProductionDate = GetDate(strData.Substring(2))
            Case "12"
                m_blnPropHasDueDate = True
                m_dPropValueDueDate = GetDate(strData.Substring(2))
            Case "13"
                m_blnPropHasPackagingDate = True
                m_dPropValuePackagingDate = GetDate(strData.Substring(2))
            Case "15"
                m_blnPropHasBestBeforeDate = True
                m_dPropValueBestBeforeDate = GetDate(strData.Substring(2))
            Case "17"
                m_blnPropHasExpirationDate = True
                m_dPropValueExpirationDate = GetDate(strData.Substring(2))
            Case "21"
                m_blnPropHasSerialNo = True
                m_strPropValueSerialNo = strData.Substring(2)
            Case "23"
                Dim strIndicator As String = strData.Substring(2, 1)
                Select Case strIndicator
                    Case "0"
                        m_blnPropHasLotNumber0 = True
                        m_strPropValueLotNumber0 = strData.Substring(3)
                End Select
            Case "30"
                m_blnPropHasCount = True
                ' Integer.Parse throws if the text is not a whole number within Integer range.
                m_intPropValueCount = Integer.Parse(strData.Substring(2))
            Case "31"
                Dim strIndicator As String = strData.Substring(2, 1)
                Select Case strIndicator
                    Case "0"
                        m_blnPropHasNetWeight = True
                        ' The fourth digit of the 310x identifier becomes the first character
                        ' passed to GetWeight, which reads it as the number of decimal places.
                        m_decPropValueNetWeight = GetWeight(strData.Substring(3))
                End Select
            Case "37"
                m_blnPropHasQuantity = True
                ' Decimal.Parse here uses the current culture, unlike the invariant culture in
                ' GetWeight.
                m_decPropValueQuantity = Decimal.Parse(strData.Substring(2))
            Case "39"
                Dim strIndicator As String = strData.Substring(2, 1)
                Select Case strIndicator
                    ' Indicators 0 and 2 share the implied-decimal rule: "39221995" passes "21995"
                    ' to GetWeight, which gives 19.95.
                    Case "0", "2"
                        m_blnPropHasAmountPayable = True
                        m_decPropValueAmountPayable = GetWeight(strData.Substring(3))
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Reads YYMMDD. Years 00 to 69 map to 2000 to 2069 and 70 to 99 map to 1970 to 1999, so
    ''' "250630" gives 30 June 2025.
    ''' </summary>
    Private Function GetDate(ByVal strData As String) As DateTime
        Dim intDate As Integer = CInt(strData.Substring(0, 2))
        If intDate < 70 Then
            intDate += 2000
        Else
            intDate += 1900
        End If
        ' A day of 00 means the last day of the month, so "240200" gives 29 February 2024 because
        ' DaysInMonth counts the leap day. An invalid month or day makes the DateTime constructor
        ' throw ArgumentOutOfRangeException, and non-digit text makes CInt throw.
        If CInt(strData.Substring(4, 2)) = 0 Then
            Return New DateTime(intDate, CInt(strData.Substring(2, 2)), DateTime.DaysInMonth(intDate, CInt(strData.Substring(2, 2))))
        Else
            Return New DateTime(intDate, CInt(strData.Substring(2, 2)), CInt(strData.Substring(4, 2)))
        End If
    End Function

    ''' <summary>
    ''' The first character is the count of decimal places. A point is inserted before that many
    ''' trailing digits, and the result is parsed with the invariant culture so the point is read
    ''' the same in every locale. Example: "3001234" has 3 decimals, giving "001" &amp; "." &amp;
    ''' "234", which is 1.234.
    ''' </summary>
    Private Function GetWeight(ByVal strData As String) As Decimal
        Dim intDecimalDigitCount As Integer = CInt(strData.Substring(0, 1))
        Return Decimal.Parse(strData.Substring(1, strData.Length - intDecimalDigitCount - 1) & "." & strData.Substring(strData.Length - intDecimalDigitCount, intDecimalDigitCount), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns the total length of a fixed-length element starting at intIndex, counting its
    ''' two-digit prefix. For 01 that is 16, two plus fourteen digits. For 31 it is 10, the other
    ''' two identifier digits plus six value digits. It returns -1 for a variable-length element and
    ''' 0 when two or fewer characters remain.
    ''' </summary>
    Private Function GetDataBlockLength(ByVal strData As String, ByVal intIndex As Integer) As Integer
        If strData.Length - intIndex > 2 Then
            Select Case strData.Substring(intIndex, 2)
                Case "00"
                    Return 20
                Case "04"
                    Return 18
                Case "01", "02", "03", "41"
                    Return 16
                Case "31", "32", "33", "34", "35", "36"
                    Return 10
                Case "11", "12", "13", "14", "15", "16", "17", "18", "19"
                    Return 8
                Case "20"
                    Return 4
                Case "37"
                    ' AI 37 is read as variable length when a GS character falls within the
                    ' next eleven characters or no more than ten characters remain. Otherwise the
                    ' element is taken as the AI plus four characters.
                    If strData.Length - intIndex <= 10 OrElse strData.Substring(intIndex, Math.Min(strData.Length - intIndex, 11)).Contains(ChrW(29)) Then
                        Return -1
                    Else
                        Return 6
                    End If
            End Select
            ' Every prefix not listed, including 10, 21, 23, 30, 39 and any unknown one, is
            ' treated as variable length and read up to the next GS.
            Return -1
        Else
            ' ParseBarcode steps over such a tail one character at a time, so a trailing fragment
            ' of one or two characters never reaches ParseEntry.
            Return 0
        End If
    End Function

#End Region

End Class
