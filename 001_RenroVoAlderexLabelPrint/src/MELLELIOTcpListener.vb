Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Threading


Public Class MELLELIOTcpListener
	Inherits RenleTro.Threading.ThreadManager

	'######################################################################################################################################################
	' class MELLELIOTcpListener
	'
	' This class extends a base thread class. Its main function is to maintain the state of the tcp listener.
	'
	' This class is basically an FSM with a base case state listening to see if it is connected.
	' This all works around the idea that for a servers side a tcp listener should be listening for connections on a specific port.
	' The server could be down for some reason however when it is up we should be able to maintain a connection and not need to know anything else.
	' If we were loosing connection all of the time due to the network or the server crashed or something and the server was attempting to send us information
	' the information would not be sent on broadcast channels to everyone but only to one receiver. Keep that in mind.
	' If the server crashes we need to restart it and get another connection and attempt to resend the information. Again we should not have to worry about how
	' to restart this server this class' responsibility is to see if we have to another node that is up and running. It is not responsible for making sure
	' that the other node is correctly doing its job. Again we can assume that the server is running because we should have restarted it at the binary level if
	' we have problems with it.
	'######################################################################################################################################################

#Region "Private Member Variables"
	Protected Const bufferSize As Short = 511 'Make this 1 less than a power of 2 because it is used as a bit mask
	Protected Const ThreadSleep As Integer = 250
	Private _TCPListener As TcpListener
	Private _TCPListenerIP As IPAddress
	Private _TCPClient As TcpClient

	'these are for the base implementation
	Protected mWasConnected As Boolean = False
	Protected mIsConnected As Boolean = False
	Protected mIPAddress As String
	Protected mPort As Integer
	Protected mDataReceived As String = String.Empty
	Protected mPrevState As Tcp_State = Tcp_State.Faulted
	Protected mCurState As Tcp_State = Tcp_State.Stopped

	Private Const ACCEPT_TIMEOUT_MS As Integer = 5000
	Private m_AcceptTimeOut As Integer = ACCEPT_TIMEOUT_MS

	Private m_PrevAcceptTime As DateTime
	Protected Const MIN_WAKEUP_INTERVAL_MS As Integer = 250
	Protected Const MAX_WAKEUP_INTERVAL_MS As Integer = 60000
	Protected Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 250
	Protected mWakeupInterval As Integer = DEFAULT_WAKEUP_INTERVAL_MS

#End Region

#Region "Public Enums and Types"

#End Region

#Region "Public Delegates"

	' this delegate's signature (parameter(s) and return value) must be matched by any method
	' that is assigned to the StatusChange event.
	Public Delegate Sub StateChangeDelegate(sender As MELLELIOTcpListener, TcpState As Tcp_State)
	' this delegate's signature (parameter(s) and return value) must be matched by any method
	' that is assigned to the ConnectionStatusChanged event.
	Public Delegate Sub ConnectionStatusChangedDelegate(IsConnected As Boolean)
	' this delegate's signature (parameter(s) and return value) must be matched by any method
	' that is assigned to the LabelReceived event.
		Public Delegate Sub LabelReceivedDelegate(sender As MELLELIOTcpListener, label As String)
#End Region

#Region "Constructors/Destructors"
	''' <summary>
	''' Constructor for class MELLELIOTcpListener
	''' </summary>
	''' <param name="IP_Address">IP Address for our TCP Listener socket</param>
	''' <param name="port"></param>
	''' <remarks>Here we are simply initializing what should be started with the address and port.</remarks>
	Public Sub New(IP_Address As String, Port As Integer)
		MyBase.New()
		mIPAddress = IP_Address
		_TCPListenerIP = IPAddress.Parse(mIPAddress)
		mPort = Port
	End Sub

#End Region

#Region "Public Properties"

	Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
	Public Event StatusChange As StateChangeDelegate
	Public Event LabelReceived As LabelReceivedDelegate

	''' <summary>
	''' Property to check if our listener is actually connected.  
	''' </summary>
	''' <value>Returns true if the listener socket is bound.</value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property IsConnected() As Boolean
		Get
			If _TCPListener Is Nothing Then Return False
			Return _TCPListener.Server.IsBound
		End Get
	End Property

	Public Overrides ReadOnly Property Name() As String
		Get
			Return "TCPListener"
		End Get
	End Property
#End Region

