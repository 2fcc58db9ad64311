' Holds the label-print application's settings as typed properties on a Westwind AppConfiguration
' subclass. The constructor fills every property from the private Default constants. The provider
' built in OnCreateDefaultProvider then binds the object to a file under Globals.BaseDirectory, so
' a value loaded from that file replaces the matching default.
Option Explicit On 
Option Strict On
Imports Westwind.Utilities.Logging
Imports Westwind.Utilities.Configuration

Public Class AppConfig : Inherits AppConfiguration

    Friend Const AppName As String = "RenroVo.Alderex.LabelPrint"
    Private Const DefaultVerboseLoggingEnabled As Boolean = False
    Private Const DefaultInstalledResourceCode As String = "YOUR_INSTALLED_RESOURCE_CODE"
    Private Const DefaultPortalObservationsPurgeDays As Integer = 180
    Private Const DefaultObservationLogPurgeDays As Integer = 180

    Private Const DefaultCoreEndPointName As String = "netTcp_CoreMain"

    Private Const DefaultPrinterIPAddress As String = "172.16.0.5"
    Private Const DefaultMessageTimeOut_Seconds As Integer = 10
    Private Const DefaultPrinterSerialNbr As String = "18J184900979"
    Private Const DefaultPrinterMAC_Addr As String = "00074D90F0D6"
    Private Const DefaultListenerIPAddress As String = "192.168.10.200"
    Private Const DefaultListenerPort As Integer = 51998
    Private Const DefaultWriteTimeOut_sec As Integer = 60
    Private Const DefaultOverrideProduct As Boolean = False

    Private Const DefaultPlantCode As String = "Adairsville"
    Private Const DefaultPlantValue As Integer = 1

    Private Const DefaultStationCode As String = "Label Print 1"
    Private Const DefaultStationValue As Integer = 1

    Private Const DefaultTagType As Integer = 1

    ''' <summary>
    ''' Each public property is one persisted setting, and its starting value comes from the Default
    ''' constant of the same name in SetDefaults.
    ''' </summary>
    Public Property VerboseLoggingEnabled As Boolean
    Public Property InstalledResourceCode As String
    Public Property PortalObservationsPurgeDays As Integer
    Public Property ObservationLogPurgeDays As Integer

    Public Property CoreEndPointName As String

    Public Property PrinterIPAddress As String
    Public Property MessageTimeOut_Seconds As Integer
    Public Property PrinterSerialNbr As String
    Public Property PrinterMAC_Addr As String
    Public Property ListenerIPAddress As String
    Public Property ListenerPort As Integer
    Public Property WriteTimeOut_sec As Integer
    Public Property OverrideProduct As Boolean
    Public Property PlantCode() As String
    Public Property PlantValue() As Integer
    Public Property StationCode() As String
    Public Property StationValue() As Integer
    Public Property TagType() As Integer


    ''' <summary>
    ''' Assigns all eighteen settings from their constants, so calling it on an instance that has
    ''' already read its file overwrites the loaded values with defaults.
    ''' </summary>
    Public Sub SetDefaults()

        If True Then
            Me.InstalledResourceCode = DefaultInstalledResourceCode
            Me.PortalObservationsPurgeDays = DefaultPortalObservationsPurgeDays
            Me.ObservationLogPurgeDays = DefaultObservationLogPurgeDays
            Me.VerboseLoggingEnabled = DefaultVerboseLoggingEnabled

            Me.CoreEndPointName = DefaultCoreEndPointName
            Me.PrinterIPAddress = DefaultPrinterIPAddress
            Me.MessageTimeOut_Seconds = DefaultMessageTimeOut_Seconds
            Me.OverrideProduct = DefaultOverrideProduct
            Me.WriteTimeOut_sec = DefaultWriteTimeOut_sec
            Me.PrinterSerialNbr = DefaultPrinterSerialNbr
            Me.PrinterMAC_Addr = DefaultPrinterMAC_Addr
            Me.ListenerIPAddress = DefaultListenerIPAddress
            Me.ListenerPort = DefaultListenerPort
            Me.PlantCode = DefaultPlantCode
            Me.PlantValue = DefaultPlantValue
            Me.StationCode = DefaultStationCode
            Me.StationValue = DefaultStationValue
            Me.TagType = DefaultTagType
        End If

    End Sub
    ''' <summary>
    ''' Defaults are applied here so the object is fully populated before a provider reads the file,
    ''' and settings absent from the file keep these values.
    ''' </summary>
    Public Sub New()

        SetDefaults()

    End Sub
    ''' <summary>
    ''' Builds the file-based provider the base class uses for this section, pointing it at
    ''' appconfig.Josn inside Globals.BaseDirectory.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(ByVal sectionName As String, ByVal configData As Object) As IConfigurationProvider
        Dim provider As ConfigurationFileConfigurationProvider(Of AppConfig) = New ConfigurationFileConfigurationProvider(Of AppConfig)()
        ' The folder is created first because the provider cannot write its file into a directory
        ' that does not yet exist, as on a first run.
        If Not IO.Directory.Exists(Globals.BaseDirectory) Then
            IO.Directory.CreateDirectory(Globals.BaseDirectory)
        End If

        ' The section name from the base class is passed through unchanged, so the file is keyed
        ' by whatever section the caller initialised with.
        provider.ConfigurationSection = sectionName
        provider.ConfigurationFile = IO.Path.Combine(Globals.BaseDirectory, "appconfig.Josn")
        provider.EncryptionKey = "YOUR_ENCRYPTION_KEY"
        provider.PropertiesToEncrypt = ""
        Return provider
    End Function
End Class
