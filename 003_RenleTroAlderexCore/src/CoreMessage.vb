Imports System.Runtime.Serialization

Public Enum ErrorCode As Integer
    NoError = 0
    NotAuthorized
    ServerFault
    NoResponse
    InvalidActivationKey
    DatabaseError
    InvalidStationNumber
    INVALID_CtrlState
End Enum

''' <summary>
''' The base of every reply: an error code and its message.
''' </summary>
<Serializable()>
<DataContract()>
Public Class CoreMessage

    <DataMember(Order:=0)>
    Public Property ErrCode As ErrorCode

    <DataMember(Order:=1)>
    Public Property ErrMsg As String

    Public ReadOnly Property IsError As Boolean
        Get
            Return ErrCode <> ErrorCode.NoError
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub
End Class

''' <summary>
''' What a station reports of itself.
''' </summary>
<DataContract()>
Public Structure StationStatus
    <DataMember()> Public IsEnabled As Boolean
    <DataMember()> Public IsRunning As Boolean
End Structure

''' <summary>
''' One tag read as the service reports it: the tag and the station that read it.
''' </summary>
<DataContract()>
Public Class RFIDTagReadInfo
    <DataMember()> Public EPCData As String
    <DataMember()> Public StationName As String
End Class

<Serializable()>
<DataContract()>
Public Class RFIDTagReadInfoResponse
    Inherits CoreMessage

    <DataMember()> Public Reads As List(Of RFIDTagReadInfo)

    Public Sub New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    Public Sub New(Reads As List(Of RFIDTagReadInfo))
        Me.Reads = Reads
    End Sub
End Class
