' Stand-in for the RenleTro shared library's logger (the maker's library cannot be had):
' only the members the project calls, written from its callers.
Imports System.IO

Namespace RenleTro.Logger

    ''' <summary>
    ''' Message levels, lowest first. A logger writes the messages at or above its own level.
    ''' </summary>
    Public Enum LogLevel
        Trace_1 = 0
        Verbose = 1
        Debug = 2
        Low = 3
        Info = 4
        Medium = 5
        High = 6
        [Error] = 7
        ERR = 7
        Fatal = 8
    End Enum

    ''' <summary>
    ''' Writes the messages at or above its level to a log file beside the program.
    ''' </summary>
    Public Class FileLogger
        Private ReadOnly mLevel As LogLevel
        Private ReadOnly mLock As New Object

        Public Sub New(Level As LogLevel)
            mLevel = Level
        End Sub

        Public Shared ReadOnly Property LogFile As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppLog.txt")
            End Get
        End Property

        Friend Sub Write(Level As LogLevel, Text As String, Unconditional As Boolean)
            If Not Unconditional AndAlso Level < mLevel Then Return
            SyncLock mLock
                File.AppendAllText(LogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-7} {2}{3}", DateTime.Now, Level, Text, Environment.NewLine))
            End SyncLock
        End Sub
    End Class

    Public NotInheritable Class AppLogger
        Private Shared ReadOnly mLoggers As New List(Of FileLogger)

        Public Shared Sub Add(Logger As FileLogger)
            SyncLock mLoggers
                mLoggers.Add(Logger)
            End SyncLock
        End Sub

        Public Shared Sub LogMsg(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Write(Level, Format, Args, False)
        End Sub

        ''' <summary>
        ''' Writes the message whatever the loggers' levels.
        ''' </summary>
        Public Shared Sub LogMsgUncond(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Write(Level, Format, Args, True)
        End Sub

        Private Shared Sub Write(Level As LogLevel, Format As String, Args() As Object, Unconditional As Boolean)
            Dim _Text As String
            Try
                _Text = If(Args Is Nothing OrElse Args.Length = 0, Format, String.Format(Format, Args))
            Catch ex As FormatException
                _Text = Format
            End Try
            SyncLock mLoggers
                For Each _Logger In mLoggers
                    Try
                        _Logger.Write(Level, _Text, Unconditional)
                    Catch ex As IOException
                    End Try
                Next
            End SyncLock
        End Sub
    End Class

End Namespace
