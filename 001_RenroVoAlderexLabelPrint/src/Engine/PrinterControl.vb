Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports RenleTro.Logger

Namespace Engine

    ''' <summary>
    ''' Where the Zebra printer is.
    ''' </summary>
    Public Class ZebraConfig
        ''' <summary>
        ''' Connect always uses this port with the configured IPAddress, since ZebraConfig holds no
        ''' port of its own.
        ''' </summary>
        Public Const RawPort As Integer = 9100

        Public ReadOnly Property IPAddress As String
        ''' <summary>
        ''' Whether the printer answers status queries; this station only sends labels.
        ''' </summary>
        Public ReadOnly Property QueryStatus As Boolean

        Public Sub New(IPAddress As String, QueryStatus As Boolean)
            Me.IPAddress = IPAddress
            Me.QueryStatus = QueryStatus
        End Sub
    End Class

    ''' <summary>
    ''' Keeps a TCP connection to the printer's raw port and sends each queued label format over
    ''' it, reconnecting after a failure.
    ''' </summary>
    Public Class PrinterControl
        Inherits RenleTro.Threading.ThreadManager

        Public Enum CtrlState
            Initializing
            Idle
            PrintingLabel
            Faulted
            Stopped
        End Enum

        Public Delegate Sub ConnectionStatusChangedDelegate(pPrinter As PrinterControl, pConnected As Boolean)
        Public Delegate Sub StateChangeDelegate(sender As PrinterControl, State As CtrlState)
        Public Delegate Sub LabelPrintedDelegate(pPrinter As PrinterControl)
        Public Delegate Sub PrintQueueEmptyDelegate(pPrinter As PrinterControl)

        Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
        Public Event StateChange As StateChangeDelegate
        Public Event LabelPrinted As LabelPrintedDelegate
        Public Event PrintQueueEmpty As PrintQueueEmptyDelegate

        ''' <summary>
        ''' After a failure the worker waits this long (5 s) before trying again, unless shutdown is
        ''' signalled during the wait, which ends the loop at once.
        ''' </summary>
        Private Const ReconnectWaitMs As Integer = 5000

        Private ReadOnly mConfig As ZebraConfig
        ''' <summary>
        ''' Shared between callers of SendLabelFormat and the worker thread; enqueue, peek and
        ''' dequeue happen under SyncLock on the queue itself.
        ''' </summary>
        Private ReadOnly mLabels As New Queue(Of String)
        ''' <summary>
        ''' Auto-reset: one Set releases one WaitAny in ThreadMain. Several Sets before that wait
        ''' still give only one wake-up, which is enough because PrintQueued drains the whole queue.
        ''' </summary>
        Private ReadOnly mLabelQueued As New AutoResetEvent(False)
        ''' <summary>
        ''' Set by Connect and cleared by Disconnect. IsConnected copies it to a local first, so a
        ''' concurrent Disconnect cannot clear it between the null check and the Connected read.
        ''' </summary>
        Private mClient As TcpClient

        Public Sub New(Config As ZebraConfig)
            mConfig = Config
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "PrinterControl"
            End Get
        End Property

        Public ReadOnly Property IsConnected As Boolean
            Get
                Dim _Client = mClient
                Return _Client IsNot Nothing AndAlso _Client.Connected
            End Get
        End Property

        ''' <summary>
        ''' Queues a label format for the printer.
        ''' </summary>
        Public Sub SendLabelFormat(LabelFormat As String)
            ' Only queues the label, so it can be called from any thread. A label sent while the
            ' printer is unreachable waits here until the worker reconnects, instead of failing.
            SyncLock mLabels
                mLabels.Enqueue(LabelFormat)
            End SyncLock
            mLabelQueued.Set()
        End Sub

        ''' <summary>
        ''' The Loop While test drives the worker. While connected, WaitAny blocks until shutdown
        ''' (index 0) or a queued label (index 1). While disconnected, timeout 0 makes it return
        ''' WaitTimeout at once, so the next pass calls Connect again. Example with the printer off:
        ''' Connect throws, Faulted is raised, the worker waits 5 s, WaitAny returns WaitTimeout,
        ''' and Connect runs again.
        ''' </summary>
        Protected Overrides Sub ThreadMain()
            RaiseEvent StateChange(Me, CtrlState.Initializing)
            ' Order matters: WaitAny returns the lowest signalled index, so shutdown at index 0
            ' wins over a pending label, and the loop test compares against 0.
            Dim _Handles() As WaitHandle = {ShutdownEvent, mLabelQueued}
            Do
                Try
                    If Not IsConnected Then
                        Connect()
                    Else
                        PrintQueued()
                    End If
                Catch ex As Exception
                    ' Every connect or write failure lands here. Dropping the client makes
                    ' IsConnected False, so the next pass reconnects. A label whose write failed
                    ' is still at the head of the queue and is sent again after reconnecting.
                    AppLogger.LogMsg(LogLevel.Error, "PrinterControl: printer {0} failed: {1}", mConfig.IPAddress, ex.Message)
                    Disconnect()
                    RaiseEvent StateChange(Me, CtrlState.Faulted)
                    If ShutdownEvent.WaitOne(ReconnectWaitMs) Then Exit Do
                End Try
            Loop While WaitHandle.WaitAny(_Handles, If(IsConnected, Timeout.Infinite, 0)) <> 0
            Disconnect()
            RaiseEvent StateChange(Me, CtrlState.Stopped)
        End Sub

        Private Sub Connect()
            Dim _Client As New TcpClient()
            _Client.Connect(mConfig.IPAddress, ZebraConfig.RawPort)
            mClient = _Client
            AppLogger.LogMsg(LogLevel.Info, "PrinterControl: connected to printer {0}", mConfig.IPAddress)
            RaiseEvent ConnectionStatusChanged(Me, True)
            RaiseEvent StateChange(Me, CtrlState.Idle)
            ' The event may already have been consumed by a zero-timeout wait while disconnected.
            ' Setting it again makes the first blocking wait after connecting return at once, so
            ' the backlog is printed.
            If mLabels.Count > 0 Then mLabelQueued.Set()
        End Sub

        Private Sub PrintQueued()
            Dim _Printed As Boolean = False
            Do
                Dim _Label As String
                SyncLock mLabels
                    If mLabels.Count = 0 Then Exit Do
                    ' Peek, not Dequeue: the label leaves the queue only after Write and Flush
                    ' succeed. The lock is released during the network write, so SendLabelFormat
                    ' is never blocked by a slow printer.
                    _Label = mLabels.Peek()
                End SyncLock
                RaiseEvent StateChange(Me, CtrlState.PrintingLabel)
                ' The string's UTF-8 bytes are written exactly as given, with nothing added
                ' between labels. For example, the ^XA…^XZ block from PrinterLabel goes out
                ' unchanged.
                Dim _Bytes() As Byte = Encoding.UTF8.GetBytes(_Label)
                mClient.GetStream().Write(_Bytes, 0, _Bytes.Length)
                mClient.GetStream().Flush()
                SyncLock mLabels
                    mLabels.Dequeue()
                End SyncLock
                _Printed = True
                RaiseEvent LabelPrinted(Me)
            Loop
            ' Raised only when this pass wrote at least one label, so a wake-up that finds the
            ' queue empty raises nothing.
            If _Printed Then
                RaiseEvent PrintQueueEmpty(Me)
                RaiseEvent StateChange(Me, CtrlState.Idle)
            End If
        End Sub

        ''' <summary>
        ''' Clears the field before closing, so IsConnected turns False at once.
        ''' ConnectionStatusChanged(False) fires only when a client existed, so the calls from the
        ''' catch block and from the end of ThreadMain report one disconnect.
        ''' </summary>
        Private Sub Disconnect()
            Dim _Client = mClient
            mClient = Nothing
            If _Client IsNot Nothing Then
                _Client.Close()
                RaiseEvent ConnectionStatusChanged(Me, False)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Label formats in ZPL.
    ''' </summary>
    Public NotInheritable Class PrinterLabel
        ''' <summary>
        ''' A plain test label: the serial as a Code 128 barcode with the zip code beneath.
        ''' </summary>
        Public Shared Function BuildLabelFormatTEST(Serial As String, Zip As String) As String
            ' Example: Serial "A1" and Zip "30062" give four CR LF-joined lines: ^XA,
            ' ^FO50,50^BY2^BCN,100,Y,N,N^FDA1^FS (Code 128 at x 50, y 50, 100 dots high, text line
            ' shown), ^FO50,200^A0N,40,40^FDZIP 30062^FS, and ^XZ.
            Return String.Join(vbCrLf, "^XA",
                               "^FO50,50^BY2^BCN,100,Y,N,N^FD" & Serial & "^FS",
                               "^FO50,200^A0N,40,40^FDZIP " & Zip & "^FS",
                               "^XZ")
        End Function
    End Class

End Namespace
