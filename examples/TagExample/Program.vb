Imports RenroVo.Alderex.TagStructure

''' <summary>
''' Builds an Alderex-96 tag from its fields, prints its hex string, reads that hex back, then parses
''' each tag URI given on the command line (two samples when none is given).
''' </summary>
Module Program

    Sub Main(args As String())
        Alderex96Factory.Register()

        Dim _Tag As New Alderex96(Alderex96.FilterValues.Pallet, 3, 2, 14, 35, 7, Alderex96.Tag_Type.Pallet_Tube, "30062")
        Dim _Hex As String = _Tag.GetHexStringFull()
        Console.WriteLine("Built tag hex: {0}", _Hex)
        Console.WriteLine("Tag URI:       {0}", _Tag.GetTagUriString())
        PrintFields("Read back from hex", Alderex96.TryConvertTagHexToAlderex96(_Hex))

        Dim _Uris() As String = If(args.Length > 0, args, New String() {
            "urn:mellelio:tag:alderex-96:0.1.2.03.04.5.1.AB12cd",
            "urn:mellelio:tag:alderex-96:0.0.2.03.04.5.1.AB12cd"})
        For Each _Uri As String In _Uris
            Dim _Parsed As Alderex96 = Nothing
            If Alderex96.TryParseTagEncodingURI(_Uri, _Parsed) Then
                PrintFields("Parsed " & _Uri, _Parsed)
            Else
                Console.WriteLine("TryParseTagEncodingURI(""{0}""): False", _Uri)
            End If
        Next
    End Sub

    Private Sub PrintFields(Title As String, Tag As Alderex96)
        Console.WriteLine(Title & ":")
        If Tag Is Nothing Then
            Console.WriteLine("  (no tag)")
            Return
        End If
        Console.WriteLine("  Filter {0}, Plant {1}, Station {2}, Hour {3}, Minute {4}, TenthMin {5}, TagType {6}, PalletId {7}, Hex {8}",
                          Tag.FilterValue, Tag.Plant, Tag.Station, Tag.Hour, Tag.Minute, Tag.TenthMin, Tag.TagType, Tag.PalletId, Tag.GetHexStringFull())
    End Sub

End Module
