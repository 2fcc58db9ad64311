' Models a 96-bit MelleLio tag whose EPC memory packs a reserved block, plant, station, time of
' day, tag type and a six-character pallet ID into fixed bit ranges, with the filter value carried
' in the AFI bits of the Gen2 protocol-control word. Typed properties read and write each range
' through the base class's GetEPCField and SetEPCField, passing the limits declared beside them.
' Shared helpers turn PC-plus-words data, hex text or URIs into instances, mostly by way of
' EPCEncodingFactory and a cast, while ParseTagEncodingURI splits the dotted URI body itself.
' Alderex96Factory is a singleton that, once Register is called, lets NonEPCTagFactory recognise
' AFIs 8 to 10, build tags from PC and data, and parse URIs.
Imports RenleTro.Logger
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.EPCglobal.TDS.EPCEncoding
Imports RenleTro.Utility
Imports System.Text
Imports System.Text.RegularExpressions

<CLSCompliant(False)> Partial Public Class Alderex96
    Inherits MelleLio.MelleLioTag
    Implements IComparable(Of Alderex96)
    Implements IEquatable(Of Alderex96)

    ''' <summary>
    ''' FilterValueToGen2PC and IsValidGen2PC turn this into the PC word count, and the property bit
    ''' ranges below cover bits 95 down to 0.
    ''' </summary>
    Public Const NumBits As Integer = 96
