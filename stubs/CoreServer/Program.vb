' Stand-in for the Core middleware server (the real one cannot be had): hosts CoreService at the
' address its settings name until the process is stopped.
Imports System.Configuration
Imports RenleTro.Alderex.Core

Module Program

    Sub Main()
        Dim _Address As String = ConfigurationManager.AppSettings("CoreAddress")
        Dim _Antennas = CoreService.ParseAntennas(ConfigurationManager.AppSettings("Antennas"))
        Dim _Host = CoreService.Open(New CoreService(_Antennas), _Address)
        Console.WriteLine("Core stand-in listening at {0}", _Address)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        _Host.Close()
    End Sub

End Module
