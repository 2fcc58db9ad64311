Imports CoreServer
Imports System.ServiceModel
Imports RenleTro.Alderex.Core
Imports RenroVo.Alderex.TagStructure
Imports Xunit

''' <summary>
''' Hosts the Core stand-in at the address the tests' app.config names, for every test of the
''' "Core" collection.
''' </summary>
Public Class CoreFixture
    Implements IDisposable

    Public Const Address As String = "net.tcp://127.0.0.1:18524/Core"
    Public ReadOnly Antenna As New AntennaMaster() With {.StationName = "Dock4", .PortalName = "Ingress", .AntennaID = 1,
        .RFIDAntenna = 2, .TxPower = 30, .RxSensitivity = -70, .Enabled = True, .TagMgrTimeOut = 500, .TagMgrDupTime = 200}
    Public ReadOnly Service As CoreService
    Private ReadOnly mHost As ServiceHost

    Public Sub New()
        Alderex96Factory.Register()
        Service = New CoreService(New List(Of AntennaMaster) From {Antenna})
        mHost = CoreService.Open(Service, Address)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Abort()
    End Sub

    ''' <summary>
    ''' Waits up to Seconds for Condition; True when it held.
    ''' </summary>
    Public Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 30) As Boolean
        Dim _Until = DateTime.Now.AddSeconds(Seconds)
        While Not Condition()
            If DateTime.Now > _Until Then Return False
            Threading.Thread.Sleep(50)
        End While
        Return True
    End Function
End Class

<CollectionDefinition("Core")>
Public Class CoreCollection
    Implements ICollectionFixture(Of CoreFixture)
End Class
