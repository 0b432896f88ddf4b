Imports System.IO
Imports System.Net
Imports System.Net.Sockets

' The web stand-in (stubs/Servers) on a free loopback port, sharing the two recordings in tts/.
Public Class WebStandIn
    Implements IDisposable
    ReadOnly server As Process
    Public ReadOnly Port As Integer
    Public Const Down As String = "http://127.0.0.1:1"

    Public Sub New()
        ' Port 0 lets the OS pick a free loopback port; the probe stops at once so the server can
        ' bind that number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        server = Process.Start(New ProcessStartInfo("dotnet", {Path.Combine(AppContext.BaseDirectory, "Servers.dll"),
                                                               Port.ToString(), Path.Combine(AppContext.BaseDirectory, "tts")}) With {.RedirectStandardOutput = True})
        ' Reading one line blocks until the server prints its first output, so no test sends
        ' requests before then.
        server.StandardOutput.ReadLine()
    End Sub

    Public ReadOnly Property Address As String
        Get
            Return "http://127.0.0.1:" & Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends the server process when xUnit disposes the fixture.
        server.Kill()
    End Sub
End Class
