' Keeps a station logged in to a duplex WCF service and sends tag observations and shipping or
' fork-truck requests over it. LogObservation and LogObservation_Shipping only queue reads in
' memory; the worker loop ThreadMain sends them, moves them into TagObservationStore while
' offline, and replays stored rows before newer ones. Restart and SetStationStatus only store
' values and set events for ThreadMain, which rebuilds the client and performs the initial login
' and subscribe. Channel calls run under a lock on mcClient. They retry once after a NotAuthorized
' reply and a fresh Login, and log off on any exception so the next pass reconnects.
Imports System.ServiceModel
Imports RenroVo.Alderex.Core
Imports RenleTro.Logger
Imports RenleTro.RFID.EPCglobal
Imports RenroVo.Alderex.SP
Imports RenroVo.Alderex.Interface.Connections
Imports System.Threading

Public Class CoreClientControl
        Inherits RenleTro.Threading.ThreadManager

    ''' <summary>
    ''' Constructor argument for mObsQ, the general observation queue; LogObservation refuses new
    ''' reads once that queue reports IsFull.
    ''' </summary>
    Const cDbCheckFast As Integer = 1000

    ''' <summary>
    ''' Constructor argument for mObsQ_Shipping, the queue that LogObservation_Shipping fills and
    ''' checks with IsFull.
    ''' </summary>
    Const cDbCheckSlow As Integer = 2500

    'How long to wait before checking the database to see if it's time to relogin if we failed to login
    Const cErrCheckMsc As Integer = 15000
    ''' <summary>
    ''' 5000 ms: the wait between worker passes until the first connected pass, and the login retry
    ''' delay after a DatabaseError or ServerFault reply. After the first connected pass ThreadMain
    ''' waits cErrCheckMsc, 15000 ms, instead.
    ''' </summary>
    Const cErrCheckSec As Integer = 5000

    ''' <summary>
    ''' 60000 ms, one minute: the login retry delay after AuthenticateStation answers NotAuthorized.
    ''' </summary>
    Const cErrCheckLockoutMin As Integer = 60000

    'How long to wait before reloggingin
    Const cCheckinMscDefault As Integer = 1440000

    ''' <summary>
    ''' Milliseconds the retry stopwatch must exceed before ThreadMain tries to log in again. It
    ''' starts at 1 so the first attempt is almost immediate, and the error code of each failed
    ''' login sets it. A successful login leaves it unchanged, so the next disconnect waits the
    ''' interval of the last failure.
    ''' </summary>
    Private mCheckinMsc As Integer

    ''' <summary>
    ''' Endpoint configuration name used to build each CoreClient; Restart may replace it, and the
    ''' change only takes effect when ThreadMain rebuilds the client.
    ''' </summary>
    Private mEndPointName As String
    ''' <summary>
    ''' Remote address supplied by Restart; when it is Nothing or empty, the client uses the address
    ''' configured for mEndPointName.
    ''' </summary>
    Private mRemoteUri As String

    ''' <summary>
    ''' Proxy to the service and the object that every channel call locks on. ThreadMain replaces it
    ''' on each restart and Logoff sets it to Nothing, which alone is enough to make IsConnected
    ''' False.
    ''' </summary>
    Private mcClient As CoreClient
    Private mInstanceContext As InstanceContext

    Private mStationNumber As String
    Private mSerialNumber As String

    ''' <summary>
    ''' Last AuthenticateStation reply, read by IsLoggedIn and used as Login's lock object. The
    ''' constructor sets it and Login is the only other writer, so it is Nothing only if the service
    ''' returned Nothing.
    ''' </summary>
    Private mAuthResponse As CoreAuthResponse
    ''' <summary>
    ''' Token from the last login, passed with every service call; Login replaces it and Logoff
    ''' clears it.
    ''' </summary>
    Private mAuthToken As String
    ''' <summary>
    ''' Base64 form of the serial number, the only credential sent to AuthenticateStation.
    ''' </summary>
    Private mActivationKey As String
    ''' <summary>
    ''' Code and message of the latest reply recorded by UpdateLastMessage, or by Login's failure
    ''' path; the lookup methods do not update them.
    ''' </summary>
    Private mLastErrorCode As ErrorCode
    Private mLastErrorMessage As String
    ''' <summary>
    ''' Set when ThreadMain starts; UpTime measures from it.
    ''' </summary>
    Private mStartupTime As DateTime
    Private mLastCheckin As DateTime

    ''' <summary>
    ''' Flag pair written by the public SetStationStatus and sent by the private one from the worker
    ''' thread.
    ''' </summary>
    Private mStationStatus As StationStatus

    ''' <summary>
    ''' Set by Restart, by Login and the private SetStationStatus on an exception, and by ThreadMain
    ''' when no client exists; the worker resets it after logging off, just before it builds the new
    ''' client.
    ''' </summary>
    Private mRestartEvent As ManualResetEvent
    ''' <summary>
    ''' Set when a status should be sent. ThreadMain resets it and sends only on a connected pass,
    ''' so a request made while disconnected waits for the next successful login.
    ''' </summary>
    Private mSetStationStatusEvent As ManualResetEvent
    Private mLogOnEvent As ManualResetEvent

    'Archive database for storing replies that couldn't be sent because the service is disconnected
    Private mTagObservationStore As TagObservationStore

    ''' <summary>
    ''' Reads waiting to be sent; LogObservation fills it and ThreadMain drains it either to the
    ''' service or into mTagObservationStore.
    ''' </summary>
    Private mObsQ As Utility.BlockingQueue(Of Observation)
    ''' <summary>
    ''' Same role as mObsQ for shipping reads, which go to LogObservation_Shipping on the service
    ''' and to the store's shipping queue.
    ''' </summary>
    Private mObsQ_Shipping As Utility.BlockingQueue(Of Observation)

    'Temporary process folder to hold seen observations
    Dim mdbFolderLoc As String

    ''' <summary>
    ''' Signature of ConnectionStatusChanged; IsConnected is True only after a login and a subscribe
    ''' have both succeeded.
    ''' </summary>
    Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, IsConnected As Boolean)
    Public Delegate Sub AuthenticationChangedDelegate(sender As Object, AuthRsp As CoreAuthResponse)

    ''' <summary>
    ''' Raised from the worker thread, so handlers run on it: False on a restart or when a logged-in
    ''' link drops, True after login and subscribe succeed.
    ''' </summary>
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Raised from the worker thread, by Login when the error code changes and by ThreadMain after
    ''' each attempt, so a changed code can reach handlers twice in one attempt.
    ''' </summary>
    Public Event AuthenticationChanged As AuthenticationChangedDelegate

    ''' <summary>
    ''' Returns the Base64 text of the UTF-8 bytes of ArcString; for example "AB" gives the bytes 41
    ''' 42 hex and then "QUI=". A Nothing argument makes GetBytes throw, which is logged, and
    ''' Nothing is returned.
    ''' </summary>
    Private Function EncodeBase64(ByVal ArcString As String) As String
        Dim f_return As String = Nothing

        Try
            Dim l_stringBytes() As Byte
            l_stringBytes = System.Text.Encoding.UTF8.GetBytes(ArcString)
            f_return = Convert.ToBase64String(l_stringBytes)

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.High, "CoreClient.EncodeBase64(ArcString: {0})...EXCEPTION...caught: {1}", ArcString, ex.Message)
        End Try

        Return f_return
    End Function

    ''' <summary>
    ''' Builds the folder CommonApplicationData\company\product from the assembly's company and
    ''' product names, each passed through RemoveIllegalCharsInFileName. The Static local caches it,
    ''' so the path is built once per process and later calls return the same string.
    ''' </summary>
    Public Shared Function GetCommonAppDataPath() As String
        Static sPath As String = Nothing
        If sPath Is Nothing Then
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            sPath = System.IO.Path.Combine(sPath, Utility.Misc.RemoveIllegalCharsInFileName(My.Application.Info.CompanyName))
            sPath = System.IO.Path.Combine(sPath, Utility.Misc.RemoveIllegalCharsInFileName(My.Application.Info.ProductName))
        End If
        Return sPath
    End Function
    ''' <summary>
    ''' Logs in to the end point named in the configuration with the serial number as its key
    ''' once started. Until then the station counts as not logged in.
    ''' </summary>
    Public Sub New(ByVal EndPointName As String, ByVal SerialNumber As String)
        MyBase.New()
        mRestartEvent = New ManualResetEvent(False)
        mSetStationStatusEvent = New ManualResetEvent(False)
        mLogOnEvent = New ManualResetEvent(False)
        ' Starts as a NoResponse reply so that IsLoggedIn has a non-Nothing lock object before the
        ' first login, and Login can read a previous error code.
        mAuthResponse = New CoreAuthResponse(ErrorCode.NoResponse, "Not logged in")
        Init(EndPointName, SerialNumber)
    End Sub

    ''' <summary>
    ''' Prepares everything except the service client, which ThreadMain creates on its first
    ''' restart. The whole body is one Try, so a failure part-way, for example when creating the
    ''' folder, is only logged and leaves the later fields Nothing.
    ''' </summary>
    Private Sub Init(ByVal EndPointName As String, ByVal SerialNumber As String)
        Try

            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.Init()...")

            mSerialNumber = SerialNumber
            'Called to encode it as a base64 string
            mActivationKey = EncodeBase64(mSerialNumber)

            mEndPointName = EndPointName

            ' One callback context for the life of the object; every CoreClient that ThreadMain
            ' builds reuses it.
            mInstanceContext = New InstanceContext(New CoreCallbackHandler())

            mObsQ = New Utility.BlockingQueue(Of Observation)(cDbCheckFast)
            mObsQ_Shipping = New Utility.BlockingQueue(Of Observation)(cDbCheckSlow)

            ' Resolves to an absolute path ending in "db" under the common application data
            ' folder; CreateDirectory also creates any missing parent folders.
            mdbFolderLoc = IO.Path.GetFullPath(IO.Path.Combine(GetCommonAppDataPath(), "db"))

            If Not IO.Directory.Exists(mdbFolderLoc) Then
                IO.Directory.CreateDirectory(mdbFolderLoc)
            End If

            mTagObservationStore = New TagObservationStore(mdbFolderLoc)

            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.Init()..resume...")

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Init()..caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only records the new settings and signals the worker; ThreadMain logs off and builds the new
    ''' client on its next pass. mSerialNumber keeps the constructor's value, and only the derived
    ''' key changes.
    ''' </summary>
    Public Sub Restart(ByVal EndPointName As String, ByVal RemoteUri As String, ByVal SerialNumber As String)

        mEndPointName = EndPointName
        mRemoteUri = RemoteUri
        mActivationKey = EncodeBase64(SerialNumber)

        mRestartEvent.Set()

    End Sub

    ''' <summary>
    ''' True only when a client exists, its channel is Opened, and the last login reply is not an
    ''' error. Logoff clears mcClient but not mAuthResponse, so after a logoff the first test fails
    ''' while IsLoggedIn may still be True. The two If blocks only log.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            If (Me.mcClient Is Nothing) Then
                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.IsConnected()...mcClient is NOTHING")

            End If
            If (Not Me.IsLoggedIn()) Then
                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.IsConnected()...NOT LOGGED IN...IsLoggedIn returned: {0}", IsLoggedIn.ToString)
            End If

            Return ((Not Me.mcClient Is Nothing) AndAlso (Me.mcClient.State = CommunicationState.Opened) AndAlso Me.IsLoggedIn())
        End Get
    End Property

    ''' <summary>
    ''' Time since ThreadMain started. Before the worker starts, mStartupTime still holds DateTime's
    ''' default value, so the span is measured from its minimum.
    ''' </summary>
    Public ReadOnly Property UpTime() As TimeSpan
        Get
            Return DateTime.Now - mStartupTime
        End Get
    End Property

    Public ReadOnly Property LastErrorCode As ErrorCode
        Get


            Return mLastErrorCode
        End Get
    End Property
    Public ReadOnly Property LastErrorMessage As String
        Get
            Return mLastErrorMessage
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "CoreClientControl"
        End Get
    End Property
    ''' <summary>
    ''' Returns the service's version string, "NOT CONNECTED" when there is no login, or "EXCEPTION"
    ''' when the call throws; the exception also logs off so that the worker reconnects.
    ''' </summary>
    Public Function GetVersion() As String
        Dim f_return As String = String.Empty

        Try

            If Me.IsConnected Then

                SyncLock Me.mcClient
                    f_return = Me.mcClient.GetVersion()
                End SyncLock
            Else
                f_return = "NOT CONNECTED"
            End If

        Catch ex As Exception
            f_return = "EXCEPTION"
            Logoff()
        End Try

        Return f_return

    End Function

    ''' <summary>
    ''' Never blocks or sends: it queues Obs.Clone for the worker. It returns False without queuing
    ''' when mObsQ reports full, which leaves the caller to keep or drop the read.
    ''' </summary>
    Public Function LogObservation(ByVal Obs As Observation) As Boolean
        If Not mObsQ.IsFull Then

            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.LogObservation()...adding obs to ObsQ")
            mObsQ.Enqueue(Obs.Clone)
            Return True
        Else
            AppLogger.LogMsgUncond(LogLevel.Medium, "CoreClientControl.LogObservation(), " & "mObsQ IS FULL....IsFull: " & mObsQ.Count.ToString)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shipping twin of LogObservation, feeding mObsQ_Shipping.
    ''' </summary>
    Public Function LogObservation_Shipping(ByVal Obs As Observation) As Boolean
        If Not mObsQ_Shipping.IsFull Then

            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.LogObservation_Shipping()...adding obs to ObsQ_Shipping")
            mObsQ_Shipping.Enqueue(Obs.Clone())
            Return True
        Else
            AppLogger.LogMsgUncond(LogLevel.Medium, "CoreClientControl.LogObservation(), " & "mObsQ_Shipping IS FULL....IsFull: " & mObsQ_Shipping.Count.ToString)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Pattern shared by the request methods below. With a login, the call runs under the mcClient
    ''' lock, and a NotAuthorized reply triggers Login, which replaces mAuthToken, then one retry
    ''' with the new token. Without a login the reply is NotAuthorized "NOT CONNECTED". An exception
    ''' logs off and leaves Reply Nothing, which then becomes ServerFault. The Boolean is Not
    ''' Reply.IsError, and Reply is never Nothing on return.
    ''' </summary>
    Public Function Shipping_Upsert(ByVal _Shipping As Shipping, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.Shipping_Upsert(Me.mAuthToken, _Shipping)
                    ' If Login fails, AndAlso skips the retry and the first NotAuthorized reply
                    ' stands.
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.Shipping_Upsert(Me.mAuthToken, _Shipping)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Shipping_Upsert()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        ' Upserts, deletes and observation sends record their reply in LastErrorCode and
        ' LastErrorMessage; the lookup methods below do not.
        UpdateLastMessage(Reply)

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Same flow as Shipping_Upsert, calling Shipping_Delete on the service.
    ''' </summary>
    Public Function Shipping_Delete(ByVal _Shipping As Shipping, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.Shipping_Delete(Me.mAuthToken, _Shipping)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.Shipping_Delete(Me.mAuthToken, _Shipping)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Shipping_Delete()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        UpdateLastMessage(Reply)

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function


    ''' <summary>
    ''' Looks up shipping data for a door with the same login, retry and fallback rules as
    ''' Shipping_Upsert, but the reply is a TrailerLoadResponse and UpdateLastMessage does not
    ''' record it.
    ''' </summary>
    Public Function Shipping_GetByDoor(Door As String, ByRef Reply As TrailerLoadResponse) As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.GetShipping_ByDoor(Me.mAuthToken, Door)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.GetShipping_ByDoor(Me.mAuthToken, Door)
                    End If
                End SyncLock
            Else
                Reply = New TrailerLoadResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Shipping_GetByDoor() in try/catch exception: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New TrailerLoadResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        Return Not Reply.IsError
    End Function


    ''' <summary>
    ''' Lookup by door and pallet. The Shipping object itself carries the error code, so a failure
    ''' still returns a Shipping built with NotAuthorized or ServerFault.
    ''' </summary>
    Public Function Shipping_GetByDoorPallet(Door As String, Pallet As String, ByRef Reply As Shipping) As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.GetShipping_ByDoorPallet(Me.mAuthToken, Door, Pallet)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.GetShipping_ByDoorPallet(Me.mAuthToken, Door, Pallet)
                    End If
                End SyncLock
            Else
                Reply = New Shipping(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Shipping_GetByDoorPallet() in try/catch exception: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New Shipping(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Lookup by pallet alone, with the same reply rules as Shipping_GetByDoorPallet.
    ''' </summary>
    Public Function Shipping_GetByPallet(Pallet As String, ByRef Reply As Shipping) As Boolean

        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.GetShipping_ByPallet(Me.mAuthToken, Pallet)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.GetShipping_ByPallet(Me.mAuthToken, Pallet)
                    End If
                End SyncLock
            Else
                Reply = New Shipping(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.Shipping_GetByPallet()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New Shipping(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Same flow as Shipping_Upsert, applied to a fork truck record.
    ''' </summary>
    Public Function ForkTruck_Upsert(ByVal _ForkTruck As ForkTruck, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.ForkTruck_Upsert(Me.mAuthToken, _ForkTruck)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.ForkTruck_Upsert(Me.mAuthToken, _ForkTruck)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.ForkTruck_Upsert()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        UpdateLastMessage(Reply)

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Deletes a fork truck by its id string, with the same flow as Shipping_Upsert.
    ''' </summary>
    Public Function ForkTruck_Delete(ByVal _ForkTruckId As String, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.ForkTruck_Delete(Me.mAuthToken, _ForkTruckId)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.ForkTruck_Delete(Me.mAuthToken, _ForkTruckId)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.ForkTruck_Delete()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        UpdateLastMessage(Reply)

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Fetches one fork truck; the ForkTruck carries the error code, and UpdateLastMessage does not
    ''' record the reply.
    ''' </summary>
    Public Function ForkTruck_GetById(ByVal _ForkTruckId As String, ByRef Reply As ForkTruck) _
        As Boolean

        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.ForkTruck_GetById(Me.mAuthToken, _ForkTruckId)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.ForkTruck_GetById(Me.mAuthToken, _ForkTruckId)
                    End If
                End SyncLock
            Else
                Reply = New ForkTruck(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.ForkTruck_GetById()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New ForkTruck(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Fetches the whole fork truck list with only the token as argument, under the same retry and
    ''' fallback rules.
    ''' </summary>
    Public Function ForkTruck_GetAll(ByRef Reply As ForkTruckList) _
        As Boolean

        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.ForkTruck_GetAll(Me.mAuthToken)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.ForkTruck_GetAll(Me.mAuthToken)
                    End If
                End SyncLock
            Else
                Reply = New ForkTruckList(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.ForkTruck_GetAll()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New ForkTruckList(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Passes showNulls through to the service unchanged, under the same retry and fallback rules
    ''' as the other lookups.
    ''' </summary>
    Public Function AlderexForkTrucks_GetAll(ByVal showNulls As Boolean, ByRef Reply As ForkTruckShawsList) _
        As Boolean

        Reply = Nothing

        Try
            If Me.IsConnected Then
                SyncLock Me.mcClient
                    Reply = Me.mcClient.AlderexForkTrucks_GetAll(Me.mAuthToken, showNulls)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.AlderexForkTrucks_GetAll(Me.mAuthToken, showNulls)
                    End If
                End SyncLock
            Else
                Reply = New ForkTruckShawsList(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.ForkTruck_GetAll()...caught: {0}", ex.Message & vbCrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New ForkTruckShawsList(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        'If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Sends the observation at once, on the caller's thread, through the same path the worker uses
    ''' for queued reads. It is neither queued nor stored, so on a failure only the reply and the
    ''' False result tell the caller.
    ''' </summary>
    Public Function LogDeactivate(obs As Observation, ByRef reply As CoreResponse) As Boolean
        Dim retval As Boolean = LogObservation_ForSending(obs, reply)
        Return retval
    End Function

    ''' <summary>
    ''' Records the two flags and signals the worker, which sends them on its next connected pass.
    ''' While disconnected, the event stays set until after the next successful login.
    ''' </summary>
    Public Sub SetStationStatus(ByVal IsEnabled As Boolean, ByVal IsRunning As Boolean)

        mStationStatus.IsEnabled = IsEnabled
        mStationStatus.IsRunning = IsRunning

        mSetStationStatusEvent.Set()

    End Sub

    'Watch sent socket callbacks, reply ready socket callback  (async)
    Protected Overrides Sub ThreadMain()
        ' Each pass first checks for shutdown and then for a restart request. It then either tries
        ' to log in, when disconnected, or sends stored and queued reads, when connected. Finally
        ' it waits on the handle set below for at most lWaitTime ms. The 10 ms shutdown check also
        ' spaces out passes when an event in the set stays signalled.
        mStartupTime = DateTime.Now
        mLastCheckin = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))

        mTagObservationStore.ClearResultsDb()

        ' Counts sends in the current pass. The two store loops share it, so the shipping store
        ' loop only runs when the general one stopped before its limit.
        Dim _maxObs As Integer = 0

        ' WaitAny returns at once while any of these manual-reset events is set. Each one stays
        ' signalled until something resets it: mRestartEvent is reset by the restart block and
        ' mSetStationStatusEvent by the connected branch.
        Dim lWaitHandles() As WaitHandle = New WaitHandle() {mSetStationStatusEvent, mObsQ.WaitDequeue, mLogOnEvent, mRestartEvent, ShutdownEvent}

        Dim ThreadShutdown As Boolean = False

        ' Local flag that shadows the IsLoggedIn function inside this method: it is True once the
        ' worker has announced a connection, so a drop is announced only once.
        Dim IsLoggedIn As Boolean = False



        ' Wait between passes: 5000 ms until the first connected pass, then cErrCheckMsc for the
        ' rest of the thread's life, since nothing sets it back.
        Dim lWaitTime As Integer = cErrCheckSec

        ' Measures time since the last login attempt or the last loss of connection; ThreadMain
        ' compares it with mCheckinMsc.
        Dim swIsConnected As New Stopwatch

        ' Set to 1 ms so the first disconnected pass tries at once. With no client yet, that pass
        ' sets mRestartEvent, so the next pass starts immediately and builds the client; a later
        ' pass logs in once the fresh stopwatch passes 1 ms.
        mCheckinMsc = 1
        swIsConnected.Start()

        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain()...ENTER WaitHandle.WaitAny")

        Do
            Try

                _maxObs = 0

                ' On shutdown, every read still in mObsQ and mObsQ_Shipping is moved into
                ' mTagObservationStore before the loop ends.
                If ShutdownEvent.WaitOne(10, False) Then

                    ThreadShutdown = True

                    If Not mObsQ.IsEmpty Then
                        ' Passing Count moves every queued read, because the loop also stops when
                        ' the queue empties.
                        FlushObservationQueue(mObsQ.Count)
                    End If
                    If Not mObsQ_Shipping.IsEmpty Then
                        FlushObservationQueue_Shipping(mObsQ_Shipping.Count)
                    End If

                Else

                    ' The restart request is cleared after logging off. A new CoreClient is then
                    ' built from mEndPointName, at the remote address Restart gave if any, with the
                    ' shared callback context, and the retry timer starts from zero.
                    If mRestartEvent.WaitOne(0, False) Then
                        Logoff()
                        mRestartEvent.Reset()
                        ' Raised before the new client exists, so handlers see False even when the
                        ' old link was already down.
                        RaiseEvent ConnectionStatusChanged(Me, False)
                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), mRestartEvent.WaitOne() is true...calling disconnect")

                        mcClient = Nothing

                        If String.IsNullOrEmpty(mRemoteUri) Then
                            mcClient = New CoreClient(mInstanceContext, mEndPointName)
                        Else
                            mcClient = New CoreClient(mInstanceContext, mEndPointName, mRemoteUri)
                        End If

                        swIsConnected = Stopwatch.StartNew()
                    End If

                    ' Disconnected branch: it announces the loss once, attempts a login when the
                    ' stopwatch allows, then moves up to 26 reads of each queue into the store, so
                    ' reads collect on disk rather than in the queues.
                    If Not Me.IsConnected Then
                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), NOT CONNECTED...")

                        ' Only on the first disconnected pass after a connection: restarting the
                        ' stopwatch makes the next login wait a full mCheckinMsc.
                        If IsLoggedIn Then
                            'restart the timer
                            swIsConnected = Stopwatch.StartNew()
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            IsLoggedIn = False
                        End If

                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), NOT CONNECTED...IsLoggedIn: {0}...timer(ms): {1}", IsLoggedIn.ToString, swIsConnected.ElapsedMilliseconds.ToString)

                        ' Example: after a NotAuthorized login mCheckinMsc is 60000, so with
                        ' passes 5000 ms apart this block is skipped until the stopwatch passes
                        ' 60000 ms, about twelve passes later.
                        If (swIsConnected.ElapsedMilliseconds > mCheckinMsc) Then
                            ' Reset stops and zeroes the stopwatch. Every outcome below except a
                            ' completed subscribe restarts it, so the next attempt again waits
                            ' mCheckinMsc.
                            swIsConnected.Reset()
                            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), NOT CONNECTED...connecting now.")

                            ' Login runs under the client lock, so no request thread uses the
                            ' channel while the token is being replaced.
                            If Not mcClient Is Nothing Then
                                SyncLock mcClient
                                    Login()
                                End SyncLock
                            Else
                                ' With no client to log in with, this asks for a restart, which
                                ' builds one on the next pass; the code below still reports the
                                ' existing mAuthResponse.
                                mRestartEvent.Set()
                            End If

                            ' mAuthResponse is Nothing only if AuthenticateStation returned
                            ' Nothing.
                            If mAuthResponse Is Nothing Then
                                ' Here if never attempted
                                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), NO AUTHORIZATION...sending login command")
                                swIsConnected = Stopwatch.StartNew()

                            Else
                                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), LOGIN, Response.ErrMsg: {0}", mAuthResponse.ErrMsg)

                                ' Raised on every attempt, in addition to Login's own raise when
                                ' the code changed.
                                RaiseEvent AuthenticationChanged(Me, mAuthResponse)

                                If mAuthResponse.IsError Then

                                    ' Here if we attempted

                                    Select Case mAuthResponse.ErrCode
                                        ' Chooses the next retry delay: NotAuthorized gets 60000
                                        ' ms and InvalidActivationKey 1440000 ms (24 minutes).
                                        ' DatabaseError and ServerFault get 5000 ms.
                                        ' InvalidStationNumber and any code not listed keep the
                                        ' current delay.
                                        Case ErrorCode.NotAuthorized
                                            mCheckinMsc = cErrCheckLockoutMin

                                        Case ErrorCode.InvalidActivationKey
                                            mCheckinMsc = cCheckinMscDefault

                                        Case ErrorCode.DatabaseError
                                            mCheckinMsc = cErrCheckSec

                                        Case ErrorCode.ServerFault
                                            mCheckinMsc = cErrCheckSec

                                        Case ErrorCode.InvalidStationNumber

                                    End Select


                                    swIsConnected = Stopwatch.StartNew()

                                Else
                                    ' A connection is announced only after Subscribe succeeds. A
                                    ' failed subscribe has already logged off, so the next attempt
                                    ' finds no client and requests a restart.
                                    If Not SubscribeToCallBacks() Then
                                        swIsConnected = Stopwatch.StartNew()
                                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), mAuthResponse.IsError is FALSE...BUT SubscribeToCallbacks IS FALSE.")

                                    Else

                                        IsLoggedIn = True
                                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), mAuthResponse.IsError is FALSE...and SubscribeToCallbacks is TRUE.")

                                        ' Queues the current status for sending on the next
                                        ' connected pass.
                                        mSetStationStatusEvent.Set()

                                        AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), mAuthResponse.IsError is FALSE...and SubscribeToCallbacks is TRUE...SetStationStatusEvent.Set()")

                                        RaiseEvent ConnectionStatusChanged(Me, True)

                                    End If

                                End If

                            End If

                        End If

                        ' Runs on every disconnected pass: up to 26 reads per queue move into the
                        ' store, because FlushObservationQueue counts from 0 through 25 inclusive.
                        If Not mObsQ.IsEmpty Then
                            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), not mObsQ.IsEmpty")
                            FlushObservationQueue(25)
                        End If

                        If Not mObsQ_Shipping.IsEmpty Then
                            AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.ThreadMain(), not mObsQ_Shipping.IsEmpty")
                            FlushObservationQueue_Shipping(25)
                        End If

                    Else

                        ' Connected branch, in this order: the pending status, then stored reads,
                        ' then queued reads only when the store is empty, so stored reads are sent
                        ' before anything newer.
                        If mSetStationStatusEvent.WaitOne(0, False) Then
                            mSetStationStatusEvent.Reset()
                            SetStationStatus()
                        End If

                        ' While the store holds rows, up to 26 queued reads are first moved into
                        ' it, which keeps the queue behind the stored rows.
                        If Not mTagObservationStore.IsEmpty() Then
                            FlushObservationQueue(25)

                            Dim _thisTagBufferId As Integer = 0
                            Dim _thisTagObsBuffer As Observation = Nothing
                            Dim _thisTagObsRequest As CoreResponse = Nothing

                            'RETRY PEEK (until reply is no error)

                            While Not mTagObservationStore.IsEmpty() AndAlso _maxObs <= 25
                                _maxObs += 1
                                If mTagObservationStore.PeekBufferFromDatabaseQueue(_thisTagBufferId, _thisTagObsBuffer) Then
                                    LogObservation_ForSending(_thisTagObsBuffer, _thisTagObsRequest)
                                    If Not _thisTagObsRequest Is Nothing AndAlso Not _thisTagObsRequest.IsError Then
                                        'CLEAR TAGOBS BUFFER
                                        mTagObservationStore.DeleteBufferFromDatabaseQueue(_thisTagBufferId)

                                    End If
                                End If
                            End While

                        End If

                        ' Same steps for the shipping store. _maxObs carries over, so if the
                        ' general loop used all 26 sends, this loop does not run on this pass.
                        If Not mTagObservationStore.IsEmpty_Shipping() Then

                            AppLogger.LogMsg(LogLevel.Medium, "ThreadMain() ----- PEE_SHIP1")

                            FlushObservationQueue_Shipping(25)

                            Dim _thisTagBufferId As Integer = 0
                            Dim _thisTagObsBuffer As Observation = Nothing
                            Dim _thisTagObsRequest As CoreResponse = Nothing

                            'RETRY PEEK (until reply is no error)

                            While Not mTagObservationStore.IsEmpty_Shipping() AndAlso _maxObs <= 25
                                _maxObs += 1
                                If mTagObservationStore.PeekBufferFromDatabaseQueue_Shipping(_thisTagBufferId, _thisTagObsBuffer) Then
                                    LogObservation_ForSending_Shipping(_thisTagObsBuffer, _thisTagObsRequest)
                                    If Not _thisTagObsRequest Is Nothing AndAlso Not _thisTagObsRequest.IsError Then
                                        'CLEAR TAGOBS BUFFER
                                        mTagObservationStore.DeleteBufferFromDatabaseQueue_Shipping(_thisTagBufferId)

                                    End If
                                End If
                            End While

                        End If

                        ' _maxObs restarts at 0 here, so queue sends get their own limit of 26 per
                        ' queue.
                        If mTagObservationStore.IsEmpty() Then

                            'Send observations directly (be sure mObsQ only contains seen tags only.)
                            'Likely from a reconnect.
                            'RETRY PEEK (until reply is no error)

                            _maxObs = 0

                            ' Peek, then Dequeue on success: a read that fails stays at the head
                            ' of the queue and is tried again, and 26 failures end the pass with
                            ' it still queued.
                            While Not mObsQ.IsEmpty AndAlso _maxObs <= 25
                                _maxObs += 1
                                Dim _thisTagObsRequest As CoreResponse = Nothing
                                LogObservation_ForSending(mObsQ.Peek, _thisTagObsRequest)

                                If Not _thisTagObsRequest Is Nothing AndAlso Not _thisTagObsRequest.IsError Then
                                    mObsQ.Dequeue()
                                End If
                            End While

                        End If

                        ' Shipping twin of the block above, sending straight from mObsQ_Shipping
                        ' only when the shipping store is empty.
                        If mTagObservationStore.IsEmpty_Shipping() Then
                            'Send observations directly (be sure mObsQ only contains seen tags only.)
                            'Likely from a reconnect.
                            'RETRY PEEK (until reply is no error)

                            _maxObs = 0

                            While Not mObsQ_Shipping.IsEmpty AndAlso _maxObs <= 25
                                AppLogger.LogMsg(LogLevel.Medium, "ThreadMain() ----- PEE_SHIP4")

                                _maxObs += 1
                                Dim _thisTagObsRequest As CoreResponse = Nothing
                                LogObservation_ForSending_Shipping(mObsQ_Shipping.Peek, _thisTagObsRequest)

                                If Not _thisTagObsRequest Is Nothing AndAlso Not _thisTagObsRequest.IsError Then
                                    mObsQ_Shipping.Dequeue()
                                End If
                            End While

                        End If

                        ' Once connected, passes wait up to cErrCheckMsc instead of 5000 ms.
                        lWaitTime = cErrCheckMsc

                    End If

                    ' A timeout means no event arrived within lWaitTime; an idle connected link
                    ' therefore re-sends the status every lWaitTime ms.
                    If System.Threading.WaitHandle.WaitAny(lWaitHandles, lWaitTime, False) = WaitHandle.WaitTimeout Then

                        If Me.IsConnected Then

                            SetStationStatus()

                        End If

                    End If

                End If

            Catch ex As Exception

                ' Any exception is logged at low level and the loop continues; only ShutdownEvent
                ' ends it.
                AppLogger.LogMsg(LogLevel.Low, "CoreClientControl.ThreadMain()...EXCEPTION...caught {0}", ex)
            End Try
        Loop While Not (ThreadShutdown)

        ' Final logoff, after the shutdown path has moved the queues into the store.
        Logoff()
    End Sub

    ''' <summary>
    ''' Moves reads from mObsQ into the store's general queue in FIFO order and returns how many
    ''' moved. The test _q &lt;= numObs admits numObs + 1 reads: with numObs 25 and 30 reads queued,
    ''' 26 move and 4 stay.
    ''' </summary>
    Private Function FlushObservationQueue(ByVal numObs As Integer) As Integer
        Dim _q As Integer = 0

        While Not mObsQ.IsEmpty AndAlso _q <= numObs
            _q += 1

            mTagObservationStore.EnqueueObservationToDatabaseQueue(mObsQ.Dequeue)

        End While

        Return _q

    End Function

    ''' <summary>
    ''' Same as FlushObservationQueue, for mObsQ_Shipping and the store's shipping queue.
    ''' </summary>
    Private Function FlushObservationQueue_Shipping(ByVal numObs As Integer) As Integer
        Dim _q As Integer = 0

        While Not mObsQ_Shipping.IsEmpty AndAlso _q <= numObs
            _q += 1

            mTagObservationStore.EnqueueObservationToDatabaseQueue_Shipping(mObsQ_Shipping.Dequeue)

        End While

        Return _q

    End Function


    ''' <summary>
    ''' Sends one read under the same login and retry rules as Shipping_Upsert. It returns False
    ''' whenever the read was not accepted, including while disconnected, and the callers then keep
    ''' the read in the queue or the store.
    ''' </summary>
    Private Function LogObservation_ForSending(ByVal Obs As Observation, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing

        Try
            If Me.IsConnected Then

                SyncLock Me.mcClient
                    Reply = Me.mcClient.LogObservation(Me.mAuthToken, Obs)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.LogObservation(Me.mAuthToken, Obs)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            Logoff()
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        UpdateLastMessage(Reply)

        ' If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Shipping twin of LogObservation_ForSending: it calls LogObservation_Shipping on the service
    ''' and logs any exception before logging off.
    ''' </summary>
    Private Function LogObservation_ForSending_Shipping(ByVal Obs As Observation, ByRef Reply As CoreResponse) _
        As Boolean
        Reply = Nothing
        Try
            If Me.IsConnected Then

                SyncLock Me.mcClient
                    AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.LogObservation_ForSending_Shipping()...CALLING LogObservation_Shipping(...)")
                    Reply = Me.mcClient.LogObservation_Shipping(Me.mAuthToken, Obs)

                    If (Reply.ErrCode = ErrorCode.NotAuthorized AndAlso Login()) Then
                        Reply = Me.mcClient.LogObservation_Shipping(Me.mAuthToken, Obs)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "NOT CONNECTED")
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.LogObservation_ForSending_Shipping()...caught: {0}", ex.Message & vbCrLf & ex.ToString)

            Logoff()
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "NOT CONNECTED")
        End If

        UpdateLastMessage(Reply)

        ' If reply contains error, must store/keep in db.
        Return Not Reply.IsError
    End Function


    ''' <summary>
    ''' Depends only on the last login reply, which Logoff does not change. The lock is taken on the
    ''' object mAuthResponse referenced when the call was entered.
    ''' </summary>
    Private Function IsLoggedIn() As Boolean
        SyncLock mAuthResponse
            Return (Not mAuthResponse Is Nothing) AndAlso Not mAuthResponse.IsError
        End SyncLock
    End Function

    ''' <summary>
    ''' Overwrites the last code and message with every reply passed in, success included, so after
    ''' a success LastErrorCode holds the successful reply's code.
    ''' </summary>
    Private Sub UpdateLastMessage(ByVal Reply As CoreMessage)

        mLastErrorCode = Reply.ErrCode
        mLastErrorMessage = Reply.ErrMsg

    End Sub

    ''' <summary>
    ''' Subscribes under the lock on mcClient, as every other call on the channel is made: the
    ''' station already counts as connected, so a request can start before this call returns.
    ''' </summary>
    Private Function SubscribeToCallBacks() As Boolean

        Try

            SyncLock mcClient
                mcClient.Subscribe()
            End SyncLock
            Return True

        Catch ex As Exception
            ' A failed subscribe logs off and clears mcClient, so ThreadMain's next attempt starts
            ' with a restart.
            Logoff()
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Tells the service the station is leaving only while a login is live, then closes the
    ''' channel; a Faulted channel is aborted instead, since Close on it would throw. mcClient and
    ''' mAuthToken are cleared in every case, which makes IsConnected False; mAuthResponse is kept.
    ''' </summary>
    Private Sub Logoff()
        Try
            If mcClient IsNot Nothing Then

                If mcClient.State <> CommunicationState.Faulted Then
                    If Me.IsConnected Then
                        mcClient.Unsubscribe()
                        mcClient.StationLogOff(mAuthToken)
                    End If
                    mcClient.Close()
                Else
                    mcClient.Abort()
                End If

            End If
        Catch ex As Exception
            ' Any failure while closing falls back to Abort so the channel is released. Under Mono
            ' a client that never reached the service tries to connect again here and throws.
            Try
                mcClient.Abort()
            Catch abortEx As Exception
                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.Logoff()...Abort caught: {0}", abortEx.Message)
            End Try
        Finally
            mcClient = Nothing
        End Try

        mAuthToken = Nothing

    End Sub

    ''' <summary>
    ''' Expects mcClient to be set; if it is Nothing, the resulting exception lands in the catch,
    ''' which records NoResponse and requests a restart while leaving mAuthResponse as it was. It
    ''' returns True on success, and callers then retry their request with the new token.
    ''' </summary>
    Private Function Login() As Boolean
        Dim _success As Boolean = False

        Try

            ' Save errorcode
            Dim _PrevErrCode As ErrorCode = mAuthResponse.ErrCode

            ' The lock is on the reply being replaced, so an IsLoggedIn call that entered with the
            ' old object waits until the new reply is stored.
            SyncLock mAuthResponse

                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.Login(), to: {0} key: {1}", mcClient.Endpoint.Address.ToString(), "(hidden)")
                mAuthResponse = mcClient.AuthenticateStation(mActivationKey)

                _success = (Not mAuthResponse.IsError)
                ' Stored even when the reply is an error, so a failed login also replaces the
                ' previous token with whatever that reply holds.
                Me.mAuthToken = mAuthResponse.AuthToken

                ' Inform if error code has changed
                If _PrevErrCode <> mAuthResponse.ErrCode Then RaiseEvent AuthenticationChanged(Me, mAuthResponse)

                UpdateLastMessage(mAuthResponse)

                AppLogger.LogMsg(LogLevel.Medium, "CoreClientControl.Login()...AuthResponse.IsError: {0} AuthResponse.ErrMsg: {1}", mAuthResponse.IsError.ToString, mAuthResponse.ErrMsg)

            End SyncLock

        Catch ex As Exception
            Me.mLastErrorCode = ErrorCode.NoResponse
            Me.mLastErrorMessage = ex.Message
            mRestartEvent.Set()
        End Try

        Return _success

    End Function

    ''' <summary>
    ''' Sends the station status. After a NotAuthorized reply it logs in and sends once more, and
    ''' ignores the second reply, all under the lock on mcClient. Any exception requests a restart.
    ''' </summary>
    Private Sub SetStationStatus()

        Try

            SyncLock Me.mcClient
                ' Nothing is sent unless IsLoggedIn is True, because AndAlso stops first. Any
                ' first reply other than NotAuthorized ends the call.
                If Me.IsLoggedIn() AndAlso Me.mcClient.SetStationStatus(Me.mAuthToken, Me.mStationStatus).ErrCode = ErrorCode.NotAuthorized AndAlso Me.Login() Then
                    Me.mcClient.SetStationStatus(Me.mAuthToken, Me.mStationStatus)
                End If
            End SyncLock

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.High, "CoreClientControl.SetStationStatus()...caught")
            mRestartEvent.Set()
        End Try

    End Sub

End Class
