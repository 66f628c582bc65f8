Imports System.Diagnostics
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Datos del certificado de sello digital (CSD) y sello de la cadena original. El sello se hace con
''' .\OpenSSL\openssl.exe: la llave .key es PKCS#8 DER cifrada con la contraseña.
''' </summary>
Public Class ExtraerCertificado

    ''' <summary>
    ''' Regresa {número de certificado, certificado en base 64, RFC del titular}. El número de
    ''' certificado del SAT viene en el número de serie como texto ASCII.
    ''' </summary>
    Public Shared Function Extraer_certificado(ByVal rutaCer As String) As String()
        Dim cer As New X509Certificate2(rutaCer)
        Dim serie() As Byte = cer.GetSerialNumber()
        Array.Reverse(serie)
        Dim rfc As String = ""
        For Each linea As String In cer.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines).Split(ControlChars.Lf)
            ' x500UniqueIdentifier (2.5.4.45) guarda "RFC / RFC del representante"
            If linea.Contains("2.5.4.45=") Or linea.StartsWith("x500UniqueIdentifier=") Then
                rfc = linea.Substring(linea.IndexOf("=") + 1).Split("/"c)(0).Trim()
            End If
        Next
        Return {System.Text.Encoding.ASCII.GetString(serie), Convert.ToBase64String(cer.RawData), rfc}
    End Function

    ''' <summary>Sello SHA-256 (CFDI 3.3 y 4.0) en base 64, o "" si la llave o la contraseña fallan.</summary>
    Public Shared Function Sellar256(ByVal rutaKey As String, ByVal contrasena As String, ByVal cadena As String) As String
        Return Sellar(rutaKey, contrasena, cadena, "-sha256")
    End Function

    ''' <summary>Sello SHA-1 (CFDI 3.2) en base 64, o "" si la llave o la contraseña fallan.</summary>
    Public Shared Function Sellar2(ByVal rutaKey As String, ByVal contrasena As String, ByVal cadena As String) As String
        Return Sellar(rutaKey, contrasena, cadena, "-sha1")
    End Function

    Private Shared Function Sellar(ByVal rutaKey As String, ByVal contrasena As String, ByVal cadena As String, ByVal digesto As String) As String
        Dim baseTemp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Try
            File.WriteAllText(baseTemp & ".txt", cadena, New System.Text.UTF8Encoding(False))
            rutaKey = rutaKey.Replace("\"c, Path.DirectorySeparatorChar)
            If OpenSSL("pkcs8 -inform DER -in """ & rutaKey & """ -passin env:CLAVE_KEY -out """ & baseTemp & ".pem""", contrasena) AndAlso
               OpenSSL("dgst " & digesto & " -sign """ & baseTemp & ".pem"" -out """ & baseTemp & ".sig"" """ & baseTemp & ".txt""", contrasena) Then
                Return Convert.ToBase64String(File.ReadAllBytes(baseTemp & ".sig"))
            End If
            Return ""
        Finally
            For Each extension As String In {".txt", ".pem", ".sig"}
                File.Delete(baseTemp & extension)
            Next
        End Try
    End Function

    Private Shared Function OpenSSL(ByVal argumentos As String, ByVal contrasena As String) As Boolean
        Dim info As New ProcessStartInfo(Path.GetFullPath(Path.Combine("OpenSSL", "openssl.exe")), argumentos)
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.EnvironmentVariables("CLAVE_KEY") = contrasena
        Using proceso As Process = Process.Start(info)
            proceso.WaitForExit()
            Return proceso.ExitCode = 0
        End Using
    End Function

End Class
