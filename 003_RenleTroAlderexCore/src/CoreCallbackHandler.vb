Imports System.ServiceModel


''' <summary>
''' This is the client-implemented callback handler for the middleware callbacks. 
''' Define an appropriate handler for each callback message.
''' </summary>
Public Class CoreCallbackHandler
    Implements ICoreServiceEvents


    ''' <summary>
    ''' These events are Shared, so subscribers receive notices from every handler instance in the
    ''' process and stay referenced until removed.
    ''' </summary>
    Public Shared Event RFIDTagReadEvent As RFIDTagReadDelegate
    Public Shared Event ShippingChangedEvent As ShippingChangedDelegate

    Public Sub placeholder()
    End Sub

    ''' <summary>
    ''' The default callback behavior is to send a WCF callback to the client for each RFID tag read info that is generated. 
    ''' This is a very active chatty callback. So if you are going to do that, you should use a tight control loop to pull the 
    ''' RFIDinfo of the queue to avoid massive memory growth up on the server.
    ''' </summary>
    Public Sub RFIDTagRead(RFIDTagRead_Info As RFIDTagReadInfo) Implements ICoreServiceEvents.RFIDTagRead
        ' Subscribers run synchronously before the log line, so an exception from one skips the
        ' log and leaves this callback.
        RaiseEvent RFIDTagReadEvent(RFIDTagRead_Info)
        Logger.AppLogger.LogMsg(Logger.LogLevel.Info, "Middleware:Callback -- Callback Sent {0}", RFIDTagRead_Info.EPCData)
    End Sub

    Public Sub ShippingChanged(NewLoadStatus As Shipping) Implements ICoreServiceEvents.ShippingChanged
        RaiseEvent ShippingChangedEvent(NewLoadStatus)
        Logger.AppLogger.LogMsg(Logger.LogLevel.Info, "Middleware:Callback -- Shipping Changed {0}", NewLoadStatus)
    End Sub
End Class
