' Stand-in for the RenleTro shared library's worker thread base class (the maker's library cannot
' be had): only the members the project calls, written from its callers.
Imports System.Threading

Namespace RenleTro.Threading

    ''' <summary>
    ''' Runs ThreadMain on a background thread until ShutdownEvent is set.
    ''' </summary>
    Public MustInherit Class ThreadManager
        Private mThread As Thread
        Private ReadOnly mShutdownEvent As New ManualResetEvent(False)

        Protected MustOverride Sub ThreadMain()

        Public Overridable ReadOnly Property Name As String
            Get
                Return [GetType]().Name
            End Get
        End Property

        Public ReadOnly Property ShutdownEvent As ManualResetEvent
            Get
                Return mShutdownEvent
            End Get
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return mThread IsNot Nothing AndAlso mThread.IsAlive
            End Get
        End Property

        Public Sub Start()
            If IsRunning Then Return
            mShutdownEvent.Reset()
            mThread = New Thread(AddressOf ThreadMain) With {.IsBackground = True, .Name = Name}
            mThread.Start()
        End Sub

        Public Sub Shutdown()
            mShutdownEvent.Set()
        End Sub

        ''' <summary>
        ''' Asks the thread to stop and waits up to Milliseconds for it; True once it has stopped.
        ''' </summary>
        Public Function ShutdownWithWait(Milliseconds As Integer) As Boolean
            Shutdown()
            Return WaitForShutdown(Milliseconds)
        End Function

        Public Function WaitForShutdown(Milliseconds As Integer) As Boolean
            Return mThread Is Nothing OrElse mThread.Join(Milliseconds)
        End Function
    End Class

End Namespace
