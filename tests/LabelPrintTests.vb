Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports RenroVo.Alderex.LabelPrint
Imports RenroVo.Alderex.TagStructure
Imports Xunit

''' <summary>
''' The station's main window as the program opens it, each test with a window of its own.
''' </summary>
<Collection("Core")>
Public Class LabelPrintTests
    Implements IClassFixture(Of StationFixture)
    Implements IDisposable

    ''' <summary>
    ''' Used only by the registration test, to ask the core service whether the station has reported
    ''' a status.
    ''' </summary>
    Private ReadOnly mCore As CoreFixture
    Private ReadOnly mStation As StationFixture
    ''' <summary>
    ''' Each test opens its own window here, and Dispose closes it so that no window is left over
    ''' for the next test.
    ''' </summary>
    Private mForm As frmMain

    ' 201 characters kept (with "Consignee:"), 161 dropped (with "DestZip"), then the rest.
    Private Shared ReadOnly Head As String = "^XA^FO30,30^FDShipper: Alderex^FS^FO30,80^FDConsignee:       Dock 7^FS".PadRight(201, "h"c)
    ''' <summary>
    ''' Dropped carries the DestZip value that the station shows in lblMessage and puts into the
    ''' pallet id, yet none of its 161 characters reach the printer. With Tail's 30 characters,
    ''' Label is 201 + 161 + 30 = 392 long, and the 362 of Head and Dropped are the minimum the
    ''' station's rewrite needs.
    ''' </summary>
    Private Shared ReadOnly Dropped As String = "^FX DestZip=30062 route".PadRight(161, "d"c)
    Private Const Tail As String = "^FO30,400^FDShip via LTL^FS^XZ"
    Private Shared ReadOnly Label As String = Head & Dropped & Tail

    ''' <summary>
    ''' xUnit builds a new instance for every test, so Configure runs again before each one and
    ''' resets the settings a test may have changed.
    ''' </summary>
    Public Sub New(Core As CoreFixture, Station As StationFixture)
        mCore = Core
        mStation = Station
        mStation.Configure()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing AndAlso Not mForm.IsDisposed Then
            mForm.Close()
            mForm.Dispose()
        End If
    End Sub

    Private Function SerialCount() As Integer
        Return Regex.Matches(mStation.Printer.Received, "Serial Number: ").Count
    End Function

    ''' <summary>
    ''' Uses at least, not exactly, so a print that arrives early or late doesn't make the polling
    ''' condition miss its moment.
    ''' </summary>
    Private Function Printed(Count As Integer) As Boolean
        Return SerialCount() >= Count
    End Function

    ''' <summary>
    ''' The password step always comes first, ahead of the caller's steps, in the list handed to
    ''' DialogDriver. The caller then reads back from Dialogs the titles and messages that were
    ''' shown, in order.
    ''' </summary>
    Private Function OpenOptions(Code As String, ParamArray OptionsSteps() As Action(Of Form)) As DialogDriver
        Dim _Steps As New List(Of Action(Of Form)) From {
            Sub(f)
                CType(f, frmEnterPassword).txtPassword.Text = Code
                CType(f, frmEnterPassword).btnOK.PerformClick()
            End Sub}
        _Steps.AddRange(OptionsSteps)
        Dim _Driver As New DialogDriver(_Steps.ToArray())
        ' PerformClick runs the menu handler on this thread and returns only after the dialogs it
        ' opened have closed. Only then is the driver disposed and returned.
        mForm.mnuOptions.PerformClick()
        _Driver.Dispose()
        Return _Driver
    End Function

    <Fact>
    Public Sub StartShowsStationListensAndLogs()
        ' The listener port is taken for the first 3 s: the station binds it once it is free.
        Dim _Busy As New TcpListener(IPAddress.Loopback, App.Configuration.ListenerPort)
        ' Binding the port first makes the station's first attempts to bind it fail.
        _Busy.Start()
        ' The timer fires once, after 3000 ms, and frees the port while StartStation is still
        ' retrying.
        Using _Free As New Threading.Timer(Sub(s) _Busy.Stop(), Nothing, 3000, Threading.Timeout.Infinite)
            mForm = mStation.StartStation()
        End Using
        Assert.Equal("Test Station", mForm.lblStationName.Text)
        ' The connection succeeds only if the station holds the port once the blocking listener
        ' has stopped.
        Using _Client As New TcpClient("127.0.0.1", App.Configuration.ListenerPort)
            Assert.True(_Client.Connected)
        End Using
        Dim _Log = IO.File.ReadAllText(RenleTro.Logger.FileLogger.LogFile)
        Assert.Contains("Alderex Label Printer (LP) started", _Log)
        Assert.Contains("Creating Core Control", _Log)
    End Sub

    <Fact>
    Public Sub LabelIsStampedWithASerialAndPrinted()
        mForm = mStation.StartStation()
        Dim _Before = mStation.Printer.Received.Length
        Dim _Count = SerialCount()
        StationFixture.SendLabel(App.Configuration.ListenerPort, Label)
        ' Polls until one more serial has been stamped than before the send.
        Assert.True(StationFixture.Pump(Function() Printed(_Count + 1)))
        ' The serial can arrive before the rest of the label, so this waits for the Tail as well
        ' before slicing.
        Assert.True(StationFixture.Pump(Function() mStation.Printer.Received.EndsWith(Tail)))
        Assert.Equal("Barcode or Printing? 30062", mForm.lblMessage.Text)

        ' Slicing at the earlier length keeps only what this test made the printer receive.
        Dim _Printed = mStation.Printer.Received.Substring(_Before)
        ' The index of "Consignee:" plus 17 (its 10 characters and the seven spaces after it)
        ' lands just before "Dock 7". That is where the serial goes.
        Dim _At = Head.IndexOf("Consignee:") + 17
        ' The anchored pattern requires exactly: Head up to that point, the serial, the rest of
        ' Head, then Tail. So the whole of Dropped must be gone.
        Dim _Match = Regex.Match(_Printed, "^" & Regex.Escape(Head.Substring(0, _At)) & "Serial Number: (3109 [0-9A-F]{24})" &
                                 Regex.Escape(Head.Substring(_At) & Tail) & "$")
        Assert.True(_Match.Success, _Printed)
        ' Group 1 holds "3109 " and the 24 hex digits, which are decoded back into tag fields.
        Dim _Tag = Alderex96.TryConvertTagHexToAlderex96(_Match.Groups(1).Value)
        ' Plant 3 is the same value that the options dialog shows in nudPlant.
        Assert.Equal(New Object() {Alderex96.FilterValues.Grouping, 3US, 2US, Alderex96.Tag_Type.Pallet_Tube, "030062"},
                     New Object() {_Tag.FilterValue, _Tag.Plant, _Tag.Station, _Tag.TagType, _Tag.PalletId})
    End Sub

    <Fact>
    Public Sub LabelsArrivingTogetherPrintOnceEachInOrder()
        mForm = mStation.StartStation()
        Dim _Before = mStation.Printer.Received.Length
        Dim _Count = SerialCount()
        StationFixture.SendLabel(App.Configuration.ListenerPort, Label)
        ' The pauses make the two labels reach the listener as separate sends.
        Threading.Thread.Sleep(1000)
        ' The second label differs only in its DestZip, so each serial shows which label it came
        ' from.
        StationFixture.SendLabel(App.Configuration.ListenerPort, Label.Replace("DestZip=30062", "DestZip=30071"))
        Threading.Thread.Sleep(1000)
        Assert.True(StationFixture.Pump(Function() Printed(_Count + 2)))
        ' Pumping on with a condition that never holds gives a duplicate print time to show up.
        ' The exact two-item comparison below would then fail.
        StationFixture.Pump(Function() False, 2)
        ' The pallet ids 030062 and 030071 end the serials, as ASCII hex.
        Assert.Equal({"303330303632", "303330303731"},
                     Regex.Matches(mStation.Printer.Received.Substring(_Before), "Serial Number: 3109 [0-9A-F]{12}([0-9A-F]{12})").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub OtherTextIsOnlyLogged()
        mForm = mStation.StartStation()
        Dim _Before = mStation.Printer.Received
        ' Holds "Consignee:" but no DestZip.
        StationFixture.SendLabel(App.Configuration.ListenerPort, "Consignee: nothing to print here, but over fifty chars")
        ' Holds DestZip but is far shorter than a label.
        StationFixture.SendLabel(App.Configuration.ListenerPort, "DestZip=30062 Consignee: short")
        ' Holding DestZip but shorter than 362 characters: the rewrite fails and is logged.
        StationFixture.SendLabel(App.Configuration.ListenerPort, "DestZip=30062 Consignee:".PadRight(300, "x"c))
        ' Waits, with 10 as the limit, until the log shows that line, so the texts have been
        ' handled before the printer output is checked.
        Assert.True(StationFixture.Pump(Function() IO.File.ReadAllText(RenleTro.Logger.FileLogger.LogFile).Contains("History file has 30 records."), 10))
        ' Extra pumping lets any late print arrive before the comparison.
        StationFixture.Pump(Function() False, 3)
        Assert.Equal(_Before, mStation.Printer.Received)
    End Sub

    <Fact>
    Public Sub ReprintSendsTheLastLabelAgain()
        mForm = mStation.StartStation()
        ' Clicked before any label in this test; the baseline count is taken after it, so whatever
        ' it sends isn't counted.
        mForm.btnReprint.PerformClick()
        Dim _Before = SerialCount()
        StationFixture.SendLabel(App.Configuration.ListenerPort, Label)
        Assert.True(StationFixture.Pump(Function() Printed(_Before + 1)))
        mForm.btnReprint.PerformClick()
        ' The reprint raises the serial count again, so the label it sends carries a serial as
        ' well.
        Assert.True(StationFixture.Pump(Function() Printed(_Before + 2)))
        Assert.True(StationFixture.Pump(Function() mStation.Printer.Received.EndsWith(Tail)))
    End Sub

    <Fact>
    Public Sub StatusFollowsThePrinter()
        ' Nothing listens on this address yet, so the new window must first report a fault.
        App.Configuration.PrinterIPAddress = "127.0.0.3"
        mForm = New frmMain()
        mForm.Show()
        Assert.True(StationFixture.Pump(Function() mForm.lblPrinterStatus.Text = "Printer Fault"), mForm.lblPrinterStatus.Text)
        Using _Printer As New PrinterStandIn(IPAddress.Parse("127.0.0.3"))
            Assert.True(StationFixture.Pump(Function() mForm.lblPrinterStatus.Text = "Printer Ready"), mForm.lblPrinterStatus.Text)
            Dim _States As New List(Of String)
            ' Every status text is recorded as it changes, so a brief "Printer Printing" is caught
            ' even if it has passed by the time a poll looks.
            AddHandler mForm.lblPrinterStatus.TextChanged, Sub() _States.Add(mForm.lblPrinterStatus.Text)
            StationFixture.SendLabel(App.Configuration.ListenerPort, Label)
            Assert.True(StationFixture.Pump(Function() _Printer.Received.EndsWith(Tail)))
            Assert.True(StationFixture.Pump(Function() _States.Contains("Printer Printing") AndAlso mForm.lblPrinterStatus.Text = "Printer Ready"))
        End Using
    End Sub

    <Fact>
    Public Sub StationRegistersWithCoreUnderThePrintersKey()
        mForm = mStation.StartStation()
        Assert.True(StationFixture.Pump(Function() mForm.lblCoreStatus.Text = "Connected"), mForm.lblCoreStatus.Text)
        ' The key is the Base64 of the UTF-8 bytes of the printer serial number and MAC address,
        ' joined by one space.
        Dim _Key = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(App.Configuration.PrinterSerialNbr & " " & App.Configuration.PrinterMAC_Addr))
        Assert.True(StationFixture.Pump(Function() mCore.Service.StatusOf(_Key).HasValue))
    End Sub

    <Fact>
    Public Sub WrongAccessCodeIsRefused()
        mForm = mStation.StartStation()
        ' The two CloseMessage steps dismiss the two messages that a wrong code brings up.
        Dim _Driver = OpenOptions("9999", DialogDriver.CloseMessage, DialogDriver.CloseMessage)
        Assert.Equal({"Configuration Entry", "Invalid configuration password entered.", "Invalid configuration accesss code."}, _Driver.Dialogs)
    End Sub

    <Fact>
    Public Sub OptionsShowAndSaveTheSettings()
        mForm = mStation.StartStation()
        Dim _Shown As New List(Of String)
        Using _NewPrinter As New PrinterStandIn(IPAddress.Parse("127.0.0.4"))
            OpenOptions(StationFixture.AccessCode,
                Sub(f)
                    Dim _Options = CType(f, frmOptions)
                    ' Records the fields as the dialog first shows them, before any edit.
                    _Shown.AddRange({_Options.txtStationName.Text, _Options.txtPrinterIPAddr.Text, _Options.txtCoreEndPointName.Text, _Options.nudPlant.Value.ToString()})
                    _Options.txtStationName.Text = "Dock Seven"
                    _Options.txtPrinterIPAddr.Text = "127.0.0.4"
                    _Options.btnOK.PerformClick()
                End Sub)
            Assert.Equal({"Test Station", "127.0.0.1", "netTcp_CoreMain", "3"}, _Shown)
            Assert.Equal("Dock Seven", mForm.lblStationName.Text)
            ' The saved settings are checked as add-key entries, with the station name stored
            ' under StationCode.
            Dim _File = IO.File.ReadAllText(IO.Path.Combine(Globals.BaseDirectory, "appconfig.Josn"))
            Assert.Contains("<add key=""StationCode"" value=""Dock Seven"" />", _File)
            Assert.Contains("<add key=""PrinterIPAddress"" value=""127.0.0.4"" />", _File)
            ' The station must connect to the new address without a restart.
            Assert.True(StationFixture.Pump(Function() _NewPrinter.Connections > 0 AndAlso mForm.lblPrinterStatus.Text = "Printer Ready"))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsRefuseBlankEndPointAndBadAddresses()
        mForm = mStation.StartStation()
        ' Each step first fills the three checked fields with valid values and then applies one
        ' change. An attempt can therefore fail only on the field it changes.
        Dim _SetAndOK = Function(Change As Action(Of frmOptions)) As Action(Of Form)
                            Return Sub(f)
                                       Dim _Options = CType(f, frmOptions)
                                       _Options.txtCoreEndPointName.Text = "netTcp_CoreMain"
                                       _Options.txtPrinterIPAddr.Text = "127.0.0.1"
                                       _Options.txtListenerIPAddr.Text = "127.0.0.1"
                                       Change(_Options)
                                       _Options.btnOK.PerformClick()
                                   End Sub
                        End Function
        ' After each refused attempt, CloseMessage dismisses the error and the same options dialog
        ' takes the next step. Its title is recorded again each time. The last attempt is valid
        ' and is saved.
        Dim _Driver = OpenOptions(StationFixture.AccessCode,
            _SetAndOK(Sub(o) o.txtCoreEndPointName.Text = " "), DialogDriver.CloseMessage,
            _SetAndOK(Sub(o) o.txtPrinterIPAddr.Text = "127.0.0.256"), DialogDriver.CloseMessage,
            _SetAndOK(Sub(o) o.txtListenerIPAddr.Text = "127.0.1"), DialogDriver.CloseMessage,
            _SetAndOK(Sub(o) o.txtStationName.Text = "Checked"))
        Assert.Equal({"Configuration Entry", "Galaxy Options", "RenroVo Core End Point Name cannot be blank", "Galaxy Options",
                      "Please fully specify the Printer IP Address", "Galaxy Options", "Please fully specify the Listener IP Address", "Galaxy Options"},
                     _Driver.Dialogs)
        ' Only the valid last attempt leaves its station name in the configuration.
        Assert.Equal("Checked", App.Configuration.StationCode)
    End Sub

    <Fact>
    Public Sub AccessCodeChangeIsCheckedSavedAndUsed()
        mForm = mStation.StartStation()
        Dim _Saved As String = Nothing
        ' Builds a step that opens the security part, fills the current code and both new entries,
        ' then asks to set the new code.
        Dim _Security = Function(Current As String, New1 As String, New2 As String) As Action(Of Form)
                            Return Sub(f)
                                       Dim _Options = CType(f, frmOptions)
                                       _Options.btnSecurity.PerformClick()
                                       _Options.txtCurrentPassword.Text = Current
                                       _Options.txtNewPassword1.Text = New1
                                       _Options.txtNewPassword2.Text = New2
                                       _Options.btnSetNewPassword.PerformClick()
                                   End Sub
                        End Function
        ' The first attempt gives a wrong current code, the second gives two new codes that
        ' differ, and the third is correct.
        Dim _Driver = OpenOptions(StationFixture.AccessCode,
            _Security("0000", "4321", "4321"), DialogDriver.CloseMessage,
            _Security(StationFixture.AccessCode, "4321", "4320"), DialogDriver.CloseMessage,
            Sub(f)
                _Security(StationFixture.AccessCode, "4321", "4321")(f)
                ' The file is read while the dialog is still open and is then cancelled. The
                ' assertion below therefore shows that setting the code saves it at once, without
                ' OK.
                _Saved = IO.File.ReadAllText(IO.Path.Combine(Globals.BaseDirectory, "appconfig.Josn"))
                f.DialogResult = DialogResult.Cancel
            End Sub)
        Assert.Equal({"Configuration Entry", "Galaxy Options", "Current password is wrong. Please re-enter the value.", "Galaxy Options", "New passwords must match.", "Galaxy Options"},
                     _Driver.Dialogs)
        ' The expected stored value is what the helper makes from "4321" with "xx".
        Dim _NewCode = RenleTro.Utility.Security.EncryptStringHMACSHA256AsBase64("4321", "xx")
        Assert.Equal(_NewCode, App.Configuration.InstalledResourceCode)
        Assert.Contains(_NewCode, _Saved)
        ' The new code opens the options dialog straight away, with no error message in between.
        Dim _Again = OpenOptions("4321", Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Equal({"Configuration Entry", "Galaxy Options"}, _Again.Dialogs)
    End Sub

    <Fact>
    Public Sub ExitClosesAndStopsEverything()
        mForm = mStation.StartStation()
        mForm.mnuExit.PerformClick()
        Assert.True(mForm.IsDisposed OrElse Not mForm.Visible)
        ' Polls, with 5 as the limit, until connecting to the listener port throws, which shows
        ' the listener has closed. A connection that succeeds is closed at once and counts as
        ' still listening.
        Assert.True(StationFixture.Pump(Function()
                                            Try
                                                Using _Client As New TcpClient("127.0.0.1", App.Configuration.ListenerPort)
                                                End Using
                                                Return False
                                            Catch ex As SocketException
                                                Return True
                                            End Try
                                        End Function, 5))
        For Each _Part In {"PrinterCtrl", "CoreControl"}
            ' Reflection reads the frmMain fields of those names, and both must be Nothing after
            ' Exit.
            Assert.Null(GetType(frmMain).GetField(_Part, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mForm))
        Next
    End Sub

    <Fact>
    Public Sub ExitDoesNotWaitForAPrinterThatNeverAnswers()
        ' A printer whose accept queue is full: connecting to it hangs for minutes.
        Dim _Hung As New TcpListener(IPAddress.Parse("127.0.0.5"), 9100)
        ' A backlog of 1, with the clients below, fills the accept queue.
        _Hung.Start(1)
        ' Four connects are begun and left pending, so the station's own connect to port 9100
        ' can't be accepted.
        Dim _Fillers = Enumerable.Range(0, 4).Select(Function(i) New TcpClient()).ToList()
        _Fillers.ForEach(Sub(c) c.BeginConnect("127.0.0.5", 9100, Nothing, Nothing))
        Try
            App.Configuration.PrinterIPAddress = "127.0.0.5"
            mForm = New frmMain()
            mForm.Show()
            ' Gives the window time to start its hanging connect before Exit is clicked.
            StationFixture.Pump(Function() False, 2)
            Dim _Watch = Stopwatch.StartNew()
            mForm.mnuExit.PerformClick()
            ' Exit must return within 20 s even though the printer connect never finishes.
            Assert.True(_Watch.Elapsed.TotalSeconds < 20, _Watch.Elapsed.ToString())
        Finally
            ' Runs even when the assertion fails, so the listener and pending clients don't
            ' outlive this test.
            _Hung.Stop()
            _Fillers.ForEach(Sub(c) c.Close())
        End Try
    End Sub

End Class
