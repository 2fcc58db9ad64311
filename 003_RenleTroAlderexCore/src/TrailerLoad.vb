' Describes the shipping items loaded at one dock door as a data contract, and wraps that load in
' a response message; a response built from an error code leaves its load as Nothing.
Imports System.Runtime.Serialization

<DataContract()>
Public Class TrailerLoad

    <DataMember>
    Public DockDoor As String
    <DataMember>
    Public TrailerItems As List(Of Shipping)

    Public Sub New()
        TrailerItems = New List(Of Shipping)
    End Sub
    Public Sub New(DockDoor As String)
        ' Chains to the parameterless constructor so the item list exists before the door is set.
        Me.New()
        Me.DockDoor = DockDoor
    End Sub

    ''' <summary>
    ''' Returns the first item whose pallet id matches; Value stays Nothing when none does.
    ''' </summary>
    Public Function GetTrailerItemByRFIDUID(Pallet_Id As String, ByRef Value As Shipping) As Boolean
        Value = Nothing
        For Each Item As Shipping In Me.TrailerItems
            If Item.PalletId = Pallet_Id Then
                Value = Item
                Return True
            End If
        Next
        Return False
    End Function


End Class


<Serializable> _
<System.CLSCompliant(False)> _
<DataContract()> _
<DebuggerDisplay("{ToString(),nq}")> _
Public Class TrailerLoadResponse
    Inherits CoreMessage

    <DataMember(Order:=0)>
    Public Load As TrailerLoad

    Public Sub New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
    Public Sub New(DockDoor As String)
        Load = New TrailerLoad(DockDoor)
    End Sub

End Class
