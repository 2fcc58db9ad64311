Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports RenleTro.RFID
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Alderex.TagStructure

''' <summary>
''' Summary description for Observation. Represents an individual tag observation.
''' These are stored using the TagObservationDataBase Singleton class.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Observation

#Region "Private Fields"
    ' Holds the value of this tag as a string.
    Protected mEPCData As String
    ' Create a holder for the full electronic product code on this tag
    Protected mTagId As EPCEncoding
    Protected mDfltDate As New Date(1901, 1, 1)
#End Region 'Private Fields

#Region "Public Fields"

    ''' <summary>
    ''' The Order values fix element order in the data contract, with EPCData taking Order 2
    ''' below. Renumbering or renaming members changes the contract. Members marked IsRequired
    ''' fail deserialization when absent.
    ''' </summary>
    <DataMember(Order:=0, IsRequired:=True)>
    Public RecordId As Long

    ' When was this record stored
    <DataMember(Order:=1, IsRequired:=True)>
    Public ObservationTime As DateTime

    <DataMember(Order:=3, IsRequired:=False)>
    Public SerializedTID As String

    <DataMember(Order:=4, IsRequired:=True)>
    Public TagFilterValue As Int16

    ''' <summary>
    ''' This observations StationName
    ''' </summary>
    <DataMember(Order:=5, IsRequired:=True)>
    Public StationName As String

    ''' <summary>
    ''' This observations portal
    ''' </summary>
    <DataMember(Order:=6, IsRequired:=False)>
    Public Portal As String

    ''' <summary>
    ''' The antenna attached to the reader that made this observation. through the portal. 
    ''' </summary>
    <DataMember(Order:=7, IsRequired:=False)>
    Public Antenna As Integer

    ''' <summary>
    ''' the direction this tag moved in. Usally used to track INBOUND and OUTBOUND.
    ''' </summary>
    <DataMember(Order:=8, IsRequired:=True)>
    Public ObsType As Observation.ObservationType

    ' Will be used to track the users that view this observation
    ' This should be the windows logged in userid, but will be set by the 
    ' client when asking for a subset of observations
    <DataMember(Order:=9, IsRequired:=False)>
    Public UserId As String

    <DataMember(Order:=10, IsRequired:=False)>
    Public ErrorCode As Integer

    <DataMember(Order:=11, IsRequired:=False)>
    Public Code1 As String

    ''' <summary>
    ''' Alderex Plant Proprity 
    ''' </summary>
    <DataMember(Order:=12, IsRequired:=True)>
    Public Plant As Int16

    ''' <summary>
    ''' Alderex Station Proprity 
    ''' </summary>
    <DataMember(Order:=13, IsRequired:=True)>
    Public Station As Int16

    ''' <summary>
    ''' Alderex Initialization time Proprity 
    ''' </summary>
    <DataMember(Order:=14, IsRequired:=True)>
    Public InitTime As DateTime

    ''' <summary>
    ''' Alderex Tag Type Proprity 
    ''' </summary>
    <DataMember(Order:=15, IsRequired:=True)>
    Public TagType As String

    ''' <summary>
    ''' Owning pallet id. Should be in GSIN or MSIN format depending on Tag type. 
    ''' </summary>
    <DataMember(Order:=16, IsRequired:=True)>
    Public PalletId As String

    ''' <summary>
    ''' Owning cart id
    ''' </summary>
    <DataMember(Order:=17, IsRequired:=True)>
    Public CartId As String

#End Region 'Public Fields

