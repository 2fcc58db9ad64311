Imports CoreServer
Imports System.ServiceModel
Imports RenleTro.Alderex.Core
Imports RenroVo.Alderex.TagStructure
Imports Xunit

<Collection("Core")>
Public Class CoreTests
    Implements IDisposable

    Private ReadOnly mFixture As CoreFixture
    ''' <summary>
    ''' Holds each control this test started, so Dispose can stop them. xUnit builds a new CoreTests
    ''' for every test, so the list never outlives one test.
    ''' </summary>
    Private ReadOnly mControls As New List(Of CoreClientControl)

    Public Sub New(Fixture As CoreFixture)
        mFixture = Fixture
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test, including failed ones, so controls left running by a
    ''' failing assertion are still shut down.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing a duplex channel under Mono waits out its close timeout, so nothing waits here.
        For Each _Control In mControls
            _Control.Shutdown()
        Next
    End Sub

    ''' <summary>
    ''' Builds the key under which the tests expect the service to record a station: the Base64 of
    ''' the serial's UTF-8 bytes. For example, "AB" (bytes 41 42) gives "QUI=". StatusOf and
    ''' AuthenticateStation are called with this value.
    ''' </summary>
    Private Shared Function Key(Serial As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Serial))
    End Function

    ''' <summary>
    ''' Returns "SN" plus the first 10 hex digits of a new GUID, 12 characters in all. The value is
    ''' unique per call, so data one test leaves in the shared service cannot match another test's
    ''' filters.
    ''' </summary>
    Private Shared Function NewSerial() As String
        Return "SN" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>
    ''' Adds the control to mControls before Start, so Dispose still shuts it down if Start or a
    ''' later assertion throws.
    ''' </summary>
    Private Function StartControl(EndPointName As String, Serial As String) As CoreClientControl
        Dim _Control As New CoreClientControl(EndPointName, Serial)
        mControls.Add(_Control)
        _Control.Start()
        Return _Control
    End Function

    ''' <summary>
    ''' The "netTcp_CoreMain" endpoint is the one expected to reach the fixture's host. The
    ''' assertion fails the test if no connection comes within WaitFor's default 30 seconds.
    ''' </summary>
    Private Function Connected(Optional Serial As String = Nothing) As CoreClientControl
        Dim _Control = StartControl("netTcp_CoreMain", If(Serial, NewSerial()))
        Assert.True(CoreFixture.WaitFor(Function() _Control.IsConnected), "no connection to the Core stand-in")
        Return _Control
    End Function

    ''' <summary>
    ''' Only Station and Minute vary. Two calls with the same Minute therefore give the same
    ''' EPCData, the PC word and EPC words in hex, even though ObservationTime differs. Tests rely
    ''' on this to compare expected and received reads by value.
    ''' </summary>
    Private Shared Function Read(Station As String, Optional Minute As UInt16 = 0) As Observation
        Dim _Tag As New Alderex96(Alderex96.FilterValues.Pallet, 1, 1, 12, Minute, 0, Alderex96.Tag_Type.Pallet, "30062")
        Return New Observation() With {.EPCData = _Tag.GetHexStringFull(), .StationName = Station, .ObservationTime = Now}
    End Function

    ''' <summary>
    ''' Keeps the order in which the service's Reads lists them, which the ordering test compares
    ''' against.
    ''' </summary>
    Private Function ReadsAt(Station As String) As List(Of String)
        Return mFixture.Service.Reads().Where(Function(r) r.StationName = Station).Select(Function(r) r.EPCData).ToList()
    End Function

    ''' <summary>
    ''' The handlers and the station status are set before Start, so the first connection, the login
    ''' reply and the status sent after login are all seen.
    ''' </summary>
    <Fact>
    Public Sub StartLogsInSubscribesAndSendsStatus()
        Dim _Serial = NewSerial()
        Dim _Control As New CoreClientControl("netTcp_CoreMain", _Serial)
        mControls.Add(_Control)
        Dim _Connections As New Concurrent.ConcurrentQueue(Of Boolean)
        Dim _Auth As CoreAuthResponse = Nothing
        AddHandler _Control.ConnectionStatusChanged, Sub(s, IsConnected) _Connections.Enqueue(IsConnected)
        AddHandler _Control.AuthenticationChanged, Sub(s, Auth) _Auth = Auth
        _Control.SetStationStatus(True, True)
        _Control.Start()

        Assert.True(CoreFixture.WaitFor(Function() _Connections.Contains(True)))
        ' _Auth is read as soon as a connected event has been seen. The test therefore expects
        ' AuthenticationChanged to be raised before ConnectionStatusChanged(True); otherwise _Auth
        ' is Nothing here.
        Assert.False(_Auth.IsError)
        ' The antenna arrives as a copy made from the service's data, so it is compared by its
        ' text form and not by reference.
        Assert.Equal(mFixture.Antenna.ToString(), _Auth.AntennaList.Single().ToString())
        Assert.True(CoreFixture.WaitFor(Function() mFixture.Service.StatusOf(Key(_Serial)).HasValue))
        Assert.True(mFixture.Service.StatusOf(Key(_Serial)).Value.IsRunning)
    End Sub

    <Fact>
    Public Sub RefusedKeyIsNotRetriedAtOnce()
        ' The test expects a control with an empty serial to be refused with InvalidActivationKey.
        Dim _Control = StartControl("netTcp_CoreMain", "")
        Dim _Connected As Boolean = False
        ' Latches: once any True arrives, _Connected stays True, so a brief connection during the
        ' wait below is not lost.
        AddHandler _Control.ConnectionStatusChanged, Sub(s, IsConnected) _Connected = _Connected OrElse IsConnected
        Assert.True(CoreFixture.WaitFor(Function() _Control.LastErrorCode = ErrorCode.InvalidActivationKey))
        ' The six-second window in which a quick retry would have connected or replaced the error
        ' code. Both assertions after it check that neither happened.
        Threading.Thread.Sleep(6000)
        Assert.False(_Connected)
        Assert.Equal(ErrorCode.InvalidActivationKey, _Control.LastErrorCode)
    End Sub

    <Fact>
    Public Sub FailedLoginIsRetriedAndRestartSwitchesAddressAndSerial()
        ' Nothing answers at the "netTcp_Nowhere" endpoint, so login is expected to fail with
        ' NoResponse.
        Dim _Control = StartControl("netTcp_Nowhere", NewSerial())
        Assert.True(CoreFixture.WaitFor(Function() _Control.LastErrorCode = ErrorCode.NoResponse))
        Assert.False(_Control.IsConnected)
        Dim _Serial = NewSerial()
        ' Restart keeps the endpoint name but takes the fixture's address and a new serial. The
        ' status showing up under the new serial's key proves both were used.
        _Control.Restart("netTcp_Nowhere", CoreFixture.Address, _Serial)
        Assert.True(CoreFixture.WaitFor(Function() _Control.IsConnected))
        Assert.True(CoreFixture.WaitFor(Function() mFixture.Service.StatusOf(Key(_Serial)).HasValue))
    End Sub

    <Fact>
    Public Sub ObservationsAreSentWhileConnected()
        Dim _Station = NewSerial()
        Dim _Control = Connected()
        ' Both calls are asserted True before anything reaches the service, and the count is then
        ' awaited, so the reads are expected to be queued and sent afterwards.
        Assert.True(_Control.LogObservation(Read(_Station)))
        Assert.True(_Control.LogObservation_Shipping(Read(_Station, 1)))
        Assert.True(CoreFixture.WaitFor(Function() ReadsAt(_Station).Count = 2))
        Dim _Reply As CoreResponse = Nothing
        Assert.True(_Control.LogDeactivate(Read(_Station, 2), _Reply))
        ' No wait here: LogDeactivate is expected to have delivered its read by the time it
        ' returns, unlike the two queued calls above.
        Assert.Equal(3, ReadsAt(_Station).Count)
    End Sub

    <Fact>
    Public Sub ReadsLoggedOfflineAreStoredAndSentInOrderAfterARestart()
        Dim _Station = NewSerial()
        Dim _Offline = StartControl("netTcp_Nowhere", NewSerial())
        ' Opens the same folder the control is expected to use under its common application data
        ' path. This lets the test see the offline reads land on disk.
        Dim _Store As New TagObservationStore(IO.Path.Combine(CoreClientControl.GetCommonAppDataPath(), "db"))
        For m As UInt16 = 1 To 3
            Assert.True(_Offline.LogObservation(Read(_Station, m)))
        Next
        Assert.True(CoreFixture.WaitFor(Function() Not _Store.IsEmpty()))
        ' A shipping read still queued at shutdown goes to the store as well.
        Assert.True(_Offline.LogObservation_Shipping(Read(_Station, 4)))
        ' The shipping read is still queued at this point. The half-second pause gives shutdown
        ' time to write it to the store, and the empty check confirms nothing reached the service.
        _Offline.Shutdown()
        Threading.Thread.Sleep(500)
        Assert.Empty(ReadsAt(_Station))

        ' A different control with a new serial sends the reads. They are therefore expected to
        ' come from the shared store folder, not from the offline control's memory. They must
        ' arrive in the order logged, with the shipping read last.
        Connected()
        Assert.True(CoreFixture.WaitFor(Function() ReadsAt(_Station).Count = 4))
        Assert.Equal({Read(_Station, 1), Read(_Station, 2), Read(_Station, 3), Read(_Station, 4)}.Select(Function(o) o.EPCData),
                     ReadsAt(_Station))
    End Sub

    <Fact>
    Public Sub StoreKeepsReadsInOrderAcrossInstances()
        Dim _Folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' A fresh temporary folder, so this store starts empty and no other test's data can reach
        ' it.
        Dim _Store As New TagObservationStore(_Folder)
        _Store.EnqueueObservationToDatabaseQueue(Read("A", 1))
        _Store.EnqueueObservationToDatabaseQueue(Read("A", 2))
        ' Only the ordinary queue was filled, so the shipping queue is expected to stay empty: the
        ' two queues are kept apart.
        Assert.True(_Store.IsEmpty_Shipping())
        ' Leaves a half-written ".tmp" file in the store's Observations folder. The reopened store
        ' must not read it as a record, or the peeks below would find a third read.
        IO.File.WriteAllText(IO.Path.Combine(_Folder, "Observations", "0000000003.xml.tmp"), "<partial")

        Dim _Reopened As New TagObservationStore(_Folder)
        ' The test expects ClearResultsDb to leave the observation queue as it was, since both
        ' reads are still found afterwards.
        _Reopened.ClearResultsDb()
        Dim _Id As Integer, _Obs As Observation = Nothing
        ' Peek does not remove the record; the read leaves the queue only when
        ' DeleteBufferFromDatabaseQueue is called with the Id it returned.
        Assert.True(_Reopened.PeekBufferFromDatabaseQueue(_Id, _Obs))
        Assert.Equal(Read("A", 1).EPCData, _Obs.EPCData)
        _Reopened.DeleteBufferFromDatabaseQueue(_Id)
        Assert.True(_Reopened.PeekBufferFromDatabaseQueue(_Id, _Obs))
        Assert.Equal(Read("A", 2).EPCData, _Obs.EPCData)
        _Reopened.DeleteBufferFromDatabaseQueue(_Id)
        Assert.True(_Reopened.IsEmpty())
        Assert.False(_Reopened.PeekBufferFromDatabaseQueue(_Id, _Obs))
        ' Runs only if every assertion passed; a failing run leaves its temporary folder behind.
        IO.Directory.Delete(_Folder, True)
    End Sub

    <Fact>
    Public Sub ShippingRecords()
        Dim _Control = Connected()
        Dim _Door = NewSerial()
        Dim _Reply As CoreResponse = Nothing
        ' The door number is new, so GetByDoor below returns just these two records. The third
        ' argument is the pallet the later lookups search by.
        Assert.True(_Control.Shipping_Upsert(New Shipping(_Door, "Dock", "PAL1", "LOADED", "OPEN", Now, False, True, Now, _Door), _Reply))
        Assert.True(_Control.Shipping_Upsert(New Shipping(_Door, "Dock", "PAL2", "LOADED", "OPEN", Now, False, True, Now, _Door), _Reply))

        Dim _Load As TrailerLoadResponse = Nothing
        Assert.True(_Control.Shipping_GetByDoor(_Door, _Load))
        Dim _Item As Shipping = Nothing
        Assert.True(_Load.Load.GetTrailerItemByRFIDUID("PAL2", _Item))
        Assert.Equal("LOADED", _Item.StatusGlxyTrack)
        ' A failed lookup is expected to both return False and set the out value to Nothing.
        Assert.False(_Load.Load.GetTrailerItemByRFIDUID("PAL9", _Item))
        Assert.Null(_Item)

        Dim _Ship As Shipping = Nothing
        Assert.True(_Control.Shipping_GetByDoorPallet(_Door, "PAL1", _Ship))
        Assert.Equal("PAL1", _Ship.PalletId)
        Assert.True(_Control.Shipping_Delete(_Ship, _Reply))
        ' After the delete, the lookup returns False but still fills _Ship with an object marked
        ' IsError, not Nothing.
        Assert.False(_Control.Shipping_GetByPallet("PAL1", _Ship))
        Assert.True(_Ship.IsError)
        ' An unknown door is not an error: the call succeeds with an empty item list.
        Assert.True(_Control.Shipping_GetByDoor(NewSerial(), _Load))
        Assert.Empty(_Load.Load.TrailerItems)
    End Sub

    <Fact>
    Public Sub ForkTrucks()
        Dim _Control = Connected()
        Dim _Id = NewSerial(), _Bare = NewSerial()
        Dim _Epc = Read("x").EPCData
        Dim _Reply As CoreResponse = Nothing
        Assert.True(_Control.ForkTruck_Upsert(New ForkTruck(_Id, "Truck", 1, 1, 62, "ACTIVE", Now, _Epc, "", Now), _Reply))
        Assert.True(_Control.ForkTruck_Upsert(New ForkTruck(_Bare, "No tag", 1, 1, 62, "ACTIVE", Now, "", "", Now), _Reply))

        Dim _Truck As ForkTruck = Nothing
        Assert.True(_Control.ForkTruck_GetById(_Id, _Truck))
        Assert.Equal("Truck", _Truck.Description)
        ' The stored EPC text is expected to be parsed into an Alderex96. This needs the
        ' sub-factory that CoreFixture's constructor registers.
        Assert.IsType(Of Alderex96)(_Truck.TagEPCEncoding)
        Dim _All As ForkTruckList = Nothing
        Assert.True(_Control.ForkTruck_GetAll(_All))
        Assert.Contains(_All.TruckList, Function(t) t.ForkTruckId = _Bare)

        Dim _Shaws As ForkTruckShawsList = Nothing
        ' With False, trucks without a tag EPC, such as _Bare, are left out of the list; with True
        ' they are included.
        Assert.True(_Control.AlderexForkTrucks_GetAll(False, _Shaws))
        Assert.Contains(_Shaws.TruckShawsList, Function(s) s.CartName = _Id AndAlso s.RFIDTagIdentity = _Epc)
        Assert.DoesNotContain(_Shaws.TruckShawsList, Function(s) s.CartName = _Bare)
        Assert.True(_Control.AlderexForkTrucks_GetAll(True, _Shaws))
        Assert.Contains(_Shaws.TruckShawsList, Function(s) s.CartName = _Bare)

        Assert.True(_Control.ForkTruck_Delete(_Id, _Reply))
        Assert.False(_Control.ForkTruck_GetById(_Id, _Truck))
        ' Deleting a truck that no longer exists fails with DatabaseError, and LastErrorCode keeps
        ' that code.
        Assert.False(_Control.ForkTruck_Delete(_Id, _Reply))
        Assert.Equal(ErrorCode.DatabaseError, _Control.LastErrorCode)
    End Sub

    <Fact>
    Public Sub VersionAndStationStatus()
        Dim _Serial = NewSerial()
        Dim _Control = Connected(_Serial)
        Assert.StartsWith("Core stand-in", _Control.GetVersion())
        ' The first argument is expected to set IsEnabled and the second IsRunning; compare the
        ' test above, where True, True gives IsRunning.
        _Control.SetStationStatus(True, False)
        Assert.True(CoreFixture.WaitFor(Function() mFixture.Service.StatusOf(Key(_Serial)) IsNot Nothing AndAlso
                                               mFixture.Service.StatusOf(Key(_Serial)).Value.IsEnabled AndAlso
                                               Not mFixture.Service.StatusOf(Key(_Serial)).Value.IsRunning))
    End Sub

    <Fact>
    Public Sub EveryCallAnswersNotConnectedWhileNotConnected()
        ' The control is never started, so it has never connected.
        Dim _Control As New CoreClientControl("netTcp_CoreMain", NewSerial())
        Assert.Equal("NOT CONNECTED", _Control.GetVersion())
        Dim _Reply As CoreResponse = Nothing
        Dim _Ship As Shipping = Nothing
        Dim _Load As TrailerLoadResponse = Nothing
        Dim _Truck As ForkTruck = Nothing
        Dim _All As ForkTruckList = Nothing
        Dim _Shaws As ForkTruckShawsList = Nothing
        Dim _Results As New List(Of Tuple(Of Boolean, CoreMessage))
        ' VB evaluates arguments left to right, so each call fills the shared out variable before
        ' CType reads it. Each tuple therefore pairs a call's result with its own reply.
        _Results.Add(Tuple.Create(_Control.Shipping_Upsert(New Shipping(), _Reply), CType(_Reply, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.Shipping_Delete(New Shipping(), _Reply), CType(_Reply, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.Shipping_GetByDoor("D1", _Load), CType(_Load, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.Shipping_GetByDoorPallet("D1", "P1", _Ship), CType(_Ship, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.Shipping_GetByPallet("P1", _Ship), CType(_Ship, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.ForkTruck_Upsert(New ForkTruck(), _Reply), CType(_Reply, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.ForkTruck_Delete("F1", _Reply), CType(_Reply, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.ForkTruck_GetById("F1", _Truck), CType(_Truck, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.ForkTruck_GetAll(_All), CType(_All, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.AlderexForkTrucks_GetAll(True, _Shaws), CType(_Shaws, CoreMessage)))
        _Results.Add(Tuple.Create(_Control.LogDeactivate(Read("x"), _Reply), CType(_Reply, CoreMessage)))
        ' Every reply type is expected to derive from CoreMessage and to carry NotAuthorized with
        ' "NOT CONNECTED" when there is no connection.
        For Each _Result In _Results
            Assert.False(_Result.Item1)
            Assert.Equal(ErrorCode.NotAuthorized, _Result.Item2.ErrCode)
            Assert.Equal("NOT CONNECTED", _Result.Item2.ErrMsg)
        Next
        Assert.Equal(ErrorCode.NotAuthorized, _Control.LastErrorCode)
    End Sub

    <Fact>
    Public Sub NotAuthorizedLogsInAgainAndRetries()
        Dim _Control = Connected()
        ' Makes the service reject the tokens it has issued. The next call must log in again and
        ' retry for both calls below to succeed.
        mFixture.Service.ExpireTokens()
        Dim _Reply As CoreResponse = Nothing
        Dim _Door = NewSerial()
        Assert.True(_Control.Shipping_Upsert(New Shipping(_Door, "Dock", "PAL1", "", "", Now, False, False, Now, _Door), _Reply))
        Dim _Ship As Shipping = Nothing
        Assert.True(_Control.Shipping_GetByDoorPallet(_Door, "PAL1", _Ship))
    End Sub

    <Fact>
    Public Sub NoticesRaiseTheHandlersEvents()
        Dim _Station = NewSerial()
        Dim _Reads As New Concurrent.ConcurrentQueue(Of String), _Changes As New Concurrent.ConcurrentQueue(Of String)
        ' The callback events are Shared, so the handlers filter by this test's own station and
        ' door. This keeps notices caused by other tests from being counted.
        Dim _OnRead As RFIDTagReadDelegate = Sub(Info) If Info.StationName = _Station Then _Reads.Enqueue(Info.EPCData)
        Dim _OnShip As ShippingChangedDelegate = Sub(Ship) If Ship.DoorNumber = _Station Then _Changes.Enqueue(Ship.PalletId)
        AddHandler CoreCallbackHandler.RFIDTagReadEvent, _OnRead
        AddHandler CoreCallbackHandler.ShippingChangedEvent, _OnShip
        Try
            Dim _Control = Connected()
            _Control.LogObservation(Read(_Station))
            Dim _Reply As CoreResponse = Nothing
            _Control.Shipping_Upsert(New Shipping(_Station, "Dock", "PAL7", "", "", Now, False, False, Now, _Station), _Reply)
            ' Waits for exactly one notice of each kind; Single below fails if a duplicate
            ' arrived.
            Assert.True(CoreFixture.WaitFor(Function() _Reads.Count = 1 AndAlso _Changes.Count = 1))
            Assert.Equal(Read(_Station).EPCData, _Reads.Single())
            Assert.Equal("PAL7", _Changes.Single())
        Finally
            RemoveHandler CoreCallbackHandler.RFIDTagReadEvent, _OnRead
            RemoveHandler CoreCallbackHandler.ShippingChangedEvent, _OnShip
        End Try
    End Sub

    <Fact>
    Public Sub AntennaMasterAndStationActivity()
        Dim _Station = NewSerial()
        ' Uses the raw client directly, without CoreClientControl's login, so each call passes its
        ' token explicitly.
        Dim _Client As New CoreClient(New InstanceContext(New CoreCallbackHandler()), "netTcp_CoreMain")
        Try
            Assert.Equal(ErrorCode.NotAuthorized, _Client.GetAntennaMaster("no token", 1).ErrCode)
            Dim _Token = _Client.AuthenticateStation(Key(_Station)).AuthToken
            ' The = operator is expected to match the fixture's antenna even though RecId may
            ' differ; CloneToStringAndCompare shows that = ignores RecId.
            Assert.True(_Client.GetAntennaMaster(_Token, 1) = mFixture.Antenna)
            Assert.True(_Client.GetAntennaMaster(_Token, 9).IsError)
            _Client.LogObservation(_Token, Read(_Station))
            ' A read from another station, so the activity query is shown to return only
            ' _Station's read.
            _Client.LogObservation(_Token, Read("elsewhere"))
            Dim _Activity = _Client.GetStationActivity(_Token, _Station)
            Assert.Equal(Read(_Station).EPCData, _Activity.Reads.Single().EPCData)
        Finally
            ' Abort drops the channel without the closing handshake.
            _Client.Abort()
        End Try
    End Sub

    <Fact>
    Public Sub ObservationAndTagTypeCodesRoundTrip()
        Dim _Obs As New Observation()
        ' Each type's text must map back to the same type. A number outside the enum gives
        ' "UNKNOWN", and unknown text gives Unknown.
        For Each _Type As Observation.ObservationType In [Enum].GetValues(GetType(Observation.ObservationType))
            _Obs.SetObsType(Observation.ObservationTypeToString(_Type))
            Assert.Equal(_Type, _Obs.ObsType)
        Next
        Assert.Equal("UNKNOWN", Observation.ObservationTypeToString(CType(99, Observation.ObservationType)))
        _Obs.SetObsType("NONSENSE")
        Assert.Equal(Observation.ObservationType.Unknown, _Obs.ObsType)

        _Obs.SetTagType("MSIN")
        ' The round trip casts through Integer, so the test relies on Observation's tag type and
        ' Alderex96.Tag_Type having the same numbers.
        Assert.Equal("MSIN", Observation.TagTypeToString(CType(CInt(_Obs.TagType), Alderex96.Tag_Type)))
        _Obs.SetTagType("HISTORICL")
        Assert.Equal("HISTORICL", Observation.TagTypeToString(CType(CInt(_Obs.TagType), Alderex96.Tag_Type)))

        Dim _Truck As New ForkTruck()
        For Each _Text In {"Alderex Asus", "Title 62", "SuperTag"}
            _Truck.SetTagType(_Text)
            Assert.Equal(_Text, ForkTruck.TagTypeToString(CType(_Truck.TagType, Alderex96.Tag_Type)))
        Next
    End Sub

    <Fact>
    Public Sub EpcTextIsParsedIntoTagIdAndTagAsString()
        Dim _Obs = Read("S1", 5)
        Assert.IsType(Of Alderex96)(_Obs.TagId)
        ' TagAsString is expected to give the tag URI when the EPC text parses.
        Assert.Equal(_Obs.TagId.GetTagUriString(), _Obs.TagAsString)
        ' A URI carrying the same fields as Read("S1", 5) is expected to parse to the same tag,
        ' giving the same hex text as that read's EPCData.
        Dim _Uri As New Observation() With {.EPCData = "urn:mellelio:tag:alderex-96:2.1.1.12.05.0.2.030062"}
        Assert.Equal(_Obs.EPCData, _Uri.TagId.GetHexStringFull())
        Dim _Bad As New Observation() With {.EPCData = "not a tag"}
        ' Text that does not parse leaves TagId Nothing, while TagAsString falls back to the raw
        ' text.
        Assert.Null(_Bad.TagId)
        Assert.Equal("not a tag", _Bad.TagAsString)
        _Bad.EPCData = ""
        Assert.Null(_Bad.EPCData)
        Dim _Truck As New ForkTruck() With {.RFIDEPC = "bad"}
        Assert.Equal("bad", _Truck.TagAsString)
        ' Setting the encoding is expected to rewrite RFIDEPC as the tag's full hex text.
        _Truck.TagEPCEncoding = _Obs.TagId
        Assert.Equal(_Obs.EPCData, _Truck.RFIDEPC)
        _Truck.RFIDEPC = ""
        Assert.Null(_Truck.RFIDEPC)
    End Sub

    <Fact>
    Public Sub CloneToStringAndCompare()
        Dim _Obs = Read("S1")
        _Obs.RecordId = 42
        _Obs.Antenna = 3
        Dim _Clone = _Obs.Clone()
        ' Clone is expected to reset RecordId to 0 but share the same TagId instance. The ToString
        ' texts still match, so RecordId is not part of ToString.
        Assert.Equal(0, _Clone.RecordId)
        Assert.Equal(_Obs.ToString(), _Clone.ToString())
        Assert.Same(_Obs.TagId, _Clone.TagId)
        ' An empty observation is expected to print as exactly 242 characters, so ToString has a
        ' fixed width.
        Assert.Equal(242, New Observation().ToString().Length)

        Dim _A = mFixture.Antenna
        ' The antenna's text is its fields in order, separated by commas. ParseAntennas reads that
        ' text back.
        Assert.Equal("Dock4,Ingress,1,2,30,-70,True,500,200", _A.ToString())
        Dim _B = CoreService.ParseAntennas(_A.ToString()).Single()
        _B.RecId = 7
        ' Equal although RecId differs, so = ignores RecId; a changed TxPower then makes the two
        ' unequal.
        Assert.True(_A = _B)
        _B.TxPower = 29
        Assert.True(_A <> _B)

        Assert.Equal("Error Code NotAuthorized, Message m", New CoreResponse(ErrorCode.NotAuthorized, "m").ToString())
        Assert.Equal("Error: (InvalidActivationKey) k", New CoreAuthResponse(ErrorCode.InvalidActivationKey, "k").ToString())
        Assert.Equal("Token: t New StationType: ", New CoreAuthResponse("t", Nothing).ToString())
        Assert.StartsWith("DoorNumber: D1, Location: L, PalletId: P", New Shipping("D1", "L", "P", "", "", Now, False, False, Now, "").ToString())
    End Sub

End Class
