Imports RenleTro.Alderex.Core
Imports RenroVo.Alderex.TagStructure

''' <summary>
''' Starts a CoreClientControl against the end point "netTcp_CoreMain", logs a read, upserts a
''' shipping record and a fork truck, reads them back and prints every reply and notice.
''' </summary>
Module Program

    Sub Main(args As String())
        Alderex96Factory.Register()
        AddHandler CoreCallbackHandler.RFIDTagReadEvent, Sub(Info) Console.WriteLine("Notice: tag read {0} at {1}", Info.EPCData, Info.StationName)
        AddHandler CoreCallbackHandler.ShippingChangedEvent, Sub(Ship) Console.WriteLine("Notice: shipping changed: {0}", Ship)

        Dim _Connected As New Threading.ManualResetEvent(False)
        Dim _Core As New CoreClientControl("netTcp_CoreMain", If(args.Length > 0, args(0), "EXAMPLE-STATION"))
        AddHandler _Core.ConnectionStatusChanged, Sub(Sender, IsConnected)
                                                      Console.WriteLine("Connected: {0}", IsConnected)
                                                      If IsConnected Then _Connected.Set()
                                                  End Sub
        AddHandler _Core.AuthenticationChanged, Sub(Sender, Auth) Console.WriteLine("Login: {0}", Auth)
        _Core.Start()

        ' Queued at once: sent when connected, kept in the local store until then.
        Dim _Tag As New Alderex96(Alderex96.FilterValues.Pallet, 1, 1, 12, 30, 0, Alderex96.Tag_Type.Pallet_Tube, "30062")
        Dim _Obs As New Observation() With {.EPCData = _Tag.GetHexStringFull(), .StationName = "Example", .ObservationTime = Now}
        _Obs.SetObsType("READ")
        Console.WriteLine("LogObservation queued: {0}", _Core.LogObservation(_Obs))

        If Not _Connected.WaitOne(60000) Then
            Console.WriteLine("No connection to Core")
            _Core.ShutdownWithWait(5000)
            Return
        End If
        Console.WriteLine("Version: {0}", _Core.GetVersion())

        Dim _Reply As CoreResponse = Nothing
        Dim _Ship As New Shipping("D7", "Dock", "PAL001", "LOADED", "OPEN", Now, False, True, Now, "D7")
        _Core.Shipping_Upsert(_Ship, _Reply)
        Console.WriteLine("Shipping_Upsert: {0}", _Reply)
        Dim _Load As TrailerLoadResponse = Nothing
        _Core.Shipping_GetByDoor("D7", _Load)
        Dim _Item As Shipping = Nothing
        _Load.Load.GetTrailerItemByRFIDUID("PAL001", _Item)
        Console.WriteLine("Shipping_GetByDoor: {0} item(s); PAL001: {1}", _Load.Load.TrailerItems.Count, _Item)
        Dim _ByPallet As Shipping = Nothing
        _Core.Shipping_GetByPallet("PAL001", _ByPallet)
        Console.WriteLine("Shipping_GetByPallet: {0}", _ByPallet)

        Dim _Truck As New ForkTruck("FT-1", "Fork truck 1", 1, 1, 62, "ACTIVE", Now, _Tag.GetHexStringFull(), "", Now)
        _Core.ForkTruck_Upsert(_Truck, _Reply)
        Console.WriteLine("ForkTruck_Upsert: {0}", _Reply)
        Dim _Trucks As ForkTruckList = Nothing
        _Core.ForkTruck_GetAll(_Trucks)
        For Each _T In _Trucks.TruckList
            Console.WriteLine("ForkTruck_GetAll: {0} {1} {2}", _T.ForkTruckId, _T.Description, _T.TagAsString)
        Next

        Threading.Thread.Sleep(2000)
        ' Under Mono, closing the duplex channel waits out its close timeout, so this does not
        ' wait for the worker to finish.
        _Core.Shutdown()
        Console.WriteLine("Shut down")
    End Sub

End Module
