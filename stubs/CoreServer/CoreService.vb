' Stand-in for the Core middleware server (the real one cannot be had): keeps stations, reads,
' shipping records and fork trucks in memory and sends the notices to subscribed stations.
Imports System.ServiceModel
Imports RenleTro.Alderex.Core

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class CoreService
    Implements ICoreService

    Private ReadOnly mLock As New Object
    Private ReadOnly mTokens As New Dictionary(Of String, String)
    Private ReadOnly mSubscribers As New Dictionary(Of String, ICoreServiceEvents)
    Private ReadOnly mStatus As New Dictionary(Of String, StationStatus)
    Private ReadOnly mReads As New List(Of RFIDTagReadInfo)
    Private ReadOnly mShipping As New List(Of Shipping)
    Private ReadOnly mForkTrucks As New Dictionary(Of String, ForkTruck)
    Private ReadOnly mAntennas As List(Of AntennaMaster)

    Public Sub New(Antennas As List(Of AntennaMaster))
        mAntennas = Antennas
    End Sub

    ''' <summary>
    ''' Hosts the service over net.tcp, security None, at Address.
    ''' </summary>
    Public Shared Function Open(Service As CoreService, Address As String) As ServiceHost
        Dim _Host As New ServiceHost(Service)
        Dim _Binding As New NetTcpBinding(SecurityMode.None) With {.CloseTimeout = TimeSpan.FromSeconds(2)}
        _Host.AddServiceEndpoint(GetType(ICoreService), _Binding, Address)
        _Host.Open()
        Return _Host
    End Function

    ''' <summary>
    ''' Reads antenna records written as AntennaMaster.ToString writes them, ";" between records.
    ''' </summary>
    Public Shared Function ParseAntennas(Text As String) As List(Of AntennaMaster)
        Dim _List As New List(Of AntennaMaster)
        For Each _Record In If(Text, "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim f() As String = _Record.Split(","c)
            _List.Add(New AntennaMaster() With {.StationName = f(0), .PortalName = f(1), .AntennaID = CInt(f(2)),
                      .RFIDAntenna = CInt(f(3)), .TxPower = CDbl(f(4)), .RxSensitivity = CInt(f(5)),
                      .Enabled = CBool(f(6)), .TagMgrTimeOut = CInt(f(7)), .TagMgrDupTime = CInt(f(8))})
        Next
        Return _List
    End Function

    ''' <summary>
    ''' The reads received so far, oldest first.
    ''' </summary>
    Public Function Reads() As List(Of RFIDTagReadInfo)
        SyncLock mLock
            Return mReads.ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' The last status the station with this activation key sent, if any.
    ''' </summary>
    Public Function StatusOf(ActivationKey As String) As StationStatus?
        SyncLock mLock
            If mStatus.ContainsKey(ActivationKey) Then Return mStatus(ActivationKey)
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Forgets every token, as the server does when its sessions expire.
    ''' </summary>
    Public Sub ExpireTokens()
        SyncLock mLock
            mTokens.Clear()
        End SyncLock
    End Sub

    Private Function IsAuthorized(AuthToken As String) As Boolean
        SyncLock mLock
            Return AuthToken IsNot Nothing AndAlso mTokens.ContainsKey(AuthToken)
        End SyncLock
    End Function

    Private Shared Function NotAuthorized(Of T As {CoreMessage, New})() As T
        Return New T() With {.ErrCode = ErrorCode.NotAuthorized, .ErrMsg = "Unknown token"}
    End Function

    Private Sub Notify(Send As Action(Of ICoreServiceEvents))
        Dim _Subscribers As KeyValuePair(Of String, ICoreServiceEvents)()
        SyncLock mLock
            _Subscribers = mSubscribers.ToArray()
        End SyncLock
        For Each _Subscriber In _Subscribers
            Try
                Send(_Subscriber.Value)
            Catch ex As Exception
                SyncLock mLock
                    mSubscribers.Remove(_Subscriber.Key)
                End SyncLock
            End Try
        Next
    End Sub

    Public Sub Subscribe() Implements ICoreService.Subscribe
        Dim _Context = OperationContext.Current
        SyncLock mLock
            mSubscribers(_Context.SessionId) = _Context.GetCallbackChannel(Of ICoreServiceEvents)()
        End SyncLock
    End Sub

    Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
        SyncLock mLock
            mSubscribers.Remove(OperationContext.Current.SessionId)
        End SyncLock
    End Sub

    Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        If String.IsNullOrEmpty(ActivationKey) Then
            Return New CoreAuthResponse(ErrorCode.InvalidActivationKey, "No activation key")
        End If
        Dim _Token As String = Guid.NewGuid().ToString("N")
        SyncLock mLock
            mTokens(_Token) = ActivationKey
        End SyncLock
        Console.WriteLine("Station logged in: key {0}", ActivationKey)
        Return New CoreAuthResponse(_Token, mAntennas)
    End Function

    Public Function GetVersion() As String Implements ICoreService.GetVersion
        Return "Core stand-in " & GetType(CoreService).Assembly.GetName().Version.ToString()
    End Function

    Public Sub StationLogOff(AuthToken As String) Implements ICoreService.StationLogOff
        SyncLock mLock
            If AuthToken IsNot Nothing Then mTokens.Remove(AuthToken)
        End SyncLock
    End Sub

    Public Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        SyncLock mLock
            mStatus(mTokens(AuthToken)) = Status
        End SyncLock
        Return New CoreResponse()
    End Function

    Public Function GetStationActivity(AuthToken As String, Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of RFIDTagReadInfoResponse)()
        SyncLock mLock
            Return New RFIDTagReadInfoResponse(mReads.Where(Function(r) r.StationName = Station).ToList())
        End SyncLock
    End Function

    Public Function GetAntennaMaster(AuthToken As String, Antenna As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of AntennaMaster)()
        Dim _Found = mAntennas.FirstOrDefault(Function(a) a.AntennaID = Antenna)
        Return If(_Found, New AntennaMaster(ErrorCode.DatabaseError, "No antenna " & Antenna))
    End Function

    Private Function KeepRead(AuthToken As String, Obs As Observation) As CoreResponse
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        Dim _Read As New RFIDTagReadInfo() With {.EPCData = Obs.EPCData, .StationName = Obs.StationName}
        SyncLock mLock
            mReads.Add(_Read)
        End SyncLock
        Console.WriteLine("Read from {0}: {1}", Obs.StationName, Obs.EPCData)
        Notify(Sub(s) s.RFIDTagRead(_Read))
        Return New CoreResponse()
    End Function

    Public Function LogObservation(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreService.LogObservation
        Return KeepRead(AuthToken, Obs)
    End Function

    Public Function LogObservation_Shipping(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreService.LogObservation_Shipping
        Return KeepRead(AuthToken, Obs)
    End Function

    Private Function FindShipping(Door As String, Pallet As String) As Shipping
        Return mShipping.FirstOrDefault(Function(s) (Door Is Nothing OrElse s.DoorNumber = Door) AndAlso s.PalletId = Pallet)
    End Function

    Public Function Shipping_Upsert(AuthToken As String, ShipRec As Shipping) As CoreResponse Implements ICoreService.Shipping_Upsert
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        SyncLock mLock
            mShipping.Remove(FindShipping(ShipRec.DoorNumber, ShipRec.PalletId))
            mShipping.Add(ShipRec)
        End SyncLock
        Notify(Sub(s) s.ShippingChanged(ShipRec))
        Return New CoreResponse()
    End Function

    Public Function Shipping_Delete(AuthToken As String, ShipRec As Shipping) As CoreResponse Implements ICoreService.Shipping_Delete
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        SyncLock mLock
            If Not mShipping.Remove(FindShipping(ShipRec.DoorNumber, ShipRec.PalletId)) Then
                Return New CoreResponse(ErrorCode.DatabaseError, "No such shipping record")
            End If
        End SyncLock
        Notify(Sub(s) s.ShippingChanged(ShipRec))
        Return New CoreResponse()
    End Function

    Public Function GetShipping_ByDoor(AuthToken As String, Door As String) As TrailerLoadResponse Implements ICoreService.GetShipping_ByDoor
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of TrailerLoadResponse)()
        Dim _Reply As New TrailerLoadResponse(Door)
        SyncLock mLock
            _Reply.Load.TrailerItems.AddRange(mShipping.Where(Function(s) s.DoorNumber = Door))
        End SyncLock
        Return _Reply
    End Function

    Private Function ShippingReply(Door As String, Pallet As String) As Shipping
        SyncLock mLock
            Return If(FindShipping(Door, Pallet), New Shipping(ErrorCode.DatabaseError, "No shipping record for pallet " & Pallet))
        End SyncLock
    End Function

    Public Function GetShipping_ByDoorPallet(AuthToken As String, Door As String, Pallet As String) As Shipping Implements ICoreService.GetShipping_ByDoorPallet
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of Shipping)()
        Return ShippingReply(Door, Pallet)
    End Function

    Public Function GetShipping_ByPallet(AuthToken As String, Pallet As String) As Shipping Implements ICoreService.GetShipping_ByPallet
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of Shipping)()
        Return ShippingReply(Nothing, Pallet)
    End Function

    Public Function ForkTruck_Upsert(AuthToken As String, _ForkTruck As ForkTruck) As CoreResponse Implements ICoreService.ForkTruck_Upsert
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        SyncLock mLock
            mForkTrucks(_ForkTruck.ForkTruckId) = _ForkTruck
        End SyncLock
        Return New CoreResponse()
    End Function

    Public Function ForkTruck_Delete(AuthToken As String, _ForkTruckId As String) As CoreResponse Implements ICoreService.ForkTruck_Delete
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of CoreResponse)()
        SyncLock mLock
            If Not mForkTrucks.Remove(_ForkTruckId) Then Return New CoreResponse(ErrorCode.DatabaseError, "No fork truck " & _ForkTruckId)
        End SyncLock
        Return New CoreResponse()
    End Function

    Public Function ForkTruck_GetById(AuthToken As String, _ForkTruckId As String) As ForkTruck Implements ICoreService.ForkTruck_GetById
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of ForkTruck)()
        SyncLock mLock
            Dim _Truck As ForkTruck = Nothing
            If mForkTrucks.TryGetValue(_ForkTruckId, _Truck) Then Return _Truck
        End SyncLock
        Return New ForkTruck(ErrorCode.DatabaseError, "No fork truck " & _ForkTruckId)
    End Function

    Public Function ForkTruck_GetAll(AuthToken As String) As ForkTruckList Implements ICoreService.ForkTruck_GetAll
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of ForkTruckList)()
        SyncLock mLock
            Return New ForkTruckList(mForkTrucks.Values.ToList())
        End SyncLock
    End Function

    Public Function AlderexForkTrucks_GetAll(AuthToken As String, showNulls As Boolean) As ForkTruckShawsList Implements ICoreService.AlderexForkTrucks_GetAll
        If Not IsAuthorized(AuthToken) Then Return NotAuthorized(Of ForkTruckShawsList)()
        SyncLock mLock
            Return New ForkTruckShawsList(mForkTrucks.Values.
                Where(Function(t) showNulls OrElse Not String.IsNullOrEmpty(t.RFIDEPC)).
                Select(Function(t) New ForkTruckShaws(t.ForkTruckId, t.RFIDEPC)).ToList())
        End SyncLock
    End Function

End Class
