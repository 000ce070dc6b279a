Imports System.Net
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SharePoint stand-in on a free loopback port for the tests, and stops it after them.
''' </summary>
Public Class SharePointFixture
    Implements IDisposable

    Public ReadOnly strBaseURL As String
    Private ReadOnly objProcess As Process

    ''' <summary>A loopback port that nothing listens on now.</summary>
    Public Shared Function fncFreePort() As Integer
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        fncFreePort = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
    End Function

    Public Sub New()
        Dim intPort As Integer = fncFreePort()

        Dim strExe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharePointStandIn.exe")
        Dim objInfo As New ProcessStartInfo("mono", """" & strExe & """ " & intPort & " ""Ann Admin <ann@example.com>"" ""Tom Tech <tom@example.com>""")
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardOutput = True
        objProcess = Process.Start(objInfo)
        Dim strLine As String = objProcess.StandardOutput.ReadLine()
        If strLine Is Nothing OrElse Not strLine.StartsWith("listening") Then Throw New Exception("SharePoint stand-in did not start: " & strLine)
        ' The base URL is set only after the "listening" line arrives.
        strBaseURL = "http://127.0.0.1:" & intPort
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Calling Kill on a process that has already exited throws, so the exit is checked first.
        If Not objProcess.HasExited Then objProcess.Kill()
    End Sub
End Class

<CollectionDefinition("SharePoint")>
Public Class SharePointCollection
    Implements ICollectionFixture(Of SharePointFixture)
End Class
