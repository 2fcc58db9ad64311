' Carries the result of a station authentication: either an error code and message, handed to the
' CoreMessage base, or a token with the station's antenna list. ToString chooses its text by
' IsError, so an error response never prints the token.
Imports System.Runtime.Serialization
<DataContract()>
<Diagnostics.DebuggerDisplay("{ToString(),nq}")>
<CLSCompliant(False)>
<Serializable()>
Public Class CoreAuthResponse
    Inherits CoreMessage

    ''' <summary>
    ''' IsRequired makes deserialization fail when this member is missing from incoming data.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=0)>
    Public AuthToken As String

    <DataMember(IsRequired:=True, Order:=1)>
    Public StationType As String

    <DataMember(IsRequired:=True, Order:=2)>
    Public AntennaList As List(Of AntennaMaster)

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' Leaves StationType as Nothing, so ToString prints it empty until it is set separately.
    ''' </summary>
    Public Sub New(AuthToken As String, lstAntennas As List(Of AntennaMaster))
        Me.AuthToken = AuthToken
        AntennaList = lstAntennas
    End Sub

    Public Overrides Function ToString() As String
        If IsError Then
            Return String.Format("Error: ({0}) {1}", ErrCode, ErrMsg)
        Else
            Return String.Format("Token: {0} New StationType: {1}", AuthToken, StationType)
        End If
    End Function
End Class
