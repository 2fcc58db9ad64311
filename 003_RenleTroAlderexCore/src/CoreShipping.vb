' Defines serializable data-contract messages for a shipping record and a list of them, both
' derived from CoreMessage. A Shipping record holds a door, a location, a pallet and two status
' strings. It also holds an IWS group and a GT group, each with a timestamp and a changed flag,
' and the GT group adds its own door number. Properties are plain pass-throughs to public fields,
' and ToString joins all ten values into one line that the debugger display also uses.
Imports System.Runtime.Serialization
Imports System.ServiceModel

<Serializable()>
<DataContract()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class Shipping
  Inherits CoreMessage
  Public _DoorNumber As String
  Public _Location As String
  Public _PalletId As String
  Public _StatusGlxyTrack As String
  Public _StatusIWS As String
Public _IWSTimeStamp As DateTime
Public _IWSChanged As Boolean
Public _GTChanged As Boolean
Public _GTTimeStamp As DateTime
Public _GTDoorNumber As String

''' <summary>
''' The Order values 0 to 9 fix element order in the data contract, and the full constructor's
''' parameter order follows the same sequence.
''' </summary>
<DataMember(IsRequired:=True, Order:=0)> Public Property DoorNumber() As String
    Get
      Return _DoorNumber
    End Get
    Set(ByVal Value As String)
      _DoorNumber = Value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=1)> Public Property Location() As String
    Get
      Return _Location
    End Get
    Set(ByVal Value As String)
      _Location = Value
    End Set
  End Property


  <DataMember(IsRequired:=True, Order:=2)> Public Property PalletId As String
    Get
      Return _PalletId
    End Get
    Set(value As String)
      _PalletId = value
    End Set
  End Property

  <DataMember(IsRequired:=True, Order:=3)> Public Property StatusGlxyTrack() As String
    Get
      Return _StatusGlxyTrack
    End Get
    Set(value As String)
      _StatusGlxyTrack = value
    End Set
  End Property


  <DataMember(IsRequired:=True, Order:=4)> Public Property StatusIWS As String
    Get
      Return _StatusIWS
    End Get
    Set(value As String)
      _StatusIWS = value
    End Set
  End Property

  <DataMember(IsRequired:=True, Order:=5)> Public Property IWSTimeStamp As DateTime
    Get
      Return _IWSTimeStamp
    End Get
    Set(Value As DateTime)
      _IWSTimeStamp = Value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=6)> Public Property IWSChanged As Boolean
    Get
      Return _IWSChanged
    End Get
    Set(Value As Boolean)
      _IWSChanged = Value
    End Set
  End Property
  <DataMember(IsRequired:=True, Order:=7)> Public Property GTChanged As Boolean
    Get
      Return _GTChanged
    End Get
    Set(Value As Boolean)
      _GTChanged = Value
    End Set
End Property
<DataMember(IsRequired:=True, Order:=8)> Public Property GTTimeStamp As DateTime
	Get
		Return _GTTimeStamp
	End Get
	Set(Value As DateTime)
		_GTTimeStamp = Value
	End Set
End Property
<DataMember(IsRequired:=True, Order:=9)> Public Property GTDoorNumber As String
	Get
		Return _GTDoorNumber
	End Get
	Set(Value As String)
		_GTDoorNumber = Value
	End Set
End Property


Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub
  ''' <summary>
  ''' Writes the fields directly instead of going through the properties; since every setter is a
  ''' plain assignment, the result is the same.
  ''' </summary>
  Public Sub New(DoorNumber As String, Location As String, PalletId As String,
							 StatusGlxyTrack As String, StatusIWS As String, IWSTimeStamp As DateTime,
							 IWSChanged As Boolean, GTChanged As Boolean, GTTimeStamp As DateTime, GTDoorNumber As String)
    MyBase.New()
    _DoorNumber = DoorNumber
    _Location = Location
    _PalletId = PalletId
    _StatusGlxyTrack = StatusGlxyTrack
    _StatusIWS = StatusIWS
    _IWSTimeStamp = IWSTimeStamp
    _IWSChanged = IWSChanged
    _GTChanged = GTChanged
    _GTTimeStamp = GTTimeStamp
    _GTDoorNumber = GTDoorNumber
  End Sub

  ''' <summary>
  ''' Dates and booleans use their default ToString, and Nothing strings appear as empty text. The
  ''' label "StatusTrackLMS" is what appears for StatusGlxyTrack in the output.
  ''' </summary>
  Public Overrides Function toString() As String
    Return String.Format("DoorNumber: {0}, Location: {1}, PalletId: {2}, StatusTrackLMS: {3}, StatusIWS: {4}, IWSTimeStamp: {5}, IWSChanged: {6}, GTChanged: {7}, GTTimeStamp: {8}, GTDoorNumber: {9}", DoorNumber, Location, PalletId, StatusGlxyTrack, StatusIWS, IWSTimeStamp.ToString, IWSChanged.ToString, GTChanged.ToString, GTTimeStamp.ToString, GTDoorNumber)
  End Function

End Class

<Serializable()>
<DataContract()>
Public Class ShippingList
  Inherits CoreMessage

  ''' <summary>
  ''' No constructor here fills ShipList or sets ShipListCnt, so callers populate both and keep the
  ''' count matching the list.
  ''' </summary>
  <DataMember(IsRequired:=True, Order:=0)> Public ShipListCnt As Integer
  <DataMember(IsRequired:=True, Order:=1)> Public ShipList As List(Of Shipping)


  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub

End Class
