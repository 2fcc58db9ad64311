Imports RenleTro.Windows.Forms, System.Windows, RenleTro.Logger, System.Threading, RenleTro
Imports RenroVo.Alderex.TagStructure
Imports RenroVo.Alderex.LabelPrint.Engine


Public Class frmOptions

  Dim mValidator As FormValidator


  Dim SelectedTab As TabPage = Nothing
  Dim mViewOnly As Boolean = False
  ''' <summary>
  ''' Create an instnace of the form to configure application settings
  ''' </summary>
  Public Sub New(ByVal ViewOnly As Boolean)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    mViewOnly = ViewOnly
  End Sub ' New

  ''' <summary>
  ''' Form is loading
  ''' </summary>
  ''' <param name="e">Event arguments</param>
  Protected Overrides Sub OnLoad(e As EventArgs)


    MyBase.OnLoad(e)

    ' lblVersion.Tag holds the format string "Version {0}".
    lblVersion.Text = String.Format(lblVersion.Tag.ToString(), My.Application.Info.Version.ToString())

    'Disable all tabs
    For Each p As Control In tbcPanels.TabPages
      ' In view-only mode every page is disabled, so none of its controls can be edited.
      p.Enabled = Not mViewOnly
    Next
    ' Cleared so the UpdateTab guard does not skip the first selection, even though the designer
    ' already selects index 0.
    SelectedTab = Nothing
    'Show the deafult panel
    AssignMenuColor(btnGeneral)
    UpdateTab(btnGeneral)

    ' Initialize Validator
    mValidator = New FormValidator
    AddHandler mValidator.MovingFocusToControl, AddressOf mValidator_MovingFocusToControl


    'Display the current configuration values
    DisplayConfiguration()

  End Sub

  Private Sub btnSetNewPassword_Click(sender As Object, e As System.EventArgs) Handles btnSetNewPassword.Click

    ' The password is checked by comparing HMAC-SHA256 Base64 values. The same key must be used
    ' where the new value is stored, or no password will match afterwards.
    If RenleTro.Utility.Security.EncryptStringHMACSHA256AsBase64(txtCurrentPassword.Text, "xx") = App.Configuration.InstalledResourceCode Then
      If txtNewPassword1.Text = txtNewPassword2.Text Then
        App.Configuration.InstalledResourceCode = RenleTro.Utility.Security.EncryptStringHMACSHA256AsBase64(txtNewPassword1.Text, "xx")
        ' Writes the configuration at once, so a password change is kept even if the dialog is
        ' then cancelled.
        App.Configuration.Write()
        txtCurrentPassword.Text = Nothing
        txtNewPassword1.Text = Nothing
        txtNewPassword2.Text = Nothing
      Else
        BigMessageBox.Show("New passwords must match.", "Security", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0)
      End If
    Else
      BigMessageBox.Show("Current password is wrong. Please re-enter the value.", "Security", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0)
    End If

  End Sub

  Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
    ' When validation fails, DialogResult is left unset, so the dialog stays open.
    If ValidateSettings() Then
      ' Has everything been validated?
      Call StoreConfiguration()
      DialogResult = Forms.DialogResult.OK
    End If


  End Sub

  Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
    DialogResult = Forms.DialogResult.Cancel
  End Sub

  Public Sub mValidator_MovingFocusToControl(Ctrl As Control)
    ' Only a control placed directly on a TabPage selects its page. For a control inside a
    ' GroupBox, Parent is not a TabPage, so this passes Nothing and the tab stays as it is.
    UpdateTab(TryCast(Ctrl.Parent, TabPage), Nothing)
  End Sub ' mValidator_MovingFocusToControl

  ''' <summary>
  ''' Display the configuration data on the form
  ''' </summary>
  Private Sub DisplayConfiguration()
    ' NumericUpDown.Value throws when a stored value lies outside the designer range. The ranges
    ' are: time out 2-20, port 256-65535, plant 1-15, station 1-7, tag type 1-63.
    nudMsgTimeOut.Value = App.Configuration.MessageTimeOut_Seconds
    ' Must run after mValidator is created in OnLoad. ValidateSettings can only check controls
    ' registered here.
    mValidator.AddNotBlank(txtCoreEndPointName, App.Configuration.CoreEndPointName)
    mValidator.AddIPAddress(txtListenerIPAddr, App.Configuration.ListenerIPAddress)
    mValidator.AddIPAddress(txtPrinterIPAddr, App.Configuration.PrinterIPAddress)
    cbEnableVerboseLogging.Checked = App.Configuration.VerboseLoggingEnabled
    nudPort.Value = App.Configuration.ListenerPort

    nudPlant.Value = App.Configuration.PlantValue
    nudStation.Value = App.Configuration.StationValue
    nudTagType.Value = App.Configuration.TagType
    txtStationName.Text = App.Configuration.StationCode


  End Sub ' DisplayConfiguration


  ''' <summary>
  ''' Validate the input on the form
  ''' </summary>
  ''' <returns>True when the values on the form are valid; False otherwise</returns>
  Private Function ValidateSettings() As Boolean

    Dim retval As Boolean = False

    ' The checks run in order and only the first failure is reported.
    If Not mValidator.IsControlValid(txtCoreEndPointName) Then
      BigMessageBox.Show("RenroVo Core End Point Name cannot be blank", "Invalid Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)

      tbcPanels.SelectedTab = tbcPanels.TabPages("tabComponets")
      txtCoreEndPointName.Select()
    ElseIf Not mValidator.IsControlValid(txtPrinterIPAddr) Then
      BigMessageBox.Show("Please fully specify the Printer IP Address", "Invalid Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)

      tbcPanels.SelectedTab = tbcPanels.TabPages("tabComponets")
      txtPrinterIPAddr.Select()
    ElseIf Not mValidator.IsControlValid(txtListenerIPAddr) Then
      BigMessageBox.Show("Please fully specify the Listener IP Address", "Invalid Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)

      tbcPanels.SelectedTab = tbcPanels.TabPages("tabComponets")
      txtListenerIPAddr.Select()
    Else
      retval = True
    End If

    Return retval

  End Function ' ValidateSettings

  ''' <summary>
  ''' Save the values on the form in the configuration
  ''' </summary>
  Private Sub StoreConfiguration()
    Try
      App.Configuration.MessageTimeOut_Seconds = CType(nudMsgTimeOut.Value, Integer)
      App.Configuration.CoreEndPointName = txtCoreEndPointName.Text
      App.Configuration.ListenerIPAddress = txtListenerIPAddr.Text
      App.Configuration.PrinterIPAddress = txtPrinterIPAddr.Text
      App.Configuration.ListenerPort = CType(nudPort.Value, Integer)
      App.Configuration.VerboseLoggingEnabled = cbEnableVerboseLogging.Checked

      App.Configuration.PlantValue = CType(nudPlant.Value, Integer)
      App.Configuration.StationValue = CType(nudStation.Value, Integer)
      App.Configuration.TagType = CType(nudTagType.Value, Integer)
      App.Configuration.StationCode = txtStationName.Text

      ' Persist the settings to disk
      App.Configuration.Write()

    Catch ex As Exception
      ' Exceptions from the assignments or from Write are logged and shown here and are not
      ' rethrown.
      AppLogger.LogMsg(LogLevel.ERR, "Error storing configuration: {0}", ex.Message & vbCrLf & ex.ToString())
      BigMessageBox.Show("Error storing configuration data: " & ex.Message,
             "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)

    End Try
  End Sub ' StoreConfiguration


  ''' <summary>
  ''' Select the tab that belongs to a menu button
  ''' </summary>
  ''' <param name="ButtonMenu">Menu button whose tab should be shown</param>
  Private Sub UpdateTab(ByVal ButtonMenu As Button)
    If ButtonMenu IsNot Nothing Then
      ' Maps a menu button to its page by swapping the "btn" prefix for "tab", e.g. "btnGeneral"
      ' gives "tabGeneral". btnComponets pairs with tabComponets, so a button and its page must be
      ' renamed together.
      Dim tab As TabPage = TryCast(GetControl(tbcPanels, "tab" & ButtonMenu.Name.Substring(3)), TabPage)
      UpdateTab(tab, ButtonMenu)
    End If
  End Sub ' UpdateTab

  ''' <summary>
  ''' Update the caption to reflect the content of the selected tab
  ''' </summary>
  ''' <param name="tab">
  ''' TabPage representing the newly selected tab. If Nothing, or if it is
  ''' already the selected tab, nothing changes.
  ''' </param>
  ''' <param name="ButtonMenu">
  ''' Menu button for the tab. If Nothing, the button is looked up by name.
  ''' </param>
  Private Sub UpdateTab(ByVal tab As TabPage, ByVal ButtonMenu As System.Windows.Forms.Button)
    ' Reselecting the current tab is a no-op, so the caption is only rewritten on a real change.
    If tab IsNot Nothing AndAlso Not tab.Equals(SelectedTab) Then
      tbcPanels.SelectedTab = tab
      SelectedTab = tab

      If ButtonMenu Is Nothing Then
        ButtonMenu = GetButtonForTab(tlpMenu, GetButtonNameForTab(tab))
      End If
      If ButtonMenu IsNot Nothing Then
        lblOptionName.Text = ButtonMenu.Text & " Options"
      Else
        lblOptionName.Text = "Options"
      End If
    End If
  End Sub ' UpdateTab


  ''' <summary>
  ''' Identify the button corresponding to a tab
  ''' </summary>
  Private Function GetButtonForTab(ByVal ButtonMenus As TableLayoutPanel, ByVal TabName As String) As Button
    If ButtonMenus Is Nothing Then
      Return Nothing
    End If
    Return TryCast(GetControl(ButtonMenus, TabName), Button)
  End Function ' GetButtonForTab

  ''' <summary>
  ''' Recursively iterate over a control tree, locating a control by name
  ''' </summary>
  ''' <param name="ctl">Container control where the search should occur</param>
  ''' <param name="ctlName">Name of the control to locate</param>
  ''' <returns>Reference to the control; null on error id not found </returns>
  Private Function GetControl(ByVal ctl As Control, ByVal ctlName As String) As Control

    ' Direct children are checked before any level below, so a nearer control wins over a deeper
    ' one with the same name.
    For Each c As Control In ctl.Controls
      If c.Name = ctlName Then
        Return c
      End If
    Next

    For Each c As Control In ctl.Controls
      Dim found = GetControl(c, ctlName)
      If found IsNot Nothing Then
        Return found
      End If
    Next
    Return Nothing

  End Function ' GetControl

  Private Function GetButtonNameForTab(ByVal tab As TabPage) As String
    ' Inverse of the button-to-tab mapping: "tabSecurity" gives "btnSecurity".
    Return "btn" & tab.Name.Substring(3)
  End Function ' GetButtonNameForTab


  Private Sub ButtonMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneral.Click, _
    btnComponets.Click, btnSecurity.Click
    Dim b As Button = TryCast(sender, Button)
    AssignMenuColor(b)
  End Sub


  Private Sub AssignMenuColor(ByVal ButtonMenu As Button)
    ' Every control in tlpMenu must be a Button, or this loop throws InvalidCastException.
    For Each b As Button In tlpMenu.Controls
      b.BackColor = SystemColors.Control
    Next

    If ButtonMenu IsNot Nothing Then
      ButtonMenu.BackColor = Color.LightGreen
      ' Colouring a button also switches to its tab, so the click handler needs nothing more.
      UpdateTab(ButtonMenu)
    End If
  End Sub



  ''' <summary>
  ''' Drop the seconds from a time span for display purposes
  ''' </summary>
  Private Shared Function DropSeconds(ByVal TimeSpan As System.TimeSpan) As System.TimeSpan
    Return New System.TimeSpan(TimeSpan.Hours, TimeSpan.Minutes, 0)
  End Function ' DropSeconds

  Private Sub oskbOptions_Load(sender As Object, e As EventArgs) Handles oskbOptions.Load
    ' Places the keyboard just below the form's bottom-left corner.
    oskbOptions.PositionKeyboard(Me.Left, Me.Top + Me.Height)
  End Sub

  Private Sub txtSQLConnectionString_GotFocus(sender As Object, e As EventArgs) Handles txtSQLConnectionString.GotFocus, txtNewPassword1.GotFocus, txtNewPassword2.GotFocus, txtCurrentPassword.GotFocus, txtCoreEndPointName.GotFocus
  End Sub

  Private Sub cbEnableVerboseLogging_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbEnableVerboseLogging.CheckedChanged
    ' Image 0 marks checked and image 1 unchecked, matching the designer's starting index of 1.
    If cbEnableVerboseLogging.Checked Then
      cbEnableVerboseLogging.ImageIndex = 0
    Else
      cbEnableVerboseLogging.ImageIndex = 1
    End If
  End Sub
End Class ' frmOptions