#Region "URI Patterns"
    Public Const EncodingScheme As String = "Alderex-96"
    Public Const UriTagType As String = "alderex-96"
    Public Const UriRegexPatternPrefix As String = "urn:mellelio:tag:alderex-96:"

    ''' <summary>
    ''' Filter digit; only 0 to 3 pass the URI pattern, although FilterValues and
    ''' ValidateFilterValue allow up to 7.
    ''' </summary>
    Const _0To3Pattern As String = "[0-3]"
    ''' <summary>
    ''' An optional leading zero is allowed, so "07" and "7" both match plant 7.
    ''' </summary>
    Const _1To15Pattern As String = "(0?[1-9]|1[0-5])"
    Const _1To7Pattern As String = "[1-7]"
    Const _0To23Pattern As String = "([0-1]?[0-9]|2[0-3])"
    Const _0To59Pattern As String = "([0-5]?[0-9])"
    Const _0To9Pattern As String = "([0-9])"
    Const _1To63Pattern2 As String = "([0[1-9]|[1-5][0-9]|6[0-3])"
    ''' <summary>
    ''' Six ASCII letters or digits in a row; the pattern has no anchors of its own, so only the ^
    ''' and $ in UriRegexPatternTag bound it to exactly six.
    ''' </summary>
    Const PalletIDPattern As String = "([0-9A-Za-z]{6})"

    Public Const UriRegexPatternTagBody As String = _0To3Pattern + "\." + _
                                                 _1To15Pattern + "\." + _
                                                 _1To7Pattern + "\." + _
                                                 _0To23Pattern + "\." + _
                                                 _0To59Pattern + "\." + _
                                                 _0To9Pattern + "\." + _
                                                 _1To63Pattern2 + "\." + _
                                                 PalletIDPattern

    ''' <summary>
    ''' The inline (?i) makes only the prefix case-insensitive and (?-i) turns case sensitivity back
    ''' on, so "URN:MELLELIO:TAG:ALDEREX-96:" is accepted while pallet letters keep their case.
    ''' </summary>
    Public Const UriRegexPatternTag As String = "^(?i)" + UriRegexPatternPrefix + "(?-i)" + UriRegexPatternTagBody & "$"
    ''' <summary>
    ''' Same body after the bare type name; ParseTagEncodingURI uses it to detect the short form
    ''' before adding the urn prefix.
    ''' </summary>
    Public Const UriRegexPatternTagShort As String = "^(?i)" + UriTagType + ":" + "(?-i)" + UriRegexPatternTagBody & "$"

#End Region

    ''' <summary>
    ''' Eight members so the enum spans the whole 0 to 7 range that ValidateFilterValue allows;
    ''' Shipping_Case is another name for Grouping (1).
    ''' </summary>
    Public Enum FilterValues As Byte
        SingleItem = 0
        Grouping = 1
        Pallet = 2
        _Reserved_3
        _Reserved_4
        _Reserved_5
        _Reserved_6
        _Reserved_7
        Shipping_Case = Grouping
    End Enum

    ''' <summary>
    ''' Values are stored in the six-bit TagType field, so each must lie in 1 to 63; AlderexAsus,
    ''' Title62 and SilverTag are aliases for 2, 62 and 63.
    ''' </summary>
    Public Enum Tag_Type As Byte
        Pallet_Tube = 1
        Pallet = 2
        ForkTruck = 62
        Unknown = 63
        AlderexAsus = Pallet
        Title62 = ForkTruck
        SilverTag = Unknown
        gsin = 3
        msin = 4
        gsrn = 5
        gsin_mc_raw_tid = 6
    End Enum

    Public Property FilterValue As FilterValues
        Get
            ' Clearing bit 3 of the AFI yields the filter, e.g. AFI 10 gives 2 (Pallet); an AFI
            ' with higher bits set gives a value above 7, which the next line rejects.
            Dim _Filter As FilterValues = AFIToFilterValue(AFI)
            ValidateFilterValue(_Filter)
            Return _Filter
        End Get
        Set(value As FilterValues)
            ValidateFilterValue(value)
            ' Replaces the whole PC word, so the word count and flag are rebuilt along with the
            ' filter.
            mProtocolControl = FilterValueToGen2PC(value)
        End Set
    End Property

    Public Const MinFilterValue As Byte = 0
    Public Const MaxFilterValue As Byte = 7

    ''' <summary>
    ''' The top 20 bits, 95 to 76, with limits 0 and 0; IsValid does not check this field.
    ''' </summary>
    Public Property Reserved_1 As UInt32
        Get
            Return GetEPCField("Reserved_1", 95, 76, 0UL, 0UL)
        End Get
        Set(value As UInt32)
            SetEPCField("Reserved_1", 95, 76, 0UL, 0UL, value)
        End Set
    End Property

    Public Const MinPlantValue As UInt16 = 1
    Public Const MaxPlantValue As UInt16 = 15
    ''' <summary>
    ''' Four bits (75 to 72) hold 0 to 15, so 15 is both the field's capacity and its maximum, while
    ''' 0 fits but is below the minimum.
    ''' </summary>
    Public Property Plant As UInt16
        Get
            Return GetEPCField("Plant", 75, 72, MinPlantValue, MaxPlantValue)
        End Get
        Set(value As UInt16)
            SetEPCField("Plant", 75, 72, MinPlantValue, MaxPlantValue, value)
        End Set
    End Property

    Public Const MinStationValue As UInt16 = 1
    Public Const MaxStationValue As UInt16 = 7
    ''' <summary>
    ''' Three bits (71 to 69) hold 0 to 7; zero fits but is below MinStationValue.
    ''' </summary>
    Public Property Station As UInt16
        Get
            Return GetEPCField("Station", 71, 69, MinStationValue, MaxStationValue)
        End Get
        Set(value As UInt16)
            SetEPCField("Station", 71, 69, MinStationValue, MaxStationValue, value)
        End Set
    End Property

    Public Const MinHourValue As UInt16 = 0
    Public Const MaxHourValue As UInt16 = 23
    ''' <summary>
    ''' Five bits (68 to 64) hold up to 31, so the 23 limit is narrower than the field.
    ''' </summary>
    Public Property Hour As UInt16
        Get
            Return GetEPCField("Hour", 68, 64, MinHourValue, MaxHourValue)
        End Get
        Set(value As UInt16)
            SetEPCField("Hour", 68, 64, MinHourValue, MaxHourValue, value)
        End Set
    End Property

    Public Const MinMinuteValue As UInt16 = 0
    Public Const MaxMinuteValue As UInt16 = 59
    ''' <summary>
    ''' Six bits (63 to 58) hold up to 63; only 0 to 59 are in range.
    ''' </summary>
    Public Property Minute As UInt16
        Get
            Return GetEPCField("Minute", 63, 58, MinMinuteValue, MaxMinuteValue)
        End Get
        Set(value As UInt16)
            SetEPCField("Minute", 63, 58, MinMinuteValue, MaxMinuteValue, value)
        End Set
    End Property

    Public Const MinTenthMinValue As UInt16 = 0
    Public Const MaxTenthMinValue As UInt16 = 9
    ''' <summary>
    ''' Four bits (57 to 54) hold up to 15; only 0 to 9 are in range.
    ''' </summary>
    Public Property TenthMin As UInt16
        Get
            Return GetEPCField("TenthMin", 57, 54, MinTenthMinValue, MaxTenthMinValue)
        End Get
        Set(value As UInt16)
            SetEPCField("TenthMin", 57, 54, MinTenthMinValue, MaxTenthMinValue, value)
        End Set
    End Property

    Public Const MinTagTypeValue As UInt16 = 1
    Public Const MaxTagTypeValue As UInt16 = 63
    Public Property TagType As Tag_Type
        Get
            ' Any in-range number comes back as Tag_Type even when no member has that value, e.g.
            ' 10.
            Return GetEPCField("TagType", 53, 48, MinTagTypeValue, MaxTagTypeValue)
        End Get
        Set(value As Tag_Type)
            SetEPCField("TagType", 53, 48, MinTagTypeValue, MaxTagTypeValue, value)
        End Set
    End Property

    ''' <summary>
    ''' One byte per character, six bytes filling the 48 bits from 47 to 0.
    ''' </summary>
    Public Const PalletIDLength As Byte = 6

    ''' <summary>
    ''' The lowest and highest byte DecodePalletID keeps.
    ''' </summary>
    Public Const MinChar As Byte = 48
    Public Const MaxChar As Byte = 122

    Public Property PalletId As String
        Get
            ' Bits 47 to 0 are six 8-bit bytes handed to DecodePalletID, which throws instead of
            ' returning partial text.
            Return GetEPCField("PalletID", 47, 0, 8,
                               AddressOf DecodePalletID)
        End Get
        Set(value As String)
            ' EncodePalletId throws for anything other than six ASCII letters or digits, so only
            ' six bytes ever reach these 48 bits.
            SetEPCField("PalletID", 47, 0, 8, _
                           AddressOf EncodePalletId, value)
        End Set
    End Property

    ''' <summary>
    ''' Plant through TagType, then PalletId, in the order the URI patterns read them. TagType
    ''' formats as its number, e.g. 62 for ForkTruck.
    ''' </summary>
    Public ReadOnly Property UniqueData As String
        Get
            'Create URI representation
            Return String.Format("{0}.{1}.{2}.{3}.{4}.{5}.{6}", Plant.ToString, Station.ToString,
                                 Hour.ToString, Minute.ToString, TenthMin.ToString, CByte(TagType).ToString, PalletId)
        End Get
    End Property

    ' Override to AppendFilter, and exclude version (3) prefix
    Public Overrides Function GetEncodingString() As String
        ' FilterValue formats as its digit, e.g. 2 for Pallet.
        Return String.Format("{0}.{1}", CByte(FilterValue), UniqueData)
    End Function

    ''' <summary>
    ''' UniqueData without the filter digit that GetEncodingString puts in front; e.g. plant 3,
    ''' station 1, hour 14, minute 5, tenth 7, tag type 62 and pallet "AB12cd" give
    ''' "3.1.14.5.7.62.AB12cd" here and "2.3.1.14.5.7.62.AB12cd" from GetEncodingString for a Pallet
    ''' filter.
    ''' </summary>
    Public Function GetDisplayString() As String
        Return String.Format("{0}", UniqueData)
    End Function

