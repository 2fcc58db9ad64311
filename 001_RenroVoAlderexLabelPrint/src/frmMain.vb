' Runs a label-print station window. Label text arrives over a TCP listener and is handed to the
' UI thread. There it is rewritten with a newly built serial number and destination zip, then sent
' to a network printer through PrinterControl. Printer state events drive the printer status label
' and, whenever the printer is idle or printing, rebuild a CoreClientControl whose connection and
' authentication events set the core status label, CoreAuth and LabelAck. Load starts the listener
' and then the printer link, and FormClosing shuts down printer, listener and core in that order.
' The last label is kept for the Reprint button, and a password-guarded options menu can change
' configuration and restart the printer link.
Imports RenleTro.Logger
Imports RenleTro.Alderex.Core
Imports RenleTro.RFID.EPCglobal.TDS
Imports System.ComponentModel
Imports RenleTro.Windows.Forms
Imports RenroVo.Alderex.TagStructure

Public Class frmMain

    Protected Enum SysState
        Startup = 0
        Initializing
        Ready
        Fault
    End Enum

    Protected Enum ScreenState
        Startup
        Ready
        Printing
    End Enum

    ''' <summary>
    ''' Mode history kept by ChangeMode; in this form only Idle (from the printer's Idle state) and
    ''' Printed (from the LabelPrinted event) are ever passed in.
    ''' </summary>
    Protected Enum RunModes
        Initializing 'power up
        Initialized
        Idle
        Printing
        Printed
        UpdateCore
        DisplayMessage
        PrintFailed
        Fault
    End Enum

    'private data members

    ' Used to control state based on the current run mode
    Private RunMode_New As RunModes
    ''' <summary>
    ''' Holds the mode that was current before the latest change.
    ''' </summary>
    Private RunScreen_New As RunModes
    ''' <summary>
    ''' Always set to the same value as RunMode_New.
    ''' </summary>
    Private RunSys_New As RunModes

    Private Alderex As Alderex96
    Private CoreControl As CoreClientControl
    ''' <summary>
    ''' Latest core connection state, read by the authentication handler to add a not-connected note
    ''' to the response.
    ''' </summary>
    Private CoreIsConnected As Boolean
    ''' <summary>
    ''' True when the last core authentication response had no error; only
    ''' CoreControl_OnAuthenticationChanged sets it.
    ''' </summary>
    Private LabelAck As Boolean
    Private CoreRegistered As Boolean
    Private CoreAuth As CoreAuthResponse
    Private PrinterCtrl As PrinterControl
    Private UpdateView As Boolean
    Private mQty As Integer
    Private mTagCount As Integer
    Private mValidDestinations As String
    Private mPallet As String

    Private TCP_Listener As MELLELIOTcpListener
    ''' <summary>
    ''' Label text being processed; the listener handler and Reprint write it before each
    ''' ProcessHistory_New call.
    ''' </summary>
    Private GALSANOR_RcvHistory_LastLabel As String
    Private GALSANOR_BafAltered As String
    Private GALSANOR_DestZip As String
    ''' <summary>
    ''' Copy of the last processed label text, replayed by Reprint.
    ''' </summary>
    Private mRainRcvHistory As String

    ''' <summary>
    ''' The message time-out is configured in seconds and converted to milliseconds, e.g. 5 becomes
    ''' 5000. A failure anywhere in startup is logged and the form still opens, possibly without a
    ''' listener or printer link.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Alderex96Factory.Register()

            ' Setup timer to display messages after specific time
            tmrClearMsg.Interval = App.Configuration.MessageTimeOut_Seconds * 1000

            ' Setup Logging
            If (App.Configuration.VerboseLoggingEnabled) Then
                AppLogger.Add(New FileLogger(LogLevel.Verbose))
            Else
                AppLogger.Add(New FileLogger(LogLevel.Error))
            End If

            ' Update display with station number
            lblStationName.Text = App.Configuration.StationCode

            StartSocketListener()

            'Start up the Printer communication
            AppLogger.LogMsgUncond(LogLevel.Verbose, "Alderex Label Printer (LP) started:" & My.Application.Info.Version.ToString)
            ' Core registration is not started here; it follows from printer state events handled
            ' in Printer_OnStateChange.
            StartPrinterCtrl()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text, ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' With a core connection present, closing blocks the UI thread for at least the 2.5 s sleep in
    ''' ShutdownCoreControl, plus the printer shutdown waits.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As CancelEventArgs) Handles Me.FormClosing

        ShutdownPrinterCtrl()

        ShutdownSocketListener()

        ShutdownCoreControl()

    End Sub

    ''' <summary>
    ''' Does nothing when the mode is unchanged, so a repeated Idle keeps the earlier previous mode
    ''' in RunScreen_New.
    ''' </summary>
    Protected Sub ChangeMode(ByVal newRunMode As RunModes)
        If newRunMode <> RunMode_New Then
            'remember past state of control
            RunScreen_New = RunMode_New
            RunMode_New = newRunMode
            RunSys_New = RunMode_New
        End If
    End Sub

    Private Sub UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The timer is stopped and started again, so each message stays for the full time-out.
    ''' </summary>
    Private Sub DisplayMessage(ByVal msg As String)
        lblMessage.Text = msg
        tmrClearMsg.Enabled = False
        tmrClearMsg.Enabled = True
        ' Lets the label repaint before the caller continues with blocking work such as sending to
        ' the printer.
        Application.DoEvents()
    End Sub

    Private Sub ClearMsg_Tick(sender As Object, e As EventArgs) Handles tmrClearMsg.Tick
        ' Disables itself so each message is cleared once rather than on every interval.
        tmrClearMsg.Enabled = False
        lblMessage.Text = String.Empty
    End Sub

#Region "TCP_Listener"


    Private Sub StartSocketListener()
        TCP_Listener = New MELLELIOTcpListener(App.Configuration.ListenerIPAddress, App.Configuration.ListenerPort)
        AddHandler TCP_Listener.ConnectionStatusChanged, AddressOf Listener_ConnectionStatusChanged
        AddHandler TCP_Listener.LabelReceived, AddressOf Listener_OnLabelReceived
        TCP_Listener.Start()
    End Sub

    Private Sub ShutdownSocketListener()
        ' Returns quietly when the listener was never created, e.g. if Load failed before
        ' StartSocketListener.
        If TCP_Listener Is Nothing Then Return
        RemoveHandler TCP_Listener.ConnectionStatusChanged, AddressOf Listener_ConnectionStatusChanged
        RemoveHandler TCP_Listener.LabelReceived, AddressOf Listener_OnLabelReceived
        TCP_Listener.Shutdown()
    End Sub


    Private Sub Listener_ConnectionStatusChanged(IsConnected As Boolean)
        Try
            If Me.InvokeRequired Then
                ' BeginInvoke queues the update and returns at once, so the listener thread is not
                ' held for a status change.
                Me.BeginInvoke(New MELLELIOTcpListener.ConnectionStatusChangedDelegate(AddressOf Listener_ConnectionStatusChanged), New Object() {IsConnected})
                Exit Sub
            End If
            If IsConnected Then
                ' The label's Tag holds a format string with a {0} slot for the status word.
                lblTCPStatus.Text = String.Format(lblTCPStatus.Tag.ToString, "Connected")
                lblTCPStatus.BackColor = Color.LightGreen
            Else
                lblTCPStatus.Text = String.Format(lblTCPStatus.Tag.ToString, "Failure")
                lblTCPStatus.BackColor = Color.Red
            End If
            Application.DoEvents()

        Catch ex As Exception
            MsgBox("Error with TCP connection status to Forklift. " & ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub Listener_OnLabelReceived(sender As Object, LabelText As String)
        Try
            If Me.InvokeRequired Then
                ' The label is handled on the UI thread, and the listener waits for it, so labels are
                ' processed one at a time in arrival order.
                Me.Invoke(New MELLELIOTcpListener.LabelReceivedDelegate(AddressOf Listener_OnLabelReceived), New Object() {sender, LabelText})
                Exit Sub
            End If

            GALSANOR_RcvHistory_LastLabel = LabelText

            Application.DoEvents()

            ProcessHistory_New()

        Catch ex As Exception
            MsgBox("There was an Exception trying to print label: " & ex.Message & vbCrLf & ex.ToString)
        End Try

    End Sub
#End Region
#Region "Printer Control"

    ''' <summary>
    ''' Works on the shared GALSANOR_RcvHistory_LastLabel, so callers set that field first. Every
    ''' exception is logged by the Catch below and nothing is sent, including a Nothing label or
    ''' Substring running past the end of a short label.
    ''' </summary>
    Private Sub ProcessHistory_New()

        Try
            If Not String.IsNullOrEmpty(GALSANOR_RcvHistory_LastLabel) Then
                AppLogger.LogMsg(LogLevel.Verbose, "BAF file recv: {0}", GALSANOR_RcvHistory_LastLabel)
            Else
                AppLogger.LogMsg(LogLevel.Verbose, "BAF file recv: {0}", "EMPTY")
            End If

            ' Keeps the text for Reprint; the comparison only skips assigning an identical value.
            If mRainRcvHistory <> GALSANOR_RcvHistory_LastLabel Then
                mRainRcvHistory = GALSANOR_RcvHistory_LastLabel

            End If

            Dim GALSANOR_FixedHistory As String

            'Get the Zip code out of the Label to send to printer
            If GALSANOR_RcvHistory_LastLabel.Length > 50 And GALSANOR_RcvHistory_LastLabel.Contains("DestZip") Then

                ' Skips the seven letters of DestZip plus one separator and takes five characters:
                ' with DestZip at index 120 the zip is read from 128 to 132.
                GALSANOR_DestZip = GALSANOR_RcvHistory_LastLabel.Substring(GALSANOR_RcvHistory_LastLabel.IndexOf("DestZip") + 8, 5)

                ' Keeps characters 0 to 200 and everything from index 362 (317 + 45) on, dropping
                ' the 161 in between; a label shorter than 362 characters makes Substring throw.
                GALSANOR_BafAltered = GALSANOR_RcvHistory_LastLabel.Substring(0, 201) & GALSANOR_RcvHistory_LastLabel.Substring(317 + 45)

                ' Insertion point 17 characters past the start of Consignee:, which is 7 past its
                ' end; if the text is absent IndexOf gives -1 and the serial goes in at index 16.
                Dim GALSANOR_ChangeConsignBlock As Integer = GALSANOR_BafAltered.IndexOf("Consignee:") + 17

                Dim AllowPrintTime As System.DateTime = Now

                ' Built fresh on each call from the current time. Seconds are cut to tens, e.g. 47
                ' s gives 4, so that argument runs 0 to 5.
                Alderex = New Alderex96(Alderex96.FilterValues.Shipping_Case, App.Configuration.PlantValue, App.Configuration.StationValue, AllowPrintTime.Hour, AllowPrintTime.Minute, AllowPrintTime.Second \ 10, App.Configuration.TagType, GALSANOR_DestZip)

                Dim SerialFormat As String = "Serial Number: {0}"

                Dim SerialHex As String = Alderex.GetHexStringFull

                ' Removes every occurrence of that text from the hex string, not just a leading
                ' one.
                SerialHex = SerialHex.Replace("0xC080", "")

                Dim SerialText As String = String.Format(SerialFormat, SerialHex)


                ' Inserts rather than replaces, so the altered label grows by the length of
                ' SerialText.
                GALSANOR_FixedHistory = GALSANOR_BafAltered.Substring(0, GALSANOR_ChangeConsignBlock) & SerialText & GALSANOR_BafAltered.Substring(GALSANOR_ChangeConsignBlock)

                PrinterLabel.BuildLabelFormatTEST(SerialHex, GALSANOR_DestZip)

                DisplayMessage("Barcode or Printing? " & GALSANOR_DestZip)
                Application.DoEvents()

                ' The rewritten label text, with serial inserted, is what goes to PrinterControl
                ' here.
                PrinterCtrl.SendLabelFormat(GALSANOR_FixedHistory)

            Else
                ' Reached when the text is 50 characters or shorter or lacks DestZip; the logged
                ' number is its character count.
                AppLogger.LogMsg(LogLevel.Info, "History file has {0} records.", GALSANOR_RcvHistory_LastLabel.Length.ToString)

            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text,
                                             ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the printer link from the configured printer IP address and hooks all four events
    ''' before Start, so events raised during startup reach the handlers.
    ''' </summary>
    Private Sub StartPrinterCtrl()

        Try
            Dim zCfg As ZebraConfig

            zCfg = New ZebraConfig(App.Configuration.PrinterIPAddress, False)
            PrinterCtrl = New PrinterControl(zCfg)

            AddHandler PrinterCtrl.ConnectionStatusChanged, AddressOf Printer_OnConnectionStatusChanged
            AddHandler PrinterCtrl.LabelPrinted, AddressOf Printer_OnLabelPrinted
            AddHandler PrinterCtrl.PrintQueueEmpty, AddressOf Printer_OnPrintQueueEmpty
            AddHandler PrinterCtrl.StateChange, AddressOf Printer_OnStateChange

            PrinterCtrl.Start()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text,
                                             ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Waits in bounded steps: up to 2000 ms in ShutdownWithWait, up to 2500 ms more in
    ''' WaitForShutdown plus a 500 ms sleep, then a forced Shutdown if still running. Setting
    ''' PrinterCtrl to Nothing is how mnuOptions_Click tells a restart is due.
    ''' </summary>
    Private Sub ShutdownPrinterCtrl()

        Try
            RemoveHandler PrinterCtrl.ConnectionStatusChanged, AddressOf Printer_OnConnectionStatusChanged
            RemoveHandler PrinterCtrl.LabelPrinted, AddressOf Printer_OnLabelPrinted
            RemoveHandler PrinterCtrl.PrintQueueEmpty, AddressOf Printer_OnPrintQueueEmpty
            RemoveHandler PrinterCtrl.StateChange, AddressOf Printer_OnStateChange
            If PrinterCtrl IsNot Nothing Then
                PrinterCtrl.ShutdownWithWait(2000)
            End If
            ' Waits once more, then sleeps 500 ms if WaitForShutdown did not report completion.
            If PrinterCtrl IsNot Nothing AndAlso Not PrinterCtrl.WaitForShutdown(2500) Then
                System.Threading.Thread.Sleep(500)
            End If
            If PrinterCtrl IsNot Nothing AndAlso PrinterCtrl.IsRunning Then
                PrinterCtrl.Shutdown()
            End If
            PrinterCtrl = Nothing
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text,
                                             ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' UpdatePrinterState writes the same label, so whichever printer event ran last decides the
    ''' text shown.
    ''' </summary>
    Private Sub Printer_OnConnectionStatusChanged(ByVal pPrinter As PrinterControl, ByVal pConnected As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New PrinterControl.ConnectionStatusChangedDelegate(AddressOf Printer_OnConnectionStatusChanged), New Object() {pPrinter, pConnected})
            Exit Sub
        End If
        UpdatePrinterStatus()

    End Sub

    Private Sub Printer_OnStateChange(sender As PrinterControl, State As PrinterControl.CtrlState)
        Try

            If Me.InvokeRequired Then
                Me.BeginInvoke(New PrinterControl.StateChangeDelegate(AddressOf Printer_OnStateChange), New Object() {sender, State})
                Exit Sub
            End If

            UpdatePrinterState(State)

            ' Each Idle or PrintingLabel state rebuilds the core connection, passing the
            ' configured serial and MAC. When a connection already exists, this includes a 500 ms
            ' pause on the UI thread.
            If State = PrinterControl.CtrlState.Idle Or State = PrinterControl.CtrlState.PrintingLabel Then
                RegisterPrinter(App.Configuration.PrinterSerialNbr & " " & App.Configuration.PrinterMAC_Addr)

            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "{0}",
                             ex.Message & vbCrLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Maps each controller state to text and colours; any state not listed falls to Case Else and
    ''' shows red.
    ''' </summary>
    Private Sub UpdatePrinterState(state As PrinterControl.CtrlState)
        Try
            Dim stateText As String = "???"
            Dim foreColor As Color = Color.Black
            Dim bkColor As Color = Color.Yellow
            Select Case state
                Case PrinterControl.CtrlState.Initializing
                    stateText = "Starting.."
                    foreColor = Color.Black
                    bkColor = Color.Yellow
                Case PrinterControl.CtrlState.Stopped
                    stateText = "Stopped"
                    foreColor = Color.White
                    bkColor = Color.Red
                Case PrinterControl.CtrlState.Faulted
                    stateText = "Fault"
                    foreColor = Color.White
                    bkColor = Color.Red
                Case PrinterControl.CtrlState.Idle
                    stateText = "Ready"
                    foreColor = Color.Black
                    bkColor = Color.LightGreen
                    ' Reaching Idle is what returns the run mode to Idle after a Printed event.
                    ChangeMode(RunModes.Idle)
                Case PrinterControl.CtrlState.PrintingLabel
                    stateText = "Printing"
                    foreColor = Color.Black
                    bkColor = Color.Green
                Case Else
                    stateText = "{Need To Add}"
                    foreColor = Color.White
                    bkColor = Color.Red
            End Select

            lblPrinterStatus.Text = "Printer " & stateText
            lblPrinterStatus.ForeColor = foreColor
            lblPrinterStatus.BackColor = bkColor

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text,
                                             ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region
#Region "Core"

    Private Sub UpdatePrinterStatus()
        Try
            Dim isConnected As Boolean = False
            ' A Nothing PrinterCtrl counts as not connected, e.g. after ShutdownPrinterCtrl.
            If PrinterCtrl IsNot Nothing Then
                isConnected = PrinterCtrl.IsConnected
            End If
            Dim status As String = String.Format("Printer ({0})", If(isConnected, "Connected", "Not Connected"))
            lblPrinterStatus.Text = status
            lblPrinterStatus.ForeColor = If(isConnected, Color.Black, Color.White)
            lblPrinterStatus.BackColor = If(isConnected, Color.LightGreen, Color.Red)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text,
                                             ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub Printer_OnPrintQueueEmpty(ByVal pPrinter As PrinterControl)
        'Don't care if the print queue is empty
    End Sub

    ''' <summary>
    ''' Not marshalled to the UI thread; it only changes the mode fields.
    ''' </summary>
    Private Sub Printer_OnLabelPrinted(ByVal pPrinter As PrinterControl)
        ChangeMode(RunModes.Printed)
    End Sub

    ''' <summary>
    ''' Any existing core connection loses its handlers and is shut down before a replacement
    ''' starts, with 500 ms between the two.
    ''' </summary>
    Private Sub RegisterPrinter(ByVal pPrinterInfo As String)
        Try
            If CoreControl IsNot Nothing Then
                RemoveHandler CoreControl.ConnectionStatusChanged, AddressOf CoreControl_OnConnectionStatusChanged
                RemoveHandler CoreControl.AuthenticationChanged, AddressOf CoreControl_OnAuthenticationChanged
                CoreControl.Shutdown()
                System.Threading.Thread.Sleep(500)
                CoreControl = Nothing
            End If
            AppLogger.LogMsg(LogLevel.Verbose, "Creating Core Control for '{0}' connection to '{1}'", Me.Name, App.Configuration.CoreEndPointName)
            ' pPrinterInfo is the printer serial and MAC joined by a space, as passed from
            ' Printer_OnStateChange.
            CoreControl = New CoreClientControl(App.Configuration.CoreEndPointName, pPrinterInfo)
            AddHandler CoreControl.ConnectionStatusChanged, AddressOf CoreControl_OnConnectionStatusChanged
            AddHandler CoreControl.AuthenticationChanged, AddressOf CoreControl_OnAuthenticationChanged
            AppLogger.LogMsg(LogLevel.Verbose, "Core Control start")

            CoreControl.Start()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "{0}", ex.Message & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike RegisterPrinter, this waits up to 2000 ms and then always sleeps 2500 ms before the
    ''' final Shutdown.
    ''' </summary>
    Private Sub ShutdownCoreControl()

        Try
            If CoreControl IsNot Nothing Then
                RemoveHandler CoreControl.ConnectionStatusChanged, AddressOf CoreControl_OnConnectionStatusChanged
                RemoveHandler CoreControl.AuthenticationChanged, AddressOf CoreControl_OnAuthenticationChanged
                CoreControl.ShutdownWithWait(2000)
                System.Threading.Thread.Sleep(2500)
                CoreControl.Shutdown()
            End If
            CoreControl = Nothing
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "{0}", ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub CoreControl_OnConnectionStatusChanged(ByVal pPrinter As Object, ByVal pConnected As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New CoreClientControl.ConnectionStatusChangedDelegate(AddressOf CoreControl_OnConnectionStatusChanged), New Object() {pPrinter, pConnected})
                Exit Sub
            End If

            ' Stored so a later authentication response can be marked when the socket is down.
            CoreIsConnected = pConnected
            If CoreIsConnected Then
                lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, "Connected")
                lblCoreStatus.BackColor = Color.LightGreen
            Else
                lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, "Failure")
                lblCoreStatus.BackColor = Color.Red
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CoreControl_OnAuthenticationChanged(ByVal pPrinter As Object, ByVal pAuthResponse As CoreAuthResponse)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New CoreClientControl.AuthenticationChangedDelegate(AddressOf CoreControl_OnAuthenticationChanged), New Object() {pPrinter, pAuthResponse})
                Exit Sub
            End If

            ' A Nothing response is replaced by an error response built here, so later steps can
            ' read ErrMsg and IsError.
            If (pAuthResponse Is Nothing) Then
                pAuthResponse = New CoreAuthResponse(ErrorCode.INVALID_CtrlState, "Core.Auth is Nothing")
            End If

            If Not CoreIsConnected Then
                ' Appends to the response object itself, so the note is part of what is stored in
                ' CoreAuth.
                pAuthResponse.ErrMsg &= " Socket is NOT connected"
            End If

            CoreAuth = pAuthResponse

            LabelAck = Not pAuthResponse.IsError
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region " menu "

    ''' <summary>
    ''' Resends the stored label through the same path; the serial is rebuilt from the current time
    ''' rather than reused.
    ''' </summary>
    Private Sub Reprint_Click(sender As Object, e As EventArgs) Handles btnReprint.Click
        If Not String.IsNullOrEmpty(mRainRcvHistory) Then

            GALSANOR_RcvHistory_LastLabel = mRainRcvHistory
            ProcessHistory_New()

        End If
    End Sub

    Private Sub btnMenu_Click(sender As Object, e As EventArgs) Handles btnMenu.Click
        ' Opens the menu at the button's top-left corner in screen coordinates, growing up and to
        ' the right.
        cmsMenu.Show(btnMenu.PointToScreen(New Point(0, 0)), ToolStripDropDownDirection.AboveRight)
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuOptions_Click(sender As Object, e As EventArgs) Handles mnuOptions.Click
        Try
            Dim Cancelled As Boolean = False
            ' The installed resource code from configuration is the stored value the entry is
            ' compared with.
            Dim bValidPWEntered As Boolean = CheckPasswordEntry(App.Configuration.InstalledResourceCode, Cancelled)
            If bValidPWEntered Then

                ' Always False here, since this branch runs only after a valid password.
                Dim StartRequestEntry As Boolean = Not bValidPWEntered


                Using frm As New frmOptions(StartRequestEntry)
                    Dim lastPrinterIPAddress As String = App.Configuration.PrinterIPAddress
                    frm.ShowDialog()
                    ' The printer link restarts only when the dialog leaves a different printer
                    ' address in configuration.
                    If lastPrinterIPAddress <> App.Configuration.PrinterIPAddress Then
                        ShutdownPrinterCtrl()
                        ' PrinterCtrl is Nothing after a completed shutdown; if shutdown threw, it
                        ' stays set and no restart happens.
                        If PrinterCtrl Is Nothing Then StartPrinterCtrl()
                    End If
                End Using
                'Update displayed station
                lblStationName.Text = App.Configuration.StationCode
                Application.DoEvents()

            ElseIf Not Cancelled Then
                ' Shown whenever the check returns False without a Cancel, also after the warning
                ' CheckPasswordEntry already displayed.
                BigMessageBox.Show("Invalid configuration accesss code.", Nothing, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, 0)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text, ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region
#Region "options"

    ''' <summary>
    ''' The entered password goes through EncryptStringHMACSHA256AsBase64 with the key the
    ''' Security page uses and is compared with the stored string. Cancelled is set only when the
    ''' dialog does not return OK. Any exception returns False.
    ''' </summary>
    Protected Function CheckPasswordEntry(ByVal EncryptedValidPassword As String, Optional ByRef Cancelled As Boolean = False) As Boolean
        Dim RtnVal As Boolean = False

        Try
            Using frm As New frmEnterPassword()
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If RenleTro.Utility.Security.EncryptStringHMACSHA256AsBase64(frm.Password, "xx") = EncryptedValidPassword Then
                        RtnVal = True
                    Else
                        MessageBox.Show("Invalid configuration password entered.", "Configuration Entry", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    ' A wrong password leaves Cancelled as passed in, so callers start it as
                    ' False.
                    Cancelled = True
                End If
            End Using

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "{0} ERROR: {1}", Me.Text, ex.Message & vbCrLf & ex.ToString)
        End Try
        Return RtnVal
    End Function

#End Region
End Class
