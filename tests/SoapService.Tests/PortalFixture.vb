Imports System.IO

''' <summary>
''' Starts the portal stand-in (stubs/PortalStub) on the port of the Url in 001's settings (this
''' project's App.config, applied through ClientSettings) and ends it after the tests.
''' </summary>
Public Class PortalFixture
    Implements IDisposable
    Private ReadOnly stub As Process

    Public Sub New()
        ClientSettings.ApplyTestConfig()
        ' tests/<project>/bin/<configuration>/<framework> -> stubs/PortalStub/bin/<configuration>/<framework>
        Dim dir As New DirectoryInfo(Path.GetDirectoryName(GetType(PortalFixture).Assembly.Location))
        Dim exe As String = Path.Combine(dir.Parent.Parent.Parent.Parent.Parent.FullName, "stubs", "PortalStub", "bin", dir.Parent.Name, dir.Name, "PortalStub.exe")
        stub = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & New Uri(Url).Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ready = stub.StandardOutput.ReadLineAsync()
        If Not ready.Wait(30000) OrElse ready.Result Is Nothing Then
            Dispose()
            Throw New InvalidOperationException("portal stand-in did not start: " & exe)
        End If
    End Sub

    ''' <summary>
    ''' The portal's Url as every new ServiceClient takes it.
    ''' </summary>
    Public Property Url As String
        Get
            Return CStr(ClientSettings.Settings()("zalmeno_happyservice_url"))
        End Get
        Set(ByVal value As String)
            ClientSettings.Settings()("zalmeno_happyservice_url") = value
        End Set
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not stub.HasExited Then stub.Kill()
        stub.WaitForExit(10000)
        stub.Dispose()
    End Sub
End Class
