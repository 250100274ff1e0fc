Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports Xunit
Imports zalmeno.web.happySoapService

''' <summary>
''' General.ValidateServerCertificate, as HappyPortalService installs it for HTTPS requests.
''' </summary>
Public Class CertificateTests

    ''' <summary>
    ''' Tests the certificate check that building a HappyPortalService installs as the global
    ''' ServicePointManager.ServerCertificateValidationCallback. Accepted builds a service and then
    ''' invokes that global callback directly, with no chain and the given SslPolicyErrors. With
    ''' validate_SSLcertificate off, the result follows the system's errors alone. With it on, the
    ''' certificate must match config/server.crt, and the check throws when that file is missing.
    ''' The setting, ApplicationPath and the current directory are shared by the whole process, so
    ''' the second test restores all three in its Finally block.
    ''' </summary>
    Private Shared Function CertFile(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(CertificateTests).Assembly.Location), "certs", name)
    End Function

    Private Shared Function Cert(ByVal name As String) As X509Certificate
        Return X509Certificate.CreateFromCertFile(CertFile(name))
    End Function

    Private Shared Function Accepted(ByVal certificate As X509Certificate, Optional ByVal errors As Security.SslPolicyErrors = Security.SslPolicyErrors.None) As Boolean
        Dim portal As New HappyPortalService()
        Return ServicePointManager.ServerCertificateValidationCallback.Invoke(portal, certificate, Nothing, errors)
    End Function

    ''' <summary>
    ''' validate_SSLcertificate is application-scoped (read-only in code): set through the settings' indexer.
    ''' </summary>
    Private Shared Sub SetValidation(ByVal value As Boolean)
        ClientSettings.Settings()("validate_SSLcertificate") = value
    End Sub

    <Fact>
    Sub Validation_off_leaves_it_to_the_system_check()
        Assert.True(Accepted(Cert("other.crt")))
        ' With validation off, a chain error alone is enough to refuse even a certificate that
        ' would otherwise be accepted.
        Assert.False(Accepted(Cert("other.crt"), Security.SslPolicyErrors.RemoteCertificateChainErrors))
    End Sub

    <Fact>
    Sub Validation_on_compares_with_config_server_crt_and_needs_it()
        ' A random directory name under the temp path gives each run its own config folder, so a
        ' server.crt from an earlier run cannot be picked up.
        Dim app As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim cwd As String = Environment.CurrentDirectory
        Directory.CreateDirectory(Path.Combine(app, "config"))
        File.Copy(CertFile("portal.crt"), Path.Combine(app, "config", "server.crt"))
        ' ApplicationPath is General.APP_PATH, shared by every instance
        Dim portal As New HappyPortalService With {.ApplicationPath = app}
        SetValidation(True)
        Try
            ' without the file under ApplicationPath the check falls back to .\config\server.crt
            Environment.CurrentDirectory = app
            Assert.True(Accepted(Cert("portal.crt")))
            ' The only difference from the previous call is the certificate, so this refusal comes
            ' from comparing it with server.crt.
            Assert.False(Accepted(Cert("other.crt")))
            File.Delete(Path.Combine(app, "config", "server.crt"))
            ' After the delete, neither ApplicationPath nor the current directory holds
            ' config/server.crt, and the FileNotFoundException comes out of the callback itself
            ' rather than becoming a refusal.
            Assert.Throws(Of FileNotFoundException)(Function() Accepted(Cert("portal.crt")))
        Finally
            ' Validation is turned off first so that later tests see the system-only check again.
            SetValidation(False)
            portal.ApplicationPath = Nothing
            Environment.CurrentDirectory = cwd
            Directory.Delete(app, True)
        End Try
    End Sub
End Class
