' Stand-in for the RenleTro shared library's RFID tag data classes (the maker's library cannot be
' had): only the members the project calls, written from its callers. A tag keeps its Gen2 PC word
' and its EPC words; fields are bit ranges, bit NumBits - 1 being the highest.
Imports RenleTro.Utility

Namespace RenleTro.RFID.EPCglobal.TDS

    Public Delegate Function EPCFieldDecoder(Data() As Byte) As String
    Public Delegate Function EPCFieldEncoder(Value As String) As Byte()

    ''' <summary>
    ''' Gen2 protocol control word: bits 15-11 the EPC length in words, bit 8 the NSI toggle,
    ''' bits 7-0 the AFI.
    ''' </summary>
    <CLSCompliant(False)> Public NotInheritable Class Functions
        Private Const ToggleBit As UInt16 = &H100

        Public Shared Function WordsForNumBits(NumBits As Integer) As Integer
            Return (NumBits + 15) \ 16
        End Function

        Public Shared Function EncodeProtocolControl(NumWords As Integer, NSIToggle As Boolean, AFI As Byte) As UInt16
            Return CUShort(((NumWords And &H1F) << 11) Or If(NSIToggle, ToggleBit, 0US) Or AFI)
        End Function

        Public Shared Function GetNumWordsFromPC(PC As UInt16) As Integer
            Return (PC >> 11) And &H1F
        End Function

        Public Shared Function GetNSIToggleBitFromPC(PC As UInt16) As Boolean
            Return (PC And ToggleBit) <> 0
        End Function

        Public Shared Function GetAFIFromPC(PC As UInt16) As Byte
            Return CByte(PC And &HFF)
        End Function
    End Class

    <CLSCompliant(False)> Public MustInherit Class EPCEncoding
        Public MustOverride ReadOnly Property ProtocolControl As UInt16
        Public MustOverride Function GetEPCData() As UInt16()
        Public MustOverride Function GetTagUriString() As String

        ''' <summary>
        ''' The PC word as four hex digits, a space, then the EPC words in hex.
        ''' </summary>
        Public Function GetHexStringFull() As String
            Return ProtocolControl.ToString("X4") & " " & ArrayEx.AsString(GetEPCData(), "X4", "")
        End Function

        Public Overrides Function ToString() As String
            Return GetHexStringFull()
        End Function
    End Class

    <CLSCompliant(False)> Public MustInherit Class NonEPCTag
        Inherits EPCEncoding
    End Class

    <CLSCompliant(False)> Public NotInheritable Class EPCMemory
        ''' <summary>
        ''' Orders tags by PC word, then EPC words; Nothing comes first.
        ''' </summary>
        Public Shared Function Compare(v1 As EPCEncoding, v2 As EPCEncoding) As Integer
            If v1 Is Nothing OrElse v2 Is Nothing Then Return (v1 IsNot Nothing).CompareTo(v2 IsNot Nothing)
            Dim _Result As Integer = v1.ProtocolControl.CompareTo(v2.ProtocolControl)
            Dim _Data1() As UInt16 = v1.GetEPCData(), _Data2() As UInt16 = v2.GetEPCData()
            Dim i As Integer = 0
            While _Result = 0 AndAlso i < Math.Min(_Data1.Length, _Data2.Length)
                _Result = _Data1(i).CompareTo(_Data2(i))
                i += 1
            End While
            If _Result = 0 Then _Result = _Data1.Length.CompareTo(_Data2.Length)
            Return Math.Sign(_Result)
        End Function
    End Class

    Namespace MelleLio
        <CLSCompliant(False)> Public MustInherit Class MelleLioTag
            Inherits NonEPCTag

            Protected mProtocolControl As UInt16
            Private mNumBits As Integer
            Private mEPCData() As UInt16

            Protected MustOverride ReadOnly Property _EncodingScheme As String
            Protected MustOverride ReadOnly Property _UriTagType As String

            Protected Sub InitMelleLioTag(NumBits As Integer, Gen2PC As UInt16, EPCData() As UInt16)
                If EPCData Is Nothing OrElse EPCData.Length <> Functions.WordsForNumBits(NumBits) Then
                    Throw New ArgumentException(String.Format("{0} bits need {1} EPC words", NumBits, Functions.WordsForNumBits(NumBits)), "EPCData")
                End If
                mNumBits = NumBits
                mProtocolControl = Gen2PC
                mEPCData = CType(EPCData.Clone(), UInt16())
            End Sub

            Public Overrides ReadOnly Property ProtocolControl As UInt16
                Get
                    Return mProtocolControl
                End Get
            End Property

            Public ReadOnly Property AFI As Byte
                Get
                    Return Functions.GetAFIFromPC(mProtocolControl)
                End Get
            End Property

            Public Overrides Function GetEPCData() As UInt16()
                Return CType(mEPCData.Clone(), UInt16())
            End Function

            Public Overridable Function GetEncodingString() As String
                Return ArrayEx.AsString(mEPCData, "X4", "")
            End Function

            Public Overrides Function GetTagUriString() As String
                Return "urn:mellelio:tag:" & _UriTagType & ":" & GetEncodingString()
            End Function

            Private Function GetBits(HighBit As Integer, LowBit As Integer) As ULong
                Dim _Value As ULong = 0
                For b As Integer = HighBit To LowBit Step -1
                    Dim _Word As Integer = (mNumBits - 1 - b) \ 16
                    _Value = (_Value << 1) Or CULng((mEPCData(_Word) >> (b Mod 16)) And 1US)
                Next
                Return _Value
            End Function

            Private Sub SetBits(HighBit As Integer, LowBit As Integer, Value As ULong)
                For b As Integer = LowBit To HighBit
                    Dim _Word As Integer = (mNumBits - 1 - b) \ 16
                    Dim _Mask As UInt16 = CUShort(1 << (b Mod 16))
                    If (Value And 1UL) <> 0 Then
                        mEPCData(_Word) = mEPCData(_Word) Or _Mask
                    Else
                        mEPCData(_Word) = mEPCData(_Word) And Not _Mask
                    End If
                    Value >>= 1
                Next
            End Sub

            Protected Function GetEPCField(Name As String, HighBit As Integer, LowBit As Integer, Min As ULong, Max As ULong) As ULong
                Return GetBits(HighBit, LowBit)
            End Function

            Protected Sub SetEPCField(Name As String, HighBit As Integer, LowBit As Integer, Min As ULong, Max As ULong, Value As ULong)
                If Value < Min OrElse Value > Max Then
                    Throw New EPCFieldOutOfRangeException(_EncodingScheme, Name, Value, Min, Max)
                End If
                SetBits(HighBit, LowBit, Value)
            End Sub

            Protected Function IsEPCFieldInRange(Name As String, HighBit As Integer, LowBit As Integer, Min As ULong, Max As ULong) As Boolean
                Dim _Value As ULong = GetBits(HighBit, LowBit)
                Return _Value >= Min AndAlso _Value <= Max
            End Function

            ''' <summary>
            ''' A text field: one byte a character, BitsPerChar bits each, the first character in
            ''' the highest bits.
            ''' </summary>
            Protected Function GetEPCField(Name As String, HighBit As Integer, LowBit As Integer, BitsPerChar As Integer, Decoder As EPCFieldDecoder) As String
                Dim _Chars As Integer = (HighBit - LowBit + 1) \ BitsPerChar
                Dim _Bytes(_Chars - 1) As Byte
                For i As Integer = 0 To _Chars - 1
                    Dim _High As Integer = HighBit - i * BitsPerChar
                    _Bytes(i) = CByte(GetBits(_High, _High - BitsPerChar + 1))
                Next
                Return Decoder(_Bytes)
            End Function

            ''' <summary>
            ''' Text shorter than the field is right-aligned behind zero bytes.
            ''' </summary>
            Protected Sub SetEPCField(Name As String, HighBit As Integer, LowBit As Integer, BitsPerChar As Integer, Encoder As EPCFieldEncoder, Value As String)
                Dim _Bytes() As Byte = Encoder(Value)
                Dim _Chars As Integer = (HighBit - LowBit + 1) \ BitsPerChar
                If _Bytes.Length > _Chars Then
                    Throw New EPCFieldOutOfRangeException(_EncodingScheme, Name, Value, 1, _Chars)
                End If
                SetBits(HighBit, LowBit, 0UL)
                For i As Integer = 0 To _Bytes.Length - 1
                    Dim _Low As Integer = LowBit + (_Bytes.Length - 1 - i) * BitsPerChar
                    SetBits(_Low + BitsPerChar - 1, _Low, _Bytes(i))
                Next
            End Sub
        End Class
    End Namespace

    <CLSCompliant(False)> Public MustInherit Class NonEPCTagSubFactory
        Public MustOverride Function IsValidAFI(AFI As Byte) As Boolean
        Public MustOverride Function IsValidTagEncoding(Uri As String) As Boolean
        Public MustOverride Function Create(Gen2PC As UInt16, EPCData() As UInt16) As NonEPCTag
        Public MustOverride Function Create(NumBits As Integer, Gen2PC As UInt16, EPCData() As UInt16) As NonEPCTag
        Public MustOverride Function ParseTagEncodingUri(Uri As String) As NonEPCTag
    End Class

    <CLSCompliant(False)> Public NotInheritable Class NonEPCTagFactory
        Private Shared ReadOnly mSubFactories As New List(Of NonEPCTagSubFactory)

        Public Shared Sub Register(SubFactory As NonEPCTagSubFactory)
            SyncLock mSubFactories
                If Not mSubFactories.Contains(SubFactory) Then mSubFactories.Add(SubFactory)
            End SyncLock
        End Sub

        Friend Shared Function SubFactories() As NonEPCTagSubFactory()
            SyncLock mSubFactories
                Return mSubFactories.ToArray()
            End SyncLock
        End Function
    End Class

    <CLSCompliant(False)> Public NotInheritable Class EPCEncodingFactory

        ''' <summary>
        ''' A "urn:" text is read as a tag URI, anything else as a hex string.
        ''' </summary>
        Public Shared Function TryParse(Text As String, ByRef Encoding As EPCEncoding) As Boolean
            If Text IsNot Nothing AndAlso Text.Trim().StartsWith("urn:", StringComparison.OrdinalIgnoreCase) Then
                Return TryParseRawUri(Text.Trim(), Encoding)
            End If
            Return TryParseHex(Text, Encoding)
        End Function

        ''' <summary>
        ''' Reads "PPPP EEEE...": the PC word, then the EPC words, and hands them to the first
        ''' registered sub-factory that takes the PC's AFI and creates a tag.
        ''' </summary>
        Public Shared Function TryParseHex(HexString As String, ByRef Encoding As EPCEncoding) As Boolean
            Encoding = Nothing
            If String.IsNullOrWhiteSpace(HexString) Then Return False
            Dim _Parts() As String = HexString.Trim().Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            If _Parts.Length <> 2 OrElse _Parts(0).Length <> 4 Then Return False
            Dim _Hex As String = _Parts(1).Replace(" ", "")
            If _Hex.Length Mod 4 <> 0 Then Return False
            Dim _PC As UInt16
            If Not UInt16.TryParse(_Parts(0), Globalization.NumberStyles.AllowHexSpecifier, Nothing, _PC) Then Return False
            Dim _Words(_Hex.Length \ 4 - 1) As UInt16
            For i As Integer = 0 To _Words.Length - 1
                If Not UInt16.TryParse(_Hex.Substring(i * 4, 4), Globalization.NumberStyles.AllowHexSpecifier, Nothing, _Words(i)) Then Return False
            Next
            Dim _AFI As Byte = Functions.GetAFIFromPC(_PC)
            Return TrySubFactories(Function(f) f.IsValidAFI(_AFI), Function(f) f.Create(_PC, _Words), Encoding)
        End Function

        Public Shared Function TryParseRawUri(Uri As String, ByRef Encoding As EPCEncoding) As Boolean
            Encoding = Nothing
            If String.IsNullOrEmpty(Uri) Then Return False
            Return TrySubFactories(Function(f) f.IsValidTagEncoding(Uri), Function(f) f.ParseTagEncodingUri(Uri), Encoding)
        End Function

        ''' <summary>
        ''' The tag of the first registered sub-factory that accepts the data and makes a tag of it.
        ''' </summary>
        Private Shared Function TrySubFactories(Accepts As Func(Of NonEPCTagSubFactory, Boolean),
                                                Make As Func(Of NonEPCTagSubFactory, NonEPCTag), ByRef Encoding As EPCEncoding) As Boolean
            For Each _Factory In NonEPCTagFactory.SubFactories()
                If Accepts(_Factory) Then
                    Try
                        Encoding = Make(_Factory)
                    Catch ex As Exception
                        Encoding = Nothing
                    End Try
                    If Encoding IsNot Nothing Then Return True
                End If
            Next
            Return False
        End Function
    End Class

    Public Class EPCUriInvalidException
        Inherits Exception
        Public Sub New(EncodingScheme As String, Uri As String)
            MyBase.New(String.Format("{0}: invalid tag URI '{1}'", EncodingScheme, Uri))
        End Sub
    End Class

    Public Class EPCFieldOutOfRangeException
        Inherits Exception
        Public Sub New(EncodingScheme As String, FieldName As String, Value As Object, Min As Object, Max As Object)
            MyBase.New(String.Format("{0}: field {1} value {2} is outside {3} to {4}", EncodingScheme, FieldName, Value, Min, Max))
        End Sub
    End Class

    Public Class EPCFieldInvalidException
        Inherits Exception
        Public Sub New(EncodingScheme As String, FieldName As String, Value As Object, Optional Message As String = "Invalid value")
            MyBase.New(String.Format("{0}: field {1} value {2}: {3}", EncodingScheme, FieldName, Value, Message))
        End Sub
    End Class

End Namespace