#Region "IComparable"
    Public Function CompareTo(obj As Object) As Integer
        ' An object that is not an MelleLioTag is compared as Nothing.
        Return Compare(Me, TryCast(obj, MelleLio.MelleLioTag))
    End Function

    Public Function CompareTo(other As Alderex96) As Integer Implements IComparable(Of Alderex96).CompareTo
        Return Compare(Me, other)
    End Function

    ''' <summary>
    ''' Equality means EPCMemory.Compare returns 0, so it follows the same memory comparison as
    ''' ordering, not reference identity.
    ''' </summary>
    Public Overloads Function Equals(other As Alderex96) As Boolean _
        Implements IEquatable(Of Alderex96).Equals
        Return (Compare(Me, other) = 0)
    End Function

    ''' <summary>
    ''' Typed on the base class so any two MelleLio tags can be compared; every CompareTo and Equals
    ''' here ends up in EPCMemory.Compare.
    ''' </summary>
    Public Shared Overloads Function Compare(v1 As MelleLio.MelleLioTag, v2 As MelleLio.MelleLioTag) As Integer
        Return EPCMemory.Compare(v1, v2)
    End Function
#End Region

    ''' <summary>
    ''' Checks fields in bit order against their declared limits and stops at the first failure;
    ''' Reserved_1 and the filter are not checked. Any exception is logged at Trace_1 and becomes
    ''' False instead of propagating.
    ''' </summary>
    Public Overloads Function IsValid() As Boolean
        Dim _Valid As Boolean = True
        Try
            _Valid = IsEPCFieldInRange("Plant", 75, 72,
                                            MinPlantValue, MaxPlantValue)
            If _Valid Then
                _Valid = IsEPCFieldInRange("Station", 71, 69,
                                                MinStationValue, MaxStationValue)
            End If
            If _Valid Then
                _Valid = IsEPCFieldInRange("Hour", 68, 64,
                                                MinHourValue, MaxHourValue)
            End If
            If _Valid Then
                _Valid = IsEPCFieldInRange("Minute", 63, 58,
                                            MinMinuteValue, MaxMinuteValue)
            End If
            If _Valid Then
                _Valid = IsEPCFieldInRange("TenthMin", 57, 54,
                                                MinTenthMinValue, MaxTenthMinValue)
            End If
            If _Valid Then
                _Valid = IsEPCFieldInRange("TagType", 53, 48,
                                           MinTagTypeValue, MaxTagTypeValue)

            End If
            If _Valid Then
                ' DecodePalletID throws for pallet bytes that are not six letters or digits, so
                ' that exception, caught below, is what usually makes this step fail.
                _Valid = IsPalletValid(GetEPCField("PalletID", 47, 0, 8,
                                                   AddressOf DecodePalletID))
            End If
        Catch ex As Exception
            _Valid = False
            AppLogger.LogMsg(LogLevel.Trace_1, "Failed to Parse Alderex-96 Tag - {0}",
                             ex.Message + vbCrLf + ex.ToString)

        End Try
        Return _Valid
    End Function

    ''' <summary>
    ''' Expects seven words: the PC word first, then six EPC words making 96 bits. A null array or
    ''' any other length returns Nothing before any parsing.
    ''' </summary>
    Shared Function TryConvertTagDataToAlderex96(Data() As UInt16) As Alderex96

        If Data Is Nothing Then Return Nothing
        Const GEN2_PC_WORD_COUNT = 1
        Const EPC_DATA_LENGTH = 6
        Const DATA_SIZE = GEN2_PC_WORD_COUNT + EPC_DATA_LENGTH
        If Data.Length <> DATA_SIZE Then Return Nothing

        ' Extract the Gen2PC from the start of the data
        Dim _Gen2PC As UInt16 = Data(0)


        ' Extract just the EPC Data portion of the data
        Dim _EPCData() As UInt16 = ArrayEx.GetSubset(Data, GEN2_PC_WORD_COUNT, EPC_DATA_LENGTH)

        Return TryConvertTagDataToAlderex96(_Gen2PC, _EPCData)
    End Function
    ''' <summary>
    ''' Conversion goes through the generic hex factory, so the TryCast yields Nothing whenever the
    ''' factory builds another tag type or nothing at all.
    ''' </summary>
    Shared Function TryConvertTagDataToAlderex96(Gen2PC As UInt16, EPCData() As UInt16) As Alderex96
        If EPCData Is Nothing Then Return Nothing
        Const EPC_DATA_LENGTH = 6
        If EPCData.Length <> EPC_DATA_LENGTH Then Return Nothing

        Return TryCast(TryConvertTagDataToEPCEncoding(Gen2PC, EPCData), Alderex96)
    End Function

    Shared Function TryConvertTagHexToAlderex96(HexString As String) As Alderex96
        'Make sure this is a Alderex-96 Tag HexString 
        If String.IsNullOrEmpty(HexString) Then Return Nothing

        Dim _Encoding As EPCEncoding = Nothing
        Dim _Alderex96TagToReturn As Alderex96 = Nothing

        _Encoding = TryConvertTagHexToEPCEncoding(HexString)

        ' A new instance is built from the parsed encoding's PC and words and kept only if IsValid
        ' passes; a PC whose AFI is not 8, 9 or 10 makes the constructor throw ArgumentException
        ' out of this method rather than return Nothing.
        If _Encoding IsNot Nothing Then _
            _Alderex96TagToReturn = New Alderex96(_Encoding.ProtocolControl, _
                                      _Encoding.GetEPCData)

        If _Alderex96TagToReturn IsNot Nothing AndAlso _Alderex96TagToReturn.IsValid Then
            Return _Alderex96TagToReturn
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Null or empty text, an unparsable URI, or a URI the factory maps to another type all give
    ''' Nothing; exceptions are swallowed in TryConvertRawURIToEPCEncoding.
    ''' </summary>
    Shared Function TryConvertRawURItoAlderex96(RawURI As String) As Alderex96
        If String.IsNullOrEmpty(RawURI) Then Return Nothing

        ' Expected Format: urn:mellelio:tag:alderex-96:Filter.Plant.Station.Hour.Minute.TenthMin.TagType.PalletID

        Return TryCast(TryConvertRawURIToEPCEncoding(RawURI), Alderex96)
    End Function

#Region "Conversion Utilities"
    ''' <summary>
    ''' TryParseHex's Boolean result is ignored; the method returns whatever the factory left in the
    ''' ByRef argument, or Nothing if it throws.
    ''' </summary>
    Shared Function TryConvertTagHexToEPCEncoding(TagHex As String) _
        As EPCEncoding
        Try
            'Breaks everything up to it's subelements, and will
            'precheck for wat it can be a RawData or a URI.
            Dim _Encoding As EPCEncoding = Nothing
            EPCEncodingFactory.TryParseHex(TagHex, _Encoding)
            Return _Encoding
        Catch ex As Exception

            Return Nothing
        End Try
    End Function
    Shared Function TryConvertTagDataToEPCEncoding(Gen2PC As UInt16,
                                              EPCData() As UInt16) As EPCEncoding
        Try
            '1st Word is the Gen2PCBits
            '2 - 7 is tag information to be parsed in the HexSTring
            Dim _HexTagString As String
            ' Rebuilds hex text as four PC digits, a space, then each EPC word as four digits with
            ' no separator; e.g. PC 1234 and words 1 to 6 give "1234 000100020003000400050006".
            _HexTagString = Gen2PC.ToString("X4") + " " +
                            ArrayEx.AsString(EPCData, "X4", "")
            Dim _Encoding As EPCEncoding = Nothing
            EPCEncodingFactory.TryParseHex(_HexTagString, _Encoding)

            Return _Encoding

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern: the factory's ByRef result, or Nothing on any exception.
    ''' </summary>
    Shared Function TryConvertRawURIToEPCEncoding(RawURI As String) _
        As EPCEncoding
        Try
            Dim _Encoding As EPCEncoding = Nothing
            EPCEncodingFactory.TryParseRawUri(RawURI, _Encoding)
            Return _Encoding
        Catch ex As Exception
            ' Just return Nothing
            Return Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Accepts the full urn or the short "alderex-96:" form and throws EPCUriInvalidException when
    ''' the text matches neither; limits beyond the regex are left to the eight-argument
    ''' constructor.
    ''' </summary>
    Shared Function ParseTagEncodingURI(Uri As String) As Alderex96


        ' Turns the short "alderex-96:..." form into the full urn, so one pattern check and one
        ' split index serve both forms.
        If Regex.IsMatch(Uri, UriRegexPatternTagShort) Then
            Uri = "urn:mellelio:tag:" + Uri
        End If
        ' Expected format:
        ' urn:mellelio:tag:alderex-96:filter.plant.station.hour.minute.tenthmin.tagtype.palletid

        If Not Regex.Match(Uri, UriRegexPatternTag).Success Then _
            Throw New EPCUriInvalidException("Alderex-96", Uri)

        ' After the short form gets its prefix, the body is always the fifth colon-separated part.
        ' For example, "urn:mellelio:tag:alderex-96:0.1.2.3.4.5.1.AB12cd" splits into urn, mellelio,
        ' tag, alderex-96 and the body, and the body splits into eight dot fields with the filter
        ' first.
        Dim _Fields() As String = Uri.Split(New Char() {":"c})(4).Split(New Char() {"."c})

        ' Leading zeros that the patterns allow disappear in these conversions, e.g. "07" becomes
        ' 7.
        Dim _Filter As FilterValues = CByte(_Fields(0))
        Dim _Plant As UInt16 = CUInt(_Fields(1))
        Dim _Station As UInt16 = CUInt(_Fields(2))
        Dim _Hour As UInt16 = CUInt(_Fields(3))
        Dim _Minute As UInt16 = CUInt(_Fields(4))
        Dim _TenthMin As UInt16 = CUInt(_Fields(5))
        Dim _TagType As UInt16 = CUInt(_Fields(6))
        Dim _PalletID As String = _Fields(7)

        Try
            Return New Alderex96(_Filter, _Plant, _Station, _Hour, _Minute,
                              _TenthMin, CType(_TagType, Tag_Type), _PalletID)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Any exception from ParseTagEncodingURI, including one for a null Str, gives False with Tag
    ''' set to Nothing.
    ''' </summary>
    Shared Function TryParseTagEncodingURI(Str As String, ByRef Tag As Alderex96) As Boolean
        Try
            Tag = ParseTagEncodingURI(Str)
            Return True
        Catch ex As Exception
            Tag = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets bit 3 above the three filter bits, e.g. Pallet (2) becomes 10; AFIToFilterValue clears
    ''' the same bit, so filters 0 to 7 round-trip.
    ''' </summary>
    Shared Function FilterValueToAFI(FilterValue As FilterValues) As Byte
        'Filter Value in the low bits, bit 3 always set
        Return CByte(8 Or FilterValue)
    End Function

    ''' <summary>
    ''' Only bit 3 is cleared, so higher AFI bits survive into the result for ValidateFilterValue to
    ''' catch.
    ''' </summary>
    Shared Function AFIToFilterValue(AFI As Byte) As FilterValues
        Return CType(CByte(AFI And Not 8), FilterValues)
    End Function

    ''' <summary>
    ''' Builds the whole PC from the word count for 96 bits, the True flag and the AFI carrying the
    ''' filter; the word count is the one IsValidGen2PC demands.
    ''' </summary>
    Shared Function FilterValueToGen2PC(FilterValue As FilterValues) As UInt16
        Return Functions.EncodeProtocolControl(Functions.WordsForNumBits(NumBits), True, FilterValueToAFI(FilterValue))
    End Function

    Shared Function Gen2PCToFilterValue(Gen2PC As UInt16) As FilterValues
        Return AFIToFilterValue(Functions.GetAFIFromPC(Gen2PC))
    End Function

    ''' <summary>
    ''' A PC passes only if its word count matches 96 bits and the toggle bit read by
    ''' GetNSIToggleBitFromPC is set; the AFI conversion is then tried and returns False if it
    ''' throws.
    ''' </summary>
    Shared Function IsValidGen2PC(Gen2PC As UInt16) As Boolean
        If Functions.GetNumWordsFromPC(Gen2PC) <> Functions.WordsForNumBits(NumBits) Then Return False
        If Functions.GetNSIToggleBitFromPC(Gen2PC) <> True Then Return False 'Second Bit of MSB is always set to 1 (True)
        Dim _AFI As Byte = Functions.GetAFIFromPC(Gen2PC)
        Try
            AFIToFilterValue(_AFI)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' This and _UriTagType hand the base class this scheme's name and URI tag type.
    ''' </summary>
    Protected Overrides ReadOnly Property _EncodingScheme As String
        Get
            Return EncodingScheme
        End Get
    End Property
    Protected Overrides ReadOnly Property _UriTagType As String
        Get
            Return UriTagType
        End Get
    End Property

    ''' <summary>
    ''' FilterValues is a Byte, so only the upper bound can trip here; e.g. 9 throws
    ''' EPCFieldOutOfRangeException with the 0 to 7 limits.
    ''' </summary>
    Protected Shared Sub ValidateFilterValue(FilterValue As FilterValues)
        If (FilterValue < MinFilterValue) _
         Or (MaxFilterValue < FilterValue) Then
            Throw New EPCFieldOutOfRangeException _
                ("Alderex-96", "Filter", FilterValue, MinFilterValue, MaxFilterValue)
        End If
    End Sub

    ''' <summary>
    ''' 6 Char Alphanumeric
    ''' Numerics 48 - 57 0 - 9
    ''' Uppercase Letters 65 - 90 A - Z
    ''' Lowercase Letters 97 - 122 (vs uri) a - z
    ''' </summary>
    ''' <param name="_Pallet"></param>
    ''' <returns></returns>
    Protected Shared Function IsPalletValid(_Pallet As String) As Boolean
        ' Unanchored, so any string containing six letters or digits in a row passes, e.g.
        ' "xAB12cd!".
        Return Regex.IsMatch(_Pallet, PalletIDPattern)
    End Function

    ''' <summary>
    ''' DecodePalletID returns six-character text or throws, so any exception means invalid and
    ''' non-empty text means valid.
    ''' </summary>
    Protected Shared Function IsPalletValid(Encoded_Pallet() As Byte) As Boolean
        Dim _Valid As Boolean = False

        Try
            Dim _Pallet As String = String.Empty

            _Pallet = DecodePalletID(Encoded_Pallet)

            If Not String.IsNullOrEmpty(_Pallet) Then _Valid = True
        Catch ex As Exception
            _Valid = False
        End Try

        Return _Valid
    End Function

    ''' <summary>
    ''' The checks together allow only strings of exactly six ASCII letters or digits: longer ones
    ''' fail the length test and shorter ones the pattern, e.g. "AB12c" throws
    ''' EPCFieldInvalidException. UTF-8 then yields one byte per character, six in all.
    ''' </summary>
    Protected Shared Function EncodePalletId(PalletId As String) As Byte()
        If String.IsNullOrEmpty(PalletId) Then _
            Throw New EPCFieldInvalidException("Alderex-96", "PalletID", PalletId,
                                          "PalletID Was Not Specified")

        If PalletId.Length > PalletIDLength Then _
            Throw New EPCFieldOutOfRangeException("Alderex-96", "PalletID",
                                              PalletId, 1, PalletIDLength)

        If Not Regex.IsMatch(PalletId, PalletIDPattern) Then
            Throw New EPCFieldInvalidException("Alderex-96", "PalletID", PalletId)
        End If

        Return System.Text.Encoding.UTF8.GetBytes(PalletId)
    End Function

    ''' <summary>
    ''' Maps up to six bytes to characters, one per byte; Nothing throws as unspecified and more
    ''' than six bytes throws out of range.
    ''' </summary>
    Protected Shared Function DecodePalletID(EncodedPalletId() As Byte) As String
        If (EncodedPalletId Is Nothing) Then Throw New EPCFieldInvalidException("Alderex-96", "PalletID", EncodedPalletId, "PalletID Was Not Specified")
        If (EncodedPalletId.Length > PalletIDLength) Then Throw New EPCFieldOutOfRangeException("Alderex-96", "PalletID", EncodedPalletId, 1, PalletIDLength)
        Dim _PalletId As String = String.Empty
        Try
            For Each _Char In EncodedPalletId
                ' Bytes outside MinChar-MaxChar are dropped instead of rejected, so zero padding adds
                ' no character; the regex below then decides validity.
                If _Char >= MinChar AndAlso _Char <= MaxChar Then
                    _PalletId = _PalletId + ChrW(_Char)
                End If
            Next
        Catch ex As Exception
            Throw New EPCFieldInvalidException(EncodingScheme, "UPC Company Prefix",
                                               EncodedPalletId, "Error occured while decoding pallet Id")
        End Try

        ' At most six characters survive the loop and the pattern needs six in a row, so this
        ' passes only when all six bytes are letters or digits; e.g. "AB12c" plus a zero byte
        ' leaves five characters and throws, and kept bytes 58 to 64 or 91 to 96 also fail here.
        If Not Regex.IsMatch(_PalletId, PalletIDPattern) Then
            Throw New EPCFieldInvalidException("Alderex-96", "PalletID",
                                               EncodedPalletId, "Invalid chacraters were used")
        End If
        Return _PalletId

    End Function

    ''' <summary>
    ''' Used by the factory and TryConvertTagHexToAlderex96. Only AFIs 8, 9 and 10, i.e. filters
    ''' SingleItem, Grouping and Pallet, are accepted; Alderex96Factory.IsValidAFI lists the same
    ''' set.
    ''' </summary>
    Protected Friend Sub New(Gen2PC As UInt16,
                             EPCData() As UInt16)
        MyBase.New()

        Dim _AFI As Byte = Functions.GetAFIFromPC(Gen2PC)
        Select Case _AFI
            Case 8, 9, 10
                ' Must be a Valid Gen2PC before initializing the tag
            Case Else 'Should never occur
                Throw New ArgumentException(
                    String.Format("Invalid Gen2PC {0} AFI {1}", Gen2PC, _AFI), "Gen2PC")
        End Select

        InitMelleLioTag(NumBits, Gen2PC, EPCData)
    End Sub
End Class

''' <summary>
''' Singleton sub-factory through which NonEPCTagFactory recognises, builds and parses Alderex-96
''' tags once Register has been called.
''' </summary>
<CLSCompliant(False)> Public Class Alderex96Factory
    Inherits NonEPCTagSubFactory

    ''' <summary>
    ''' The shared constructor fills mInstance before any shared member runs, so Instance and
    ''' Register see the singleton.
    ''' </summary>
    Shared Sub New()
        mInstance = New Alderex96Factory()
    End Sub
    Protected Shared mInstance As Alderex96Factory

    ''' <summary>
    ''' Singleton instance of the factory
    ''' </summary>
    Public Shared ReadOnly Property Instance() As Alderex96Factory
        Get
            Return mInstance
        End Get
    End Property

    ''' <summary>
    ''' Until this is called, NonEPCTagFactory has no reference to this factory.
    ''' </summary>
    Public Shared Sub Register()
        NonEPCTagFactory.Register(mInstance)
    End Sub


    Public Overrides Function IsValidAFI(AFI As Byte) As Boolean
        Select Case AFI
            ' This is the same AFI set that the Alderex96 constructor accepts, so keep the two
            ' lists in step.
            Case 8, 9, 10
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Overrides Function IsValidTagEncoding(Uri As String) As Boolean
        ' Only the full urn form matches here; the short "alderex-96:" form that
        ' ParseTagEncodingURI accepts returns False.
        Return Regex.IsMatch(Uri, Alderex96.UriRegexPatternTag)
    End Function

    Public Overrides Function Create(Gen2PC As UInt16,
                                     EPCData() As UInt16) _
        As NonEPCTag
        ' Passes -1 as the bit count; the three-argument overload does not use it and relies on
        ' Alderex96.NumBits through IsValidGen2PC.
        Return Create(-1, Gen2PC, EPCData)
    End Function

    Public Overrides Function Create(NumBits As Integer,
                                     Gen2PC As UInt16,
                                     EPCData() As UInt16) _
        As NonEPCTag


        ' The PC check runs first, so a wrong word count or a clear toggle bit gives Nothing
        ' before any tag is built.
        If Not Alderex96.IsValidGen2PC(Gen2PC) Then Return Nothing

        Dim _Alderex96 As New Alderex96(Gen2PC, EPCData)

        ' A tag with any field out of range or a bad pallet ID is dropped, so callers get Nothing
        ' rather than an invalid instance.
        If Not _Alderex96.IsValid Then _Alderex96 = Nothing

        Return _Alderex96

    End Function

    ''' <summary>
    ''' Throws on bad input instead of returning Nothing, because it calls the throwing parser.
    ''' </summary>
    Public Overrides Function ParseTagEncodingUri(Uri As String) As NonEPCTag
        Return Alderex96.ParseTagEncodingURI(Uri)
    End Function

    ''' <summary>
    ''' Protected, so outside code reaches the factory only through Instance.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub
End Class
