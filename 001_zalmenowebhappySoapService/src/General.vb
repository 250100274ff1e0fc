''' <summary>
''' Holds the application path and a TLS callback that, when the validate_SSLcertificate setting is
''' on, accepts a server only if its certificate equals config\server.crt, searched under APP_PATH
''' first, then the working directory.
''' </summary>
Module General
    ''' <summary>
    ''' When Nothing, only the working-directory copy of config\server.crt is tried.
    ''' </summary>
    Public APP_PATH As String
    ' Return True to accept the certificate, False otherwise. Without the check against
    ' config\server.crt the system's own validation decides.
    Public Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        If My.Settings.validate_SSLcertificate = False Then
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        End If

        Dim certificate_path As String
        If APP_PATH IsNot Nothing Then
            certificate_path = IO.Path.Combine(APP_PATH, "config\server.crt")
            If Not IO.File.Exists(certificate_path) Then
                ' The relative path resolves against the current working directory, not the
                ' executable's folder.
                certificate_path = ".\config\server.crt"
            End If
        Else
            certificate_path = ".\config\server.crt"
        End If

        If IO.File.Exists(certificate_path) Then
            ' The sslPolicyErrors and chain are ignored here, so this match alone decides.
            If certificate.Equals(System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(certificate_path)) Then
                Return True
            Else
                Return False
            End If
        Else
            ' With neither file present it throws instead of returning False; the exception names
            ' no file.
            Throw New System.IO.FileNotFoundException()
        End If
    End Function
End Module
