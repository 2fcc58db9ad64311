' Stand-in for the RenleTro shared library's utility classes (the maker's library cannot be had):
' only the members the project calls, written from its callers.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Namespace RenleTro.Utility

    Public NotInheritable Class ArrayEx
        Public Shared Function GetSubset(Of T)(Data() As T, Start As Integer, Count As Integer) As T()
            Dim _Subset(Count - 1) As T
            Array.Copy(Data, Start, _Subset, 0, Count)
            Return _Subset
        End Function

        ''' <summary>
        ''' Each element in the given format, joined by the separator.
        ''' </summary>
        Public Shared Function AsString(Of T As IFormattable)(Data() As T, Format As String, Separator As String) As String
            Return String.Join(Separator, Data.Select(Function(Item) Item.ToString(Format, Nothing)))
        End Function
    End Class

End Namespace

Namespace RenleTro.Utility

    ''' <summary>
    ''' A thread-safe queue of at most Capacity items. WaitDequeue is signalled each time an item
    ''' is queued, to wake the worker that takes them.
    ''' </summary>
    Public Class BlockingQueue(Of T)
        Private ReadOnly mQueue As New Queue(Of T)
        Private ReadOnly mCapacity As Integer
        Private ReadOnly mItemQueued As New AutoResetEvent(False)

        Public Sub New(Capacity As Integer)
            mCapacity = Capacity
        End Sub

        Public ReadOnly Property WaitDequeue As WaitHandle
            Get
                Return mItemQueued
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                SyncLock mQueue
                    Return mQueue.Count
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Count = 0
            End Get
        End Property

        Public ReadOnly Property IsFull As Boolean
            Get
                Return Count >= mCapacity
            End Get
        End Property

        Public Sub Enqueue(Item As T)
            SyncLock mQueue
                If mQueue.Count >= mCapacity Then Throw New InvalidOperationException("The queue is full")
                mQueue.Enqueue(Item)
            End SyncLock
            mItemQueued.Set()
        End Sub

        Public Function Dequeue() As T
            SyncLock mQueue
                Return mQueue.Dequeue()
            End SyncLock
        End Function

        Public Function Peek() As T
            SyncLock mQueue
                Return mQueue.Peek()
            End SyncLock
        End Function
    End Class

    Public NotInheritable Class Misc
        Public Shared Function RemoveIllegalCharsInFileName(Name As String) As String
            Return String.Concat(If(Name, "").Where(Function(c) Not IO.Path.GetInvalidFileNameChars().Contains(c)))
        End Function
    End Class

End Namespace

Namespace RenleTro.Utility

    Public NotInheritable Class Security
        ''' <summary>
        ''' HMAC-SHA256 of the text's UTF-8 bytes keyed with the key's UTF-8 bytes, as Base64.
        ''' </summary>
        Public Shared Function EncryptStringHMACSHA256AsBase64(Text As String, Key As String) As String
            Using _Hmac As New HMACSHA256(Encoding.UTF8.GetBytes(Key))
                Return Convert.ToBase64String(_Hmac.ComputeHash(Encoding.UTF8.GetBytes(If(Text, ""))))
            End Using
        End Function
    End Class

End Namespace
