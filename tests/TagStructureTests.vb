Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Alderex.TagStructure
Imports Xunit

Public Class TagStructureTests

    ' Pallet filter (AFI 10), plant 3, station 2, 14:35, tenth 7, tag type 1, pallet "030062".
    Private Const SampleHex As String = "310A 0000034E8DC1303330303632"

    Public Sub New()
        ' xUnit builds a new instance of this class for each test, so the Alderex-96 registration
        ' runs before every test; the EPCEncodingFactory.TryParse check in
        ' DataHexAndUriGoThroughTheFactory depends on it to get an Alderex96 back.
        Alderex96Factory.Register()
    End Sub

    ''' <summary>
    ''' The one tag the other tests compare against; its hex, encoding string and URI are the ones
    ''' asserted in TagFromFields_GivesHexEncodingAndUri and DataHexAndUriGoThroughTheFactory.
    ''' </summary>
    Private Shared Function SampleTag() As Alderex96
        Return New Alderex96(Alderex96.FilterValues.Pallet, 3, 2, 14, 35, 7, Alderex96.Tag_Type.Pallet_Tube, "030062")
    End Function

    <Fact>
    Public Sub TagFromFields_GivesHexEncodingAndUri()
        Dim _Tag = SampleTag()
        Assert.Equal(SampleHex, _Tag.GetHexStringFull())
        ' The encoding string follows the constructor's order: filter, plant, station, hour,
        ' minute, tenth, tag type and pallet id. Here Pallet appears as 2 and Pallet_Tube as 1.
        Assert.Equal("2.3.2.14.35.7.1.030062", _Tag.GetEncodingString())
        Assert.Equal("urn:mellelio:tag:alderex-96:2.3.2.14.35.7.1.030062", _Tag.GetTagUriString())
    End Sub

    <Fact>
    Public Sub EachFieldIsRangeChecked()
        Dim _Make = Sub(Plant As UInt16, Station As UInt16, Hour As UInt16, Minute As UInt16, Tenth As UInt16, TagType As Alderex96.Tag_Type)
                        Dim _Tag As New Alderex96(Alderex96.FilterValues.Pallet, Plant, Station, Hour, Minute, Tenth, TagType, "AB12cd")
                    End Sub
        ' Each call puts exactly one field just past an edge and keeps the others valid, so a
        ' throw can only come from that field's check.
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(0, 2, 1, 1, 1, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(16, 2, 1, 1, 1, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(1, 8, 1, 1, 1, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(1, 2, 24, 1, 1, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(1, 2, 1, 60, 1, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(1, 2, 1, 1, 10, Alderex96.Tag_Type.Pallet))
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Make(1, 2, 1, 1, 1, CType(64, Alderex96.Tag_Type)))
        ' This is a Function rather than a Sub because a bare New expression is not a statement in
        ' VB.
        Assert.Throws(Of EPCFieldOutOfRangeException)(
            Function() New Alderex96(CType(8, Alderex96.FilterValues), 1, 2, 1, 1, 1, Alderex96.Tag_Type.Pallet, "AB12cd"))
    End Sub

    <Fact>
    Public Sub PalletIdIsPaddedOrRefused()
        ' A five-character id gains a leading zero to make six. A seven-character id throws
        ' OutOfRange, while a dash or an empty id throws the separate Invalid exception.
        Assert.Equal("012345", New Alderex96(Alderex96.FilterValues.Grouping, 1, 1, 0, 0, 0, Alderex96.Tag_Type.Pallet, "12345").PalletId)
        Assert.Throws(Of EPCFieldOutOfRangeException)(
            Function() New Alderex96(Alderex96.FilterValues.Grouping, 1, 1, 0, 0, 0, Alderex96.Tag_Type.Pallet, "1234567"))
        Assert.Throws(Of EPCFieldInvalidException)(
            Function() New Alderex96(Alderex96.FilterValues.Grouping, 1, 1, 0, 0, 0, Alderex96.Tag_Type.Pallet, "12-45"))
        Assert.Throws(Of EPCFieldInvalidException)(
            Function() New Alderex96(Alderex96.FilterValues.Grouping, 1, 1, 0, 0, 0, Alderex96.Tag_Type.Pallet, ""))
    End Sub

    <Fact>
    Public Sub ParsesFullAndShortUri()
        ' The zero-padded "03" and "04" parse to 3 and 4, and filter 0 is SingleItem.
        Dim _Full = Alderex96.ParseTagEncodingURI("urn:mellelio:tag:alderex-96:0.1.2.03.04.5.1.AB12cd")
        Assert.Equal(Alderex96.FilterValues.SingleItem, _Full.FilterValue)
        ' The values are compared element by element as typed objects, so the expected numbers
        ' must be UInt16 (the US suffix), not Integer.
        Assert.Equal(New Object() {1US, 2US, 3US, 4US, 5US, Alderex96.Tag_Type.Pallet_Tube, "AB12cd"},
                     New Object() {_Full.Plant, _Full.Station, _Full.Hour, _Full.Minute, _Full.TenthMin, _Full.TagType, _Full.PalletId})
        Dim _Short As Alderex96 = Nothing
        ' TryParseTagEncodingURI accepts the upper-case short form without the urn prefix, whereas
        ' TryConvertRawURItoAlderex96 (tested below) returns Nothing for a short form.
        Assert.True(Alderex96.TryParseTagEncodingURI("ALDEREX-96:0.1.2.03.04.5.1.AB12cd", _Short))
        Assert.True(_Full.Equals(_Short))
        ' A two-digit plant of 12 and tag type 63 are both accepted; 64 was refused above.
        Assert.Equal(12US, Alderex96.ParseTagEncodingURI("urn:mellelio:tag:alderex-96:2.12.7.00.00.0.63.000000").Plant)
        ' A tag's own URI parses back, single-digit hour and minute included.
        Dim _Early As New Alderex96(Alderex96.FilterValues.Grouping, 3, 2, 4, 5, 7, Alderex96.Tag_Type.ForkTruck, "030062")
        Assert.True(_Early.Equals(Alderex96.ParseTagEncodingURI(_Early.GetTagUriString())))
    End Sub

    <Theory>
    <InlineData("urn:mellelio:tag:alderex-96:0.0.2.03.04.5.1.AB12cd")>
    <InlineData("urn:mellelio:tag:alderex-96:0.1.2.24.04.5.1.AB12cd")>
    <InlineData("urn:mellelio:tag:alderex-96:0.1.2.03.04.5.1.AB12")>
    <InlineData("urn:mellelio:tag:alderex-96:0.1.2.03.04.5.1.AB12cd.9")>
    <InlineData("")>
    <InlineData(Nothing)>
    Public Sub TryParseTagEncodingUri_FalseOnBadText(Uri As String)
        Dim _Tag As Alderex96 = SampleTag()
        ' _Tag starts as a real tag, so the Null check below proves a failed parse resets the out
        ' argument to Nothing.
        Assert.False(Alderex96.TryParseTagEncodingURI(Uri, _Tag))
        Assert.Null(_Tag)
    End Sub

    <Fact>
    Public Sub DataHexAndUriGoThroughTheFactory()
        Dim _Expected = SampleTag()
        ' The first word is the PC (310A), followed by the remaining digits of SampleHex taken in
        ' four-digit groups.
        Dim _Words As UInt16() = {&H310AUS, &H0US, &H34EUS, &H8DC1US, &H3033US, &H3030US, &H3632US}
        Assert.True(_Expected.Equals(Alderex96.TryConvertTagDataToAlderex96(_Words)))
        Assert.True(_Expected.Equals(Alderex96.TryConvertTagHexToAlderex96(SampleHex)))
        Dim _FromUri = Alderex96.TryConvertRawURItoAlderex96("urn:mellelio:tag:alderex-96:2.3.2.14.35.7.1.030062")
        Assert.True(_Expected.Equals(_FromUri))
        Dim _Encoding As EPCEncoding = Nothing
        Assert.True(EPCEncodingFactory.TryParse(SampleHex, _Encoding))
        Assert.IsType(Of Alderex96)(_Encoding)
    End Sub

    <Fact>
    Public Sub WrongLengthsOrInvalidDataGiveNothing()
        ' Six words without the leading PC word are too short and give Nothing.
        Assert.Null(Alderex96.TryConvertTagDataToAlderex96(New UInt16() {&H34EUS, &H8DC1US, &H3033US, &H3030US, &H3632US, 0US}))
        Assert.Null(Alderex96.TryConvertTagDataToAlderex96(Nothing))
        ' The overload that takes the PC separately also gives Nothing when too few data words
        ' follow it.
        Assert.Null(Alderex96.TryConvertTagDataToAlderex96(&H310AUS, New UInt16() {0US, &H34EUS, &H8DC1US}))
        ' Plant 0 is out of range.
        Assert.Null(Alderex96.TryConvertTagHexToAlderex96("310A 0000004E8DC1303330303632"))
        ' AFI 11 (a reserved filter) is refused.
        Assert.Null(Alderex96.TryConvertTagHexToAlderex96("310B 0000034E8DC1303330303632"))
        ' Pallet id bytes outside the alphanumerics.
        Assert.Null(Alderex96.TryConvertTagHexToAlderex96("310A 0000034E8DC1302D30303632"))
        ' This is SampleHex cut short by two bytes.
        Assert.Null(Alderex96.TryConvertTagHexToAlderex96("310A 0000034E8DC130333030"))
        Assert.Null(Alderex96.TryConvertRawURItoAlderex96("alderex-96:2.3.2.14.35.7.1.030062"))
    End Sub

    <Fact>
    Public Sub IsValidCompareToAndEquals()
        Dim _Tag = SampleTag()
        Assert.True(_Tag.IsValid())
        ' _Later differs from the sample only in time (14:36.0 against 14:35.7), so the ordering
        ' below comes from the time fields.
        Dim _Later = New Alderex96(Alderex96.FilterValues.Pallet, 3, 2, 14, 36, 0, Alderex96.Tag_Type.Pallet_Tube, "030062")
        Assert.True(_Tag.CompareTo(_Later) < 0)
        Assert.True(_Later.CompareTo(_Tag) > 0)
        Assert.Equal(0, _Tag.CompareTo(SampleTag()))
        ' Comparing against something that is not a tag counts the tag as greater instead of
        ' throwing.
        Assert.True(_Tag.CompareTo(CObj("not a tag")) > 0)
        Assert.False(_Tag.Equals(_Later))
    End Sub

    <Fact>
    Public Sub FilterAfiAndGen2PcConversions()
        Assert.Equal(CByte(10), Alderex96.FilterValueToAFI(Alderex96.FilterValues.Pallet))
        Assert.Equal(Alderex96.FilterValues.Pallet, Alderex96.AFIToFilterValue(10))
        ' Shipping_Case produces the same PC, &H3109, that converts back to Grouping, so
        ' FilterValueToGen2PC followed by Gen2PCToFilterValue does not always return the starting
        ' value.
        Assert.Equal(&H3109US, Alderex96.FilterValueToGen2PC(Alderex96.FilterValues.Shipping_Case))
        Assert.Equal(Alderex96.FilterValues.Grouping, Alderex96.Gen2PCToFilterValue(&H3109US))
        Assert.True(Alderex96.IsValidGen2PC(&H3108US))
        ' Five words, or the toggle bit clear, is not an Alderex-96 PC.
        Assert.False(Alderex96.IsValidGen2PC(&H2908US))
        Assert.False(Alderex96.IsValidGen2PC(&H3008US))
    End Sub

    <Fact>
    Public Sub FilterValueChecksItsRange()
        Dim _Tag = SampleTag()
        _Tag.FilterValue = Alderex96.FilterValues.SingleItem
        ' Setting FilterValue rewrites ProtocolControl as well; SingleItem gives &H3108, the same
        ' PC that IsValidGen2PC accepts above.
        Assert.Equal(&H3108US, _Tag.ProtocolControl)
        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() _Tag.FilterValue = CType(9, Alderex96.FilterValues))
    End Sub

End Class