#Region "Private Methods"

	''' <summary>
	''' This is the main method for our new thread.  It is overriden from a base class.
	''' 
	''' It runs continously while the shutdown event is not set.
	''' 
	''' As long as IP and port are set, it listens/accepts a tcp connection from a local device.
	''' If it is able to successfully connect, it proceeds to the data processing steps.  If
	''' communication errors occur, it resets and starts the whole process over again after a short
	''' delay.
	''' 
	''' </summary>
	''' <remarks></remarks>
	Protected Overrides Sub ThreadMain()
		Dim EventArray() As WaitHandle = New WaitHandle() {Me.ShutdownEvent}
		Dim ShutdownRequested As Boolean = False
		m_PrevAcceptTime = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))
		Dim connectElapsedTimer As New Stopwatch()
		m_AcceptTimeOut = 1 ' We want to quickly run the first time so we know if stuff in working generally.
		connectElapsedTimer.Start()

		Do Until ShutdownRequested

			Try
				'check for a shutdown event
				If Me.ShutdownEvent.WaitOne(100, False) Then
					' * shutdown request may have come from:
					'	-main thread for WatchDog shutdown
					' this is the main flow path to exit the thread
					ShutdownRequested = True

					RaiseEvent ConnectionStatusChanged(False)
				ElseIf Not Me.IsConnected Then
					If mWasConnected Then
						m_AcceptTimeOut = ACCEPT_TIMEOUT_MS
						connectElapsedTimer = Stopwatch.StartNew()
						RaiseEvent ConnectionStatusChanged(False)
						mWasConnected = False
					End If
					If connectElapsedTimer.ElapsedMilliseconds > m_AcceptTimeOut Then
						' A start that fails is tried again after ACCEPT_TIMEOUT_MS.
						connectElapsedTimer.Restart()
						m_AcceptTimeOut = ACCEPT_TIMEOUT_MS
						StartTcpListener()
					End If
				Else
					Dim result As Integer = WaitHandle.WaitAny(EventArray, mWakeupInterval, False)
					If result = WaitHandle.WaitTimeout Then
						If Not Me.IsConnected Then
						End If
					End If

					If _TCPListener.Server.IsBound Then
						' Check if we have a connection to process
						If _TCPListener.Pending Then
							ProcessData()
						End If
					End If
				End If

			Catch ex As Exception
				AppLogger.LogMsg(LogLevel.Error, "MELLELIOTcpListener: Communication Error while trying to connect to tcp Listener or Process Data.", ex.Message + vbNewLine + ex.ToString)
			End Try ' end of try/catch/Finally block
		Loop
		StopTcpListener()
	End Sub

	''' <summary>
	''' Starts operation of tcp Listener
	''' </summary>
	''' <remarks>Starts the tcp Listener functionality if it is not already functioning.</remarks>
	Private Sub StartTcpListener()
		Try
			AppLogger.LogMsg(LogLevel.Debug, "Starting tcp listener.")
			If _TCPListener IsNot Nothing Then
				_TCPListener.Stop()
				'ShutDown the listener.
				_TCPListener.Server.Dispose()
				_TCPListener = Nothing
			End If
			_TCPListener = New TcpListener(_TCPListenerIP, mPort)
			_TCPListener.Start()

			'THis is to give us time to get bound to the port.
			Thread.Sleep(ThreadSleep)
			If _TCPListener.Server.IsBound Then
				RaiseEvent ConnectionStatusChanged(True)
				mWasConnected = True
			End If
		Catch ex As Exception
			AppLogger.LogMsg(LogLevel.Error, "Error starting tcp listener.", ex.Message + vbNewLine + ex.ToString)
		End Try


	End Sub


	''' <summary>
	''' Stops the socket from listening and closes the socket.
	''' </summary>
	''' <remarks>Stops the listening and disposes the listener socket.</remarks>
	Private Sub StopTcpListener()
		Try
			If _TCPListener IsNot Nothing Then
				_TCPListener.Stop()

				'ShutDown the listener.
				_TCPListener.Server.Dispose()
				_TCPListener = Nothing
			End If

		Catch ex As Exception
			AppLogger.LogMsg(LogLevel.Error, "Error stopping tcp listener.", ex.Message + vbNewLine + ex.ToString)
		End Try
	End Sub


#End Region


	''' <summary>
	''' Processes data.  Currently allready has a connection with the remote client on testing.
	''' </summary>
	''' <remarks></remarks>
	Public Sub ProcessData()
		AppLogger.LogMsg(LogLevel.Debug, "Found a connection.")

		_TCPClient = _TCPListener.AcceptTcpClient()
		Dim l_NetworkStream = _TCPClient.GetStream
		Dim bytes(bufferSize) As Byte
		Dim result As Integer = 0

		Dim s As String = String.Empty
		Dim m_Reading As Boolean = True

		Try
			Do While m_Reading
				result = l_NetworkStream.Read(bytes, 0, bytes.Length)
				s &= Encoding.ASCII.GetString(bytes).Substring(0, result)
				If (result = 0) Then
					m_Reading = False
				End If
			Loop
			Application.DoEvents()

		Finally
			'Done now we close the connection (also after a failed read) and get back to waiting for another connection
			_TCPClient.Close()
		End Try

		RaiseEvent LabelReceived(Me, s)
	End Sub

	Public Enum Tcp_State
		Initializing = 0
		ListenerStarted = 1
		ListenerStopped = 2
		ClientAccepting = 3
		ClientClose = 4
		Stopped = 5
		Faulted = 6
	End Enum
End Class
