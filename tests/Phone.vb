Imports System.IO

' A phone of the test's own: the emulator started as a process, with an isolated store of its own.
Public Class Phone
    ReadOnly home As String = Directory.CreateTempSubdirectory("webdict").FullName
    ' The address the app's web requests go through as .NET's HTTP proxy; none by default.
    Public Proxy As String

    ' Starts the app, types the commands as a user would and returns what the emulator printed.
    Public Function Run(ParamArray commands As String()) As String
        Dim start As New ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "Emulator.dll")) With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True}
        start.Environment("XDG_DATA_HOME") = home
        If Proxy IsNot Nothing Then
            start.Environment("http_proxy") = Proxy
            start.Environment("no_proxy") = "127.0.0.1,localhost"
        End If
        Using emulator = Process.Start(start)
            emulator.StandardInput.Write(String.Join(vbLf, commands) & vbLf)
            emulator.StandardInput.Close()
            Dim output = emulator.StandardOutput.ReadToEnd()
            emulator.WaitForExit()
            Return output.Replace(vbCr, "")
        End Using
    End Function

    ' The app's isolated store, made at its first start.
    Public Function Store() As String
        If Not Directory.Exists(Path.Combine(home, "IsolatedStorage")) Then Run()
        Return Directory.GetDirectories(home, "AppFiles", SearchOption.AllDirectories).Single()
    End Function

    Public Sub AddHistory(entry As String, text As String)
        Directory.CreateDirectory(Path.Combine(Store(), "History"))
        File.WriteAllText(Path.Combine(Store(), "History", entry & ".txt"), text)
    End Sub

    ' Starts an import from a share that isn't there, which leaves the import status at Yes.
    Public Shared ReadOnly FailedImport As String() =
        {"tap 导入发音", "type TextBox1 127.0.0.1", "type TextBox2 1", "tap 开始导入", "wait 1", "back"}
End Class
