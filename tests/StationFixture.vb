Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports RenroVo.Alderex.LabelPrint

''' <summary>
''' Keeps the station's settings file as it was, points the station at this machine (listener and
''' printer at 127.0.0.1, Core at the tests' stand-in) and stands a loopback listener in for the
''' printer.
''' </summary>
Public Class StationFixture
    Implements IDisposable

    Public Const AccessCode As String = "1234"
    Private ReadOnly mSettingsFile As String = IO.Path.Combine(Globals.BaseDirectory, "appconfig.Josn")
    Private ReadOnly mSavedSettings As String
    Public ReadOnly Printer As New PrinterStandIn(IPAddress.Loopback)
    Private mNextPort As Integer = 52100

    Public Sub New()
        If IO.File.Exists(mSettingsFile) Then mSavedSettings = IO.File.ReadAllText(mSettingsFile)
    End Sub

    ''' <summary>
    ''' Settings for a new station run, with a listener port of its own.
    ''' </summary>
    Public Function Configure() As AppConfig
        Dim _Config = App.Configuration
        _Config.ListenerIPAddress = "127.0.0.1"
        mNextPort += 1
        _Config.ListenerPort = mNextPort
        _Config.PrinterIPAddress = "127.0.0.1"
        _Config.CoreEndPointName = "netTcp_CoreMain"
        _Config.StationCode = "Test Station"
        _Config.PlantValue = 3
        _Config.StationValue = 2
        _Config.TagType = 1
        _Config.VerboseLoggingEnabled = True
        _Config.InstalledResourceCode = RenleTro.Utility.Security.EncryptStringHMACSHA256AsBase64(AccessCode, "xx")
        Return _Config
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Printer.Dispose()
        If mSavedSettings IsNot Nothing Then
            IO.File.WriteAllText(mSettingsFile, mSavedSettings)
        ElseIf IO.File.Exists(mSettingsFile) Then
            IO.File.Delete(mSettingsFile)
        End If
    End Sub

    ''' <summary>
    ''' Pumps the test thread's window messages until Condition holds or Seconds pass.
    ''' </summary>
    Public Shared Function Pump(Condition As Func(Of Boolean), Optional Seconds As Integer = 30) As Boolean
        Dim _Until = DateTime.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Threading.Thread.Sleep(20)
        Loop While DateTime.Now < _Until
        Return False
    End Function

    ''' <summary>
    ''' Opens a main window of the station and waits until its listener and printer are up.
    ''' </summary>
    Public Function StartStation() As frmMain
        Dim _Form As New frmMain()
        _Form.Show()
        Xunit.Assert.True(Pump(Function() _Form.lblTCPStatus.Text = "API Server Connected" AndAlso _Form.lblPrinterStatus.Text = "Printer Ready"),
                    "station not up: " & _Form.lblTCPStatus.Text & ", " & _Form.lblPrinterStatus.Text)
        Return _Form
    End Function

    Public Shared Sub SendLabel(Port As Integer, Text As String)
        Using _Client As New TcpClient("127.0.0.1", Port)
            Dim _Bytes = Global.System.Text.Encoding.ASCII.GetBytes(Text)
            _Client.GetStream().Write(_Bytes, 0, _Bytes.Length)
        End Using
    End Sub
End Class

''' <summary>
''' A loopback listener on the Zebra raw port that keeps every label it receives.
''' </summary>
Public Class PrinterStandIn
    Implements IDisposable

    Private ReadOnly mListener As TcpListener
    Private ReadOnly mReceived As New Text.StringBuilder
    Public Connections As Integer

    Public Sub New(Address As IPAddress)
        mListener = New TcpListener(Address, 9100)
        mListener.Start()
        Dim _Accept As New Threading.Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        _Accept.Start()
    End Sub

    Public ReadOnly Property Received As String
        Get
            SyncLock mReceived
                Return mReceived.ToString()
            End SyncLock
        End Get
    End Property

    Private Sub AcceptLoop()
        Try
            Do
                Dim _Client = mListener.AcceptTcpClient()
                Threading.Interlocked.Increment(Connections)
                Dim _Reader As New Threading.Thread(Sub() ReadAll(_Client)) With {.IsBackground = True}
                _Reader.Start()
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub ReadAll(Client As TcpClient)
        Dim _Buffer(4095) As Byte
        Try
            Do
                Dim n = Client.GetStream().Read(_Buffer, 0, _Buffer.Length)
                If n = 0 Then Exit Do
                SyncLock mReceived
                    mReceived.Append(Text.Encoding.UTF8.GetString(_Buffer, 0, n))
                End SyncLock
            Loop
        Catch ex As Exception
        End Try
        Client.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mListener.Stop()
    End Sub
End Class

''' <summary>
''' Answers the modal dialogs that a click opens, one step a dialog, from a timer on the test
''' thread; a dialog that no step expects within 20 seconds is cancelled.
''' </summary>
Public Class DialogDriver
    Implements IDisposable

    Private ReadOnly mSteps As New Queue(Of Action(Of Form))
    Private WithEvents mTimer As New Timer() With {.Interval = 200}
    Private mSeen As Form
    Private mWaitingSince As DateTime = DateTime.Now
    Public ReadOnly Dialogs As New List(Of String)

    Public Sub New(ParamArray Steps() As Action(Of Form))
        For Each _Step In Steps
            mSteps.Enqueue(_Step)
        Next
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' A message box's text (Mono keeps it in a private field), else the form's caption.
    ''' </summary>
    Public Shared Function TextOf(Dialog As Form) As String
        Dim _Field = Dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(_Field IsNot Nothing, CStr(_Field.GetValue(Dialog)), Dialog.Text)
    End Function

    ''' <summary>
    ''' A step that closes a message box (the driver has already noted its text).
    ''' </summary>
    Public Shared ReadOnly CloseMessage As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.OK

    Private Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        Dim _Top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If _Top Is Nothing OrElse _Top Is mSeen Then
            If _Top IsNot Nothing AndAlso DateTime.Now - mWaitingSince > TimeSpan.FromSeconds(20) Then _Top.DialogResult = DialogResult.Cancel
            Return
        End If
        mSeen = _Top
        mWaitingSince = DateTime.Now
        Dialogs.Add(TextOf(_Top))
        If mSteps.Count = 0 Then
            _Top.DialogResult = DialogResult.Cancel
        Else
            Dim _Step = mSteps.Dequeue()
            _Top.BeginInvoke(Sub() _Step(_Top))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
