Imports System.ServiceModel

''' <summary>
''' The Core middleware service: every call but GetVersion, Subscribe and Unsubscribe takes the
''' AuthToken that AuthenticateStation gave. Notices come back on ICoreServiceEvents.
''' </summary>
<ServiceContract(SessionMode:=SessionMode.Required, CallbackContract:=GetType(ICoreServiceEvents))>
Public Interface ICoreService
    ''' <summary>
    ''' SessionMode.Required runs every call in a session, which lets the service tie a subscription
    ''' to the calling session's callback channel. That channel needs a duplex binding.
    ''' </summary>
    <OperationContract()> Sub Subscribe()
    <OperationContract()> Sub Unsubscribe()
    <OperationContract()> Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse
    <OperationContract()> Function GetVersion() As String
    ''' <summary>
    ''' Returns nothing, so the station gets no word of whether its token was known.
    ''' </summary>
    <OperationContract()> Sub StationLogOff(AuthToken As String)
    <OperationContract()> Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse
    <OperationContract()> Function GetStationActivity(AuthToken As String, Station As String) As RFIDTagReadInfoResponse
    <OperationContract()> Function GetAntennaMaster(AuthToken As String, Antenna As Integer) As AntennaMaster
    <OperationContract()> Function LogObservation(AuthToken As String, Obs As Observation) As CoreResponse
    <OperationContract()> Function LogObservation_Shipping(AuthToken As String, Obs As Observation) As CoreResponse
    <OperationContract()> Function Shipping_Upsert(AuthToken As String, ShipRec As Shipping) As CoreResponse
    <OperationContract()> Function Shipping_Delete(AuthToken As String, ShipRec As Shipping) As CoreResponse
    <OperationContract()> Function GetShipping_ByDoor(AuthToken As String, Door As String) As TrailerLoadResponse
    <OperationContract()> Function GetShipping_ByDoorPallet(AuthToken As String, Door As String, Pallet As String) As Shipping
    <OperationContract()> Function GetShipping_ByPallet(AuthToken As String, Pallet As String) As Shipping
    <OperationContract()> Function ForkTruck_Upsert(AuthToken As String, _ForkTruck As ForkTruck) As CoreResponse
    <OperationContract()> Function ForkTruck_Delete(AuthToken As String, _ForkTruckId As String) As CoreResponse
    <OperationContract()> Function ForkTruck_GetById(AuthToken As String, _ForkTruckId As String) As ForkTruck
    <OperationContract()> Function ForkTruck_GetAll(AuthToken As String) As ForkTruckList
    <OperationContract()> Function AlderexForkTrucks_GetAll(AuthToken As String, showNulls As Boolean) As ForkTruckShawsList
End Interface

''' <summary>
''' The notices the service sends to subscribed stations.
''' </summary>
Public Interface ICoreServiceEvents
    ''' <summary>
    ''' One-way: the service does not wait for the station to handle a notice and gets no reply or
    ''' fault from the station's handler.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub RFIDTagRead(RFIDTagRead_Info As RFIDTagReadInfo)
    <OperationContract(IsOneWay:=True)> Sub ShippingChanged(NewLoadStatus As Shipping)
End Interface

''' <summary>
''' Same signatures as the two callback operations, so a callback implementation can pass each
''' notice on to handlers of these types.
''' </summary>
Public Delegate Sub RFIDTagReadDelegate(RFIDTagRead_Info As RFIDTagReadInfo)
Public Delegate Sub ShippingChangedDelegate(NewLoadStatus As Shipping)
