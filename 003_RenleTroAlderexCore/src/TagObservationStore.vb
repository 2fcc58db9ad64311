Imports System.IO
Imports System.Runtime.Serialization

''' <summary>
''' The local store for reads that could not be sent: two queues (observations and shipping
''' observations) under the db folder, one file a read, so they survive a restart of the program.
''' A read's id is its file's number; the oldest has the lowest.
''' </summary>
Public Class TagObservationStore

    Private Const FileExt As String = ".xml"
    Private Const TempExt As String = ".tmp"

    Private ReadOnly mObsFolder As String
    Private ReadOnly mShippingFolder As String
    Private ReadOnly mSerializer As New DataContractSerializer(GetType(Observation))
    Private ReadOnly mLock As New Object

    Public Sub New(dbFolder As String)
        mObsFolder = Directory.CreateDirectory(Path.Combine(dbFolder, "Observations")).FullName
        mShippingFolder = Directory.CreateDirectory(Path.Combine(dbFolder, "Shipping")).FullName
    End Sub

    Public Function IsEmpty() As Boolean
        Return GetIds(mObsFolder).Count = 0
    End Function

    Public Function IsEmpty_Shipping() As Boolean
        Return GetIds(mShippingFolder).Count = 0
    End Function

    Public Sub EnqueueObservationToDatabaseQueue(Obs As Observation)
        Enqueue(mObsFolder, Obs)
    End Sub

    Public Sub EnqueueObservationToDatabaseQueue_Shipping(Obs As Observation)
        Enqueue(mShippingFolder, Obs)
    End Sub

    Public Function PeekBufferFromDatabaseQueue(ByRef BufferId As Integer, ByRef Obs As Observation) As Boolean
        Return Peek(mObsFolder, BufferId, Obs)
    End Function

    Public Function PeekBufferFromDatabaseQueue_Shipping(ByRef BufferId As Integer, ByRef Obs As Observation) As Boolean
        Return Peek(mShippingFolder, BufferId, Obs)
    End Function

    Public Sub DeleteBufferFromDatabaseQueue(BufferId As Integer)
        File.Delete(FileFor(mObsFolder, BufferId))
    End Sub

    Public Sub DeleteBufferFromDatabaseQueue_Shipping(BufferId As Integer)
        File.Delete(FileFor(mShippingFolder, BufferId))
    End Sub

    ''' <summary>
    ''' Removes what an interrupted write left behind; queued reads stay.
    ''' </summary>
    Public Sub ClearResultsDb()
        For Each _Folder In {mObsFolder, mShippingFolder}
            For Each _File In Directory.GetFiles(_Folder, "*" & TempExt)
                File.Delete(_File)
            Next
        Next
    End Sub

    Private Shared Function FileFor(Folder As String, BufferId As Integer) As String
        Return Path.Combine(Folder, BufferId.ToString("D10") & FileExt)
    End Function

    Private Shared Function GetIds(Folder As String) As List(Of Integer)
        Dim _Ids As New List(Of Integer)
        For Each _File In Directory.GetFiles(Folder, "*" & FileExt)
            Dim _Id As Integer
            If Integer.TryParse(Path.GetFileNameWithoutExtension(_File), _Id) Then _Ids.Add(_Id)
        Next
        _Ids.Sort()
        Return _Ids
    End Function

    ''' <summary>
    ''' Written under a temporary name and then renamed, so a read is either whole or absent.
    ''' </summary>
    Private Sub Enqueue(Folder As String, Obs As Observation)
        SyncLock mLock
            Dim _Ids = GetIds(Folder)
            Dim _File As String = FileFor(Folder, If(_Ids.Count = 0, 1, _Ids(_Ids.Count - 1) + 1))
            Using _Stream As FileStream = File.Create(_File & TempExt)
                mSerializer.WriteObject(_Stream, Obs)
            End Using
            File.Move(_File & TempExt, _File)
        End SyncLock
    End Sub

    Private Function Peek(Folder As String, ByRef BufferId As Integer, ByRef Obs As Observation) As Boolean
        Dim _Ids = GetIds(Folder)
        If _Ids.Count = 0 Then Return False
        BufferId = _Ids(0)
        Using _Stream As FileStream = File.OpenRead(FileFor(Folder, BufferId))
            Obs = CType(mSerializer.ReadObject(_Stream), Observation)
        End Using
        Return True
    End Function

End Class
