' Defines serializable data-contract messages for fork trucks and lists of them, all derived from
' CoreMessage. ForkTruck keeps each value in a public backing field behind a property. It also
' keeps its EPC tag text in step with a parsed EPCEncoding, so the tag can be read back as raw
' text or as a tag URI. The full constructor sends every argument through the property setters, so
' EPC parsing runs on construction as well as on later assignment. The list classes wrap a
' caller's list together with a count taken when they are built.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Alderex.TagStructure
Imports System.ServiceModel
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract()>
Public Class ForkTruck
  Inherits CoreMessage

  ''' <summary>
  ''' Backing fields are public, so writing them directly skips the setters; writing _RFIDEPC this
  ''' way leaves mRFIDEPC and mTagEPCEncoding unchanged.
  ''' </summary>
  Public _ForkTruckId As String
  Public _Description As String
  Public _Plant As Int32
  Public _Station As Int32
  Public _TagType As Int32
  Public _Status As String
  Public _InitTime As DateTime
  Public _RFIDEPC As String
  Public _RFIDTID As String
  Public _TimeStamp As DateTime

  ''' <summary>
  ''' Order fixes each member's position in the data-contract output, 0 to 9 here. IsRequired makes
  ''' deserialization fail when the element is absent.
  ''' </summary>
  <DataMember(IsRequired:=True, Order:=0)> Public Property ForkTruckId As String
    Get
      Return _ForkTruckId
    End Get
    Set(value As String)
      _ForkTruckId = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=1)> Public Property Description As String
    Get
      Return _Description
    End Get
    Set(value As String)
      _Description = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=2)> Public Property Plant As Int32
    Get
      Return _Plant
    End Get
    Set(value As Int32)
      _Plant = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=3)> Public Property Station As Int32
    Get
      Return _Station
    End Get
    Set(value As Int32)
      _Station = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=4)> Public Property TagType As Int32
    Get
      Return _TagType
    End Get
    Set(value As Int32)
      _TagType = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=5)> Public Property Status As String
    Get
      Return _Status
    End Get
    Set(value As String)
      _Status = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=6)> Public Property InitTime As DateTime
    Get
      Return _InitTime
    End Get
    Set(value As DateTime)
      ' A DBNull value is replaced by mDfltDate (1 January 1901); any other date is stored
      ' unchanged.
      If IsDBNull(value) Then
        _InitTime = mDfltDate
      Else
        _InitTime = value
      End If
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=7)> Public Property RFIDEPC As String
    Get
      Return _RFIDEPC
    End Get
    Set(value As String)
      ' Non-empty text is parsed into an EPCEncoding and is also kept verbatim in both mRFIDEPC
      ' and _RFIDEPC, whether or not parsing succeeds. Nothing or an empty string clears all
      ' three.
      If Not String.IsNullOrEmpty(value) Then
        ' Cleared before parsing so an encoding from an earlier value is not left paired with the
        ' new text.
        mTagEPCEncoding = Nothing
        EPCEncodingFactory.TryParse(value, mTagEPCEncoding)
        mRFIDEPC = value
        _RFIDEPC = value
      Else
        mRFIDEPC = Nothing
        _RFIDEPC = Nothing
        mTagEPCEncoding = Nothing
      End If
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=8)> Public Property RFIDTID As String
    Get
      Return _RFIDTID
    End Get
    Set(value As String)
      _RFIDTID = value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=9)> Public Property TimeStamp As DateTime
    Get
      Return _TimeStamp
    End Get
    Set(value As DateTime)
      If IsDBNull(value) Then
        _TimeStamp = mDfltDate
      Else
        _TimeStamp = value
      End If
    End Set
  End Property

