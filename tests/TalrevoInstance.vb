Imports System.Diagnostics
Imports System.Net.Sockets

''' <summary>
''' A private talreVo stand-in for a test class that changes talreVo's data: started on a port of its
''' own with the seed data, over https with the certificate stubs/talrevo/start set up, and stopped
''' at the end. The program reaches it with the host "localhost:" &amp; Port.
''' </summary>
Public Class TalrevoInstance
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly server As Process

    Public Sub New(Optional v10Only As Boolean = False)
        Dim free As New TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim certificates = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener")
        File.Copy(Path.Combine(certificates, "443.cer"), Path.Combine(certificates, Port & ".cer"), True)
        File.Copy(Path.Combine(certificates, "443.pvk"), Path.Combine(certificates, Port & ".pvk"), True)
        Dim stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "talrevo"))
        server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --data ""{2}""{3}", Path.Combine(stubs, "bin", "Debug", "net48", "talrevoStub.exe"), Port, Path.Combine(stubs, "data"), If(v10Only, " --v10", ""))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler server.OutputDataReceived, Sub() Return
        server.BeginOutputReadLine()
        For i = 1 To 300
            Try
                Using probe As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("The talreVo stand-in did not start on port " & Port)
    End Sub

    Public ReadOnly Property Host As String
        Get
            Return "localhost:" & Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub
End Class
