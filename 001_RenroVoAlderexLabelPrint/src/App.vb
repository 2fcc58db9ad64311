''' <summary>
''' The program's one configuration, read from its file on first use.
''' </summary>
Public NotInheritable Class App
    Private Shared mConfiguration As AppConfig
    Private Shared ReadOnly mLock As New Object

    Public Shared ReadOnly Property Configuration As AppConfig
        Get
            SyncLock mLock
                If mConfiguration Is Nothing Then
                    mConfiguration = New AppConfig()
                    mConfiguration.Initialize()
                End If
                Return mConfiguration
            End SyncLock
        End Get
    End Property
End Class

Public NotInheritable Class Globals
    ''' <summary>
    ''' The folder of the settings file: the program's own under CommonApplicationData.
    ''' </summary>
    Public Shared ReadOnly Property BaseDirectory As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), AppConfig.AppName)
        End Get
    End Property
End Class
