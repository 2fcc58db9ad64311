' Wraps a WCF duplex channel to the core service so a station can call each ICoreService operation
' as an ordinary method. Every member forwards its arguments to MyBase.Channel and returns the
' service's reply unchanged, with no local checks or error handling. The InstanceContext given at
' construction holds the object that receives the service's callbacks over the same connection.
' Callers get an AuthToken from AuthenticateStation and pass it into the data operations.
Imports System.ServiceModel

Public Class CoreClient
    Inherits DuplexClientBase(Of ICoreService)
    Implements ICoreService


    ''' <summary>
    ''' Takes binding and address from the application's configuration entry for the ICoreService
    ''' contract.
    ''' </summary>
    Public Sub New(callbackInstance As System.ServiceModel.InstanceContext)
        MyBase.New(callbackInstance)
    End Sub

    Public Sub New(callbackInstance As System.ServiceModel.InstanceContext, endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Reads the binding from the named endpoint configuration but replaces its address with
    ''' remoteAddress, so the same settings can target another server.
    ''' </summary>
    Public Sub New(callbackInstance As System.ServiceModel.InstanceContext, endpointConfigurationName As String, remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(callbackInstance As System.ServiceModel.InstanceContext, endpointConfigurationName As String, remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Builds the channel wholly in code, with no configuration file entry needed.
    ''' </summary>
    Public Sub New(callbackInstance As System.ServiceModel.InstanceContext, binding As System.ServiceModel.Channels.Binding, remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Subscribe and Unsubscribe return nothing, so the service reaches the client afterwards only
    ''' through the callback object supplied at construction.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreService.Subscribe
        MyBase.Channel.Subscribe()
    End Sub

    Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
        MyBase.Channel.Unsubscribe()
    End Sub

    ''' <summary>
    ''' Returns the AuthToken that the data operations expect. A CoreAuthResponse may instead carry
    ''' an error code and message, which its ToString reports when IsError is set.
    ''' </summary>
    Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        Return MyBase.Channel.AuthenticateStation(ActivationKey)
    End Function

    Public Function GetVersion() As String Implements ICoreService.GetVersion
        Return MyBase.Channel.GetVersion
    End Function

    Public Sub StationLogOff(ByVal AuthToken As String) Implements ICoreService.StationLogOff
        MyBase.Channel.StationLogOff(AuthToken)
    End Sub

    ''' <summary>
    ''' AuthToken is forwarded unchanged here and below, so any check of the token happens in the
    ''' service, not in this proxy.
    ''' </summary>
    Public Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        Return MyBase.Channel.SetStationStatus(AuthToken, Status)
    End Function

    Public Function GetStationActivity(ByVal AuthToken As String, ByVal Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity
        Return MyBase.Channel.GetStationActivity(AuthToken, Station)
    End Function

    Public Function GetAntennaMaster(AuthToken As String, Antenna As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster
        Return MyBase.Channel.GetAntennaMaster(AuthToken, Antenna)
    End Function

    Public Function LogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As CoreResponse Implements ICoreService.LogObservation
        Return MyBase.Channel.LogObservation(AuthToken, Obs)
    End Function

    Public Function LogObservation_Shipping(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreService.LogObservation_Shipping
        Return MyBase.Channel.LogObservation_Shipping(AuthToken, Obs)
    End Function

    Public Function Shipping_Upsert(AuthToken As String, ShipRec As Shipping) As CoreResponse Implements ICoreService.Shipping_Upsert
        Return MyBase.Channel.Shipping_Upsert(AuthToken, ShipRec)
    End Function

    Public Function Shipping_Delete(AuthToken As String, ShipRec As Shipping) As CoreResponse Implements ICoreService.Shipping_Delete
        Return MyBase.Channel.Shipping_Delete(AuthToken, ShipRec)
    End Function

    ''' <summary>
    ''' Returns a TrailerLoadResponse for a whole door, whereas the two lookups below return a
    ''' single Shipping record selected by pallet.
    ''' </summary>
    Public Function GetShipping_ByDoor(AuthToken As String, Door As String) As TrailerLoadResponse Implements ICoreService.GetShipping_ByDoor
        Return MyBase.Channel.GetShipping_ByDoor(AuthToken, Door)
    End Function

    Public Function GetShipping_ByDoorPallet(AuthToken As String, Door As String, Pallet As String) As Shipping Implements ICoreService.GetShipping_ByDoorPallet
        Return MyBase.Channel.GetShipping_ByDoorPallet(AuthToken, Door, Pallet)
    End Function


    Public Function GetShipping_ByPallet(AuthToken As String, Pallet As String) As Shipping Implements ICoreService.GetShipping_ByPallet
        Return MyBase.Channel.GetShipping_ByPallet(AuthToken, Pallet)
    End Function

    ''' <summary>
    ''' Upsert sends the whole ForkTruck record, while delete and lookup send only the id string.
    ''' </summary>
    Public Function ForkTruck_Upsert(AuthToken As String, _ForkTruck As ForkTruck) As CoreResponse Implements ICoreService.ForkTruck_Upsert
        Return MyBase.Channel.ForkTruck_Upsert(AuthToken, _ForkTruck)
    End Function

    Public Function ForkTruck_Delete(AuthToken As String, _ForkTruckId As String) As CoreResponse Implements ICoreService.ForkTruck_Delete
        Return MyBase.Channel.ForkTruck_Delete(AuthToken, _ForkTruckId)
    End Function

    Public Function ForkTruck_GetById(AuthToken As String, _ForkTruckId As String) As ForkTruck Implements ICoreService.ForkTruck_GetById
        Return MyBase.Channel.ForkTruck_GetById(AuthToken, _ForkTruckId)
    End Function

    Public Function ForkTruck_GetAll(AuthToken As String) As ForkTruckList Implements ICoreService.ForkTruck_GetAll
        Return MyBase.Channel.ForkTruck_GetAll(AuthToken)
    End Function

    ''' <summary>
    ''' Returns a ForkTruckShawsList, a different list type from ForkTruck_GetAll's ForkTruckList.
    ''' showNulls is passed through as given.
    ''' </summary>
    Public Function AlderexForkTrucks_GetAll(AuthToken As String, showNulls As Boolean) As ForkTruckShawsList Implements ICoreService.AlderexForkTrucks_GetAll
        Return MyBase.Channel.AlderexForkTrucks_GetAll(AuthToken, showNulls)
    End Function

End Class
