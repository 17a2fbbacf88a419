Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The web application in its host, as web/start.sh runs it: Debian's fastcgi-mono-server4 behind
''' nginx on free ports of 127.0.0.1, serving src/'s Web.config, .ashx files and built dlls from a
''' root whose App_Data holds the test's database.
''' </summary>
Friend Class WebHost
    Implements IDisposable

    ''' <summary>
    ''' Each started server process is kept here so that Dispose can stop it and wait for it.
    ''' </summary>
    Private ReadOnly m_processes As New List(Of Process)
    Public ReadOnly BaseAddress As String

    ''' <summary>
    ''' The steps run in order: copy the app files, pick two ports, write the nginx config, start
    ''' both servers, then wait until each port accepts connections. BaseAddress is set only after
    ''' that, so callers never get an address nobody is serving.
    ''' </summary>
    Public Sub New(root As String)
        Dim output As String = AppDomain.CurrentDomain.BaseDirectory
        Dim run As String = Path.Combine(root, "nginx")
        ' bin receives the two assemblies the application loads. The nginx directory holds the
        ' generated config and the error log.
        IO.Directory.CreateDirectory(Path.Combine(root, "bin"))
        IO.Directory.CreateDirectory(run)
        For Each name As String In {"Web.config", "CVUpload.ashx", "CVDownload.ashx"}
            File.Copy(Path.Combine(output, "web", name), Path.Combine(root, name))
        Next
        For Each name As String In {"GARROLIXDirectory.dll", "BELNOVIK.Core.dll"}
            File.Copy(Path.Combine(output, name), Path.Combine(root, "bin", name))
        Next
        Dim port As Integer = FreePort()
        Dim fastcgiPort As Integer = FreePort()
        ' The template's placeholders are filled in with the root, the nginx directory and both
        ' ports. @FASTCGI_PORT@ is the same port fastcgi-mono-server4 is told to listen on.
        File.WriteAllText(Path.Combine(run, "nginx.conf"), File.ReadAllText(Path.Combine(output, "web", "nginx.conf")) _
            .Replace("@ROOT@", root).Replace("@RUN@", run).Replace("@PORT@", port.ToString()).Replace("@FASTCGI_PORT@", fastcgiPort.ToString()))
        Start("fastcgi-mono-server4", String.Format("/applications=/:{0} /socket=tcp:127.0.0.1:{1}", root, fastcgiPort))
        ' -p makes the nginx directory the prefix. "daemon off;" keeps nginx in the foreground, so
        ' the started process is the one Dispose later stops.
        Start("nginx", String.Format("-p {0} -e {0}/error.log -c {0}/nginx.conf -g ""daemon off;""", run))
        WaitForPort(fastcgiPort)
        WaitForPort(port)
        BaseAddress = "http://127.0.0.1:" & port & "/"
    End Sub

    Private Sub Start(fileName As String, arguments As String)
        m_processes.Add(Process.Start(New ProcessStartInfo(fileName, arguments) With {.UseShellExecute = False}))
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 lets the operating system choose a free port. The listener is stopped
        ' again so that a server can bind that port.
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Private Shared Sub WaitForPort(port As Integer)
        ' Connection attempts run up to 300 times, 100 ms apart, which is roughly 30 seconds. The
        ' first connect that succeeds ends the wait.
        For attempt As Integer = 1 To 300
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("Nothing listens on port " & port)
    End Sub

    ''' <summary>
    ''' Stops the host with SIGTERM, so that nginx ends its worker too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each started As Process In m_processes
            ' A process that has already exited is only waited on. Otherwise kill runs first and
            ' is waited for, and then the process itself is waited for, so every process has ended
            ' when Dispose returns.
            If Not started.HasExited Then Process.Start("kill", started.Id.ToString()).WaitForExit()
            started.WaitForExit()
        Next
    End Sub
End Class