#Region "Manage Tag Conversions"

  Protected mRFIDEPC As String
  Protected mTagEPCEncoding As EPCEncoding
  ''' <summary>
  ''' Replacement date used by the InitTime and TimeStamp setters.
  ''' </summary>
  Protected mDfltDate As New DateTime(1901, 1, 1)

  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub
  Public Sub New(FrkTrkId As String,
                 Desc As String,
                 Plnt As Int32,
                 Statn As Int32,
                 TagTyp As Int32,
                 Stat As String,
                 Init_Time As DateTime,
                 RFID_EPC As String,
                 RFID_TID As String,
                 TimeStmp As DateTime)
    MyBase.New()
    ' Assigning through the properties rather than the fields runs the RFIDEPC parsing and the
    ' date setters during construction.
    ForkTruckId = FrkTrkId
    Description = Desc
    Plant = Plnt
    Station = Statn
    TagType = TagTyp
    Status = Stat
    InitTime = Init_Time
    RFIDEPC = RFID_EPC
    RFIDTID = RFID_TID
    TimeStamp = TimeStmp
  End Sub

  <XmlIgnore>
  Public Property TagEPCEncoding As EPCEncoding
    Get
      Return mTagEPCEncoding
    End Get
    Set(value As EPCEncoding)
      ' Setting an encoding rewrites the EPC text to its full hex string, so afterwards RFIDEPC
      ' returns that hex rather than any text set earlier. Nothing clears both the encoding and
      ' the text.
      If value IsNot Nothing Then
        mTagEPCEncoding = value
        mRFIDEPC = mTagEPCEncoding.GetHexStringFull
      Else
        mTagEPCEncoding = Nothing
        mRFIDEPC = Nothing
      End If
      _RFIDEPC = mRFIDEPC
    End Set
  End Property

  <XmlElement("TagEPCEncoding")>
  Protected Property XmlTagEPCEncoding As String
    Get
      Return mTagEPCEncoding.ToString
    End Get
    Set(value As String)
      ' Unlike the RFIDEPC setter, this only replaces the encoding and leaves mRFIDEPC and
      ' _RFIDEPC as they were.
      mTagEPCEncoding = Nothing
      EPCEncodingFactory.TryParse(value, mTagEPCEncoding)
    End Set
  End Property

  Public ReadOnly Property TagAsString As String
    Get
      ' Prefers the parsed tag URI. When no encoding is held, because the text was empty or
      ' unparsed, it falls back to the raw EPC text, which may be Nothing.
      If mTagEPCEncoding IsNot Nothing Then
        Return mTagEPCEncoding.GetTagUriString
      Else
        Return mRFIDEPC
      End If
    End Get
  End Property


#End Region

#Region "Manage Tag Conversions"
  Public Shared Function TagTypeToString(TagType As Alderex96.Tag_Type)
    Dim TagAsus As String
    ' Maps the numeric tag type to display text: 1, 2 and 62 get their own names, and every other
    ' value, 63 included, gives "SuperTag".
    Select Case TagType
      Case 1
        TagAsus = "ForkTruck"
      Case 2
        TagAsus = "Alderex Asus"
      Case 62

        TagAsus = "Title 62"
      Case 63
        TagAsus = "SuperTag"
      Case Else
        TagAsus = "SuperTag"
    End Select
    Return (TagAsus)
  End Function

  ''' <summary>
  ''' Inverse of TagTypeToString only for "ForkTruck", "Alderex Asus" and "Title 62"; any other
  ''' text, "SuperTag" included, sets SilverTag.
  ''' </summary>
  Public Sub SetTagType(value As String)
    Select Case value
      Case "ForkTruck"
        TagType = Alderex96.Tag_Type.ForkTruck
      Case "Alderex Asus"
        TagType = Alderex96.Tag_Type.AlderexAsus
      Case "Title 62"
        TagType = Alderex96.Tag_Type.Title62
      Case Else
        TagType = Alderex96.Tag_Type.SilverTag
    End Select
  End Sub

#End Region

End Class


<Serializable()>
<DataContract()>
Public Class ForkTruckList
  Inherits CoreMessage
  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub
  Public Sub New(FrkTrkLst As List(Of ForkTruck))
    MyBase.New()
    ' The count is captured once here, and the list is stored by reference. Items later added to
    ' or removed from that list are not reflected in ForkTruckCnt, and the list must not be
    ' Nothing since its Count is read first.
    ForkTruckCnt = FrkTrkLst.Count
    TruckList = FrkTrkLst
  End Sub

  <DataMember(IsRequired:=True, Order:=0)> Public ForkTruckCnt As Integer
  <DataMember(IsRequired:=True, Order:=1)> Public TruckList As List(Of ForkTruck)

End Class


<DebuggerDisplay("{ToString(),nq}")> <Serializable()>
<DataContract> Public Class ForkTruckShaws
  Inherits CoreMessage
  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub
  Public Sub New(CartName As String, RFIDTagIdentity As String)
    MyBase.New()
    Me.CartName = CartName
    Me.RFIDTagIdentity = RFIDTagIdentity
  End Sub

  <DataMember(IsRequired:=True, Order:=0)> Public CartName As String
  <DataMember(IsRequired:=True, Order:=1)> Public RFIDTagIdentity As String

End Class

<Serializable()> <DataContract()> Public Class ForkTruckShawsList : Inherits CoreMessage
  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub
  Public Sub New(TruckShawsList As List(Of ForkTruckShaws))
    MyBase.New()
    Me.TruckShawsList = TruckShawsList
    ' Count is a snapshot taken at construction, as in ForkTruckList.
    ForkTruckShawsCnt = TruckShawsList.Count
  End Sub

  <DataMember(IsRequired:=True, Order:=0)> Public ForkTruckShawsCnt As Integer
  <DataMember(IsRequired:=True, Order:=1)> Public TruckShawsList As List(Of ForkTruckShaws)

End Class