#Region "Public Properties"
    ''' <summary>
    ''' In regards to WCF, it is better to serialize raw data in a container, than to use pre-built objects.  Objects can easily break between versions.
    ''' By serializing raw data, serialization will work as long as the correct fields exist.  extra fields or out of order fields won't matter.
    ''' Because of this, we'll keep the big structures as strings, for reading and writing.
    ''' </summary>
    <DataMember(Order:=2, IsRequired:=True)>
    Public Property EPCData() As String
        Get
            Return mEPCData
        End Get
        Set(ByVal _val As String)
            ' clear the tag if the string is null
            If Not String.IsNullOrEmpty(_val) Then
                ' Reset the TagId
                TagId = Nothing
                ' Parse the tag id string
                EPCEncodingFactory.TryParse(_val, TagId)
                ' Assigned after the parse so EPCData keeps the text exactly as given, even
                ' when parsing fails or the TagId setter wrote its own hex form during the
                ' parse.
                mEPCData = _val
            Else
                ' An empty string is stored as Nothing, so EPCData reads back Nothing, not "",
                ' and TagId is cleared with it.
                mEPCData = Nothing
                mTagId = Nothing
            End If
        End Set
    End Property ' EPCData

    ''' <summary>
    ''' Keeps the EPCEncoding object out of XML serialization; the tag travels as text.
    ''' </summary>
    <XmlIgnore()>
    Public Property TagId As EPCEncoding
        Get
            Return mTagId
        End Get
        Set(ByVal value As EPCEncoding)
            If value IsNot Nothing Then
                mTagId = value
                ' Keeps EPCData in step with the tag as full hex. Setting EPCData directly
                ' keeps the caller's text instead.
                mEPCData = mTagId.GetHexStringFull()
            Else
                mTagId = Nothing
                mEPCData = Nothing
            End If
        End Set
    End Property

    <XmlElement("TagId")>
    Protected Property XmlTagId() As String
        Get
            Return mTagId.ToString()
        End Get
        Set(ByVal _val As String)
            mTagId = Nothing
            ' Only mTagId changes here; mEPCData keeps its prior value. If the parse fails,
            ' mTagId stays Nothing.
            EPCEncodingFactory.TryParse(_val, mTagId)
        End Set
    End Property ' TagID

    ''' <summary>
    ''' Gives the tag URI when the tag parsed, otherwise the raw EPCData text, which can be
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property TagAsString() As String
        Get
            If mTagId IsNot Nothing Then
                Return mTagId.GetTagUriString()
            End If
            Return mEPCData
        End Get
    End Property ' TagAsString

    ''' <summary>
    ''' Must stay the inverse of SetObsType. A new ObservationType member needs a code in both
    ''' places, or it round-trips as "UNKNOWN" and then Unknown.
    ''' </summary>
    Public Shared Function ObservationTypeToString(ByVal ObsType As ObservationType) As String
        Select Case ObsType
            Case ObservationType.ItemAdded
                Return "INITITEM"
            Case ObservationType.ItemLoad
                Return "LOAD"
            Case ObservationType.ItemLoaded
                Return "LOADED"
            Case ObservationType.ItemUnloaded
                Return "UNLOADED"
            Case ObservationType.ItemLoadedError
                Return "LOADERROR"
            Case ObservationType.ItemUnloadedError
                Return "UNLOADERROR"
            Case ObservationType.Initialize
                Return "IDN"
            Case ObservationType.Visibility
                Return "READ"
            Case ObservationType.PortalVisibility
                Return "PORTALREAD"
            Case ObservationType.Deactivate
                Return "OFF"
            Case ObservationType.ItemRetrieved
                Return "RETRIEVED"
            Case ObservationType.ItemMoved
                Return "MOVED"
            Case Else
                Return "UNKNOWN"
        End Select
    End Function

    ''' <summary>
    ''' This string is used in the SQL Query
    ''' </summary>
    Public ReadOnly Property ObsTypeAsString() As String
        Get
            Dim obsStr As String = ObservationTypeToString(ObsType)
            If obsStr IsNot Nothing Then
                Return obsStr
            End If
            Return "UNKNOWN"
        End Get
    End Property ' ObsTypeAsString

    Public Sub SetObsType(ByVal value As String)
        ' Any code not listed, including "UNKNOWN", sets Unknown.
        Select Case value
            Case "IDN"
                ObsType = ObservationType.Initialize
            Case "READ"
                ObsType = ObservationType.Visibility
            Case "PORTALREAD"
                ObsType = ObservationType.PortalVisibility
            Case "OFF"
                ObsType = ObservationType.Deactivate
            Case "RETRIEVED"
                ObsType = ObservationType.ItemRetrieved
            Case "MOVED"
                ObsType = ObservationType.ItemMoved
            Case "INITITEM"
                ObsType = ObservationType.ItemAdded
            Case "LOAD"
                ObsType = ObservationType.ItemLoad
            Case "LOADED"
                ObsType = ObservationType.ItemLoaded
            Case "UNLOADED"
                ObsType = ObservationType.ItemUnloaded
            Case "LOADERROR"
                ObsType = ObservationType.ItemLoadedError
            Case "UNLOADERROR"
                ObsType = ObservationType.ItemUnloadedError
            Case Else
                ObsType = ObservationType.Unknown
        End Select ' obstype
    End Sub ' SetObsType

    ''' <summary>
    ''' RecordId is not copied, so the clone has RecordId 0. mTagId is the same instance, not a
    ''' copy. Fields are set directly, so EPCData is not parsed again.
    ''' </summary>
    Public Function Clone() As Observation
        Return New Observation() With {
            .ObservationTime = ObservationTime,
            .mEPCData = mEPCData,
            .SerializedTID = SerializedTID,
            .TagFilterValue = TagFilterValue,
            .StationName = StationName,
            .Portal = Portal,
            .Antenna = Antenna,
            .ObsType = ObsType,
            .UserId = UserId,
            .ErrorCode = ErrorCode,
            .Code1 = Code1,
            .Plant = Plant,
            .Station = Station,
            .InitTime = InitTime,
            .TagType = TagType,
            .PalletId = PalletId,
            .CartId = CartId,
            .mTagId = mTagId
        }
    End Function

    ''' <summary>
    ''' gsin_mc_raw_tid and every unlisted value give "HISTORICL".
    ''' </summary>
    Public Shared Function TagTypeToString(ByVal TagType As Alderex96.Tag_Type) As Object
        Select Case TagType
            Case Alderex96.Tag_Type.gsin
                Return "GSIN"
            Case Alderex96.Tag_Type.msin
                Return "MSIN"
            Case Alderex96.Tag_Type.gsrn
                Return "GSRN"
            Case Alderex96.Tag_Type.gsin_mc_raw_tid
                Return "HISTORICL"
            Case Else
                Return "HISTORICL"
        End Select
    End Function

    ''' <summary>
    ''' TagType gets the enum's numeric value as text, not the code name. Unrecognised codes,
    ''' including "HISTORICL", fall to gsin_mc_raw_tid, which maps back to "HISTORICL".
    ''' </summary>
    Public Sub SetTagType(value As String)
        Select Case value
            Case "GSIN"
                TagType = CStr(Alderex96.Tag_Type.gsin)
            Case "MSIN"
                TagType = CStr(Alderex96.Tag_Type.msin)
            Case "GSRN"
                TagType = CStr(Alderex96.Tag_Type.gsrn)
            Case Else
                TagType = CStr(Alderex96.Tag_Type.gsin_mc_raw_tid)
        End Select
    End Sub

    Public Overrides Function ToString() As String
        ' Fixed-width, left-aligned columns, 242 characters in all. Longer values are not cut,
        ' so later columns shift. ObsType prints as its enum name, not the short code.
        Return String.Format("{0,-24}{1,-24}{2,-15}{3,-24}{4,-10}{5,-10}{6,-15}{7,-20}{8,-50}{9,-50}",
                                         ObservationTime, TagAsString, SerializedTID, StationName, Portal, Antenna.ToString(), ObsType.ToString(), ErrorCode.ToString(), Code1, mEPCData)
    End Function
#End Region 'Public Properties

    ''' <summary>
    ''' Unknown = 0 is what ObsType holds until a type is set.
    ''' </summary>
    Public Enum ObservationType As Integer
        Unknown = 0
        Initialize = 1
        Visibility = 2
        PortalVisibility = 3
        Deactivate = 4
        ItemRetrieved = 5
        ItemMoved = 6
        ItemAdded = 7
        ItemLoad = 8
        ItemLoaded = 9
        ItemUnloaded = 10
        ItemLoadedError = 11
        ItemUnloadedError = 12
    End Enum
End Class ' Observation
