Imports System.Diagnostics
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Xml.Xsl

''' <summary>CertificaXML.exe corre como lo corren sus usuarios, bajo Xvfb; los avisos se cierran con Enter.</summary>
Public Class CertificaXMLTests

    ''' <summary>Los avisos del programa van a una pantalla propia, para no cerrar los de otros proyectos de pruebas.</summary>
    Private Shared ReadOnly Pantalla As Process = PantallaPropia.Inicia(":71")

    ''' <summary>
    ''' Four levels above the test output folder is the repository root; from there this is the
    ''' program's Debug build. It is the working directory for launched processes unless one is
    ''' given, and the XSLT files used to check the seals are read from it.
    ''' </summary>
    Private Shared ReadOnly Programa As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "001_CertificaXML", "src", "bin", "Debug"))

    Private Shared Function Ejecutar(nombre As String, argumentos As String, Optional directorio As String = Nothing) As Process
        Dim info As New ProcessStartInfo(nombre, argumentos) With {.UseShellExecute = False, .WorkingDirectory = If(directorio, Programa)}
        ' MONO_IOMAP=all makes Mono resolve file names case-insensitively and accept "\"
        ' separators, so the program finds its files as it would on Windows.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ''' <summary>Corre el programa y cierra cada aviso hasta que escribe el marcador y termina.</summary>
    Private Shared Sub Correr(argumentos As String, marcador As String)
        Using proceso As Process = Ejecutar("mono", "CertificaXML.exe " & argumentos)
            ' Gives the program at most 90 seconds, checking every 1.5 seconds. While it is still
            ' running, an Enter key is sent through xdotool to the DISPLAY that Pantalla set,
            ' closing whatever message box is in front.
            Dim limite As DateTime = DateTime.Now.AddSeconds(90)
            While Not proceso.WaitForExit(1500) AndAlso DateTime.Now < limite
                Ejecutar("xdotool", "key Return").WaitForExit()
            End While
            ' A program still running at the deadline is killed so the test can finish; the assert
            ' below then reports the missing marker.
            If Not proceso.HasExited Then proceso.Kill()
        End Using
        Assert.True(File.Exists(marcador), "No se escribió " & marcador)
    End Sub

    ''' <summary>Un CSD de prueba: RFC en x500UniqueIdentifier y número de serie al estilo del SAT.</summary>
    Private Shared Sub CrearCSD(carpeta As String)
        Directory.CreateDirectory(carpeta)
        ' The certificate is self-signed with the RFC pair in x500UniqueIdentifier. The key is
        ' written as DES3-encrypted PKCS#8 DER, and its password is the one passed to the program
        ' as the third argument.
        For Each comando As String In {
            "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 30 -subj ""/CN=EMPRESA/x500UniqueIdentifier=EKU9003173C9 \/ XIQB891116QE4"" -set_serial 0x3330303031303030303030353030303033343136",
            "x509 -in c.pem -outform DER -out cfdis.cer",
            "pkcs8 -topk8 -inform PEM -in k.pem -outform DER -v2 des3 -passout pass:12345678a -out cfdis.key"}
            ' Each step is awaited because the next one reads the file it writes.
            Using p As Process = Ejecutar("openssl", comando, carpeta)
                p.WaitForExit()
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SellaCadaReciboDeLaCarpeta()
        ' A fresh GUID folder per run keeps runs and tests from seeing each other's files.
        Dim empresa As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim certificados As String = Path.Combine(empresa, "CERTIFICADO")
        Dim recibos As String = Path.Combine(empresa, "XML")
        CrearCSD(certificados)
        Directory.CreateDirectory(recibos)
        For Each recibo As String In {"R33.XML", "R40.XML"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", recibo), Path.Combine(recibos, recibo))
        Next

        ' The arguments are the certificate folder, the receipt folder and the key password. The
        ' marker is expected in their common parent.
        Correr(String.Format("""{0}"" ""{1}"" 12345678a", certificados, recibos), Path.Combine(empresa, "SelloVelvalor.txt"))

        Dim certificado As New X509Certificate2(Path.Combine(certificados, "cfdis.cer"))
        For Each recibo As String In {"R33.XML", "R40.XML"}
            Dim doc As New XmlDocument()
            doc.Load(Path.Combine(recibos, recibo))
            Dim raiz As XmlElement = doc.DocumentElement
            ' The program must have written the certificate number, and the Base64 of cfdis.cer's
            ' DER bytes, into each receipt's root element.
            Assert.Equal("30001000000500003416", raiz.GetAttribute("NoCertificado"))
            Assert.Equal(Convert.ToBase64String(certificado.RawData), raiz.GetAttribute("Certificado"))
            Dim xslt As New XslCompiledTransform()
            ' R33.XML is checked with the 3.3 cadena XSLT and any other receipt with the 4.0 one.
            xslt.Load(Path.Combine(Programa, "XSLT", If(recibo = "R33.XML", "cadenaoriginal_3_3.xslt", "cadenaoriginal_4_0.xslt")))
            Dim cadena As New StringWriter()
            xslt.Transform(doc, Nothing, cadena)
            ' For example, a 4.0 receipt's cadena must begin "||4.0|N|1|".
            Assert.StartsWith("||" & raiz.GetAttribute("Version") & "|N|1|", cadena.ToString())
            Dim rsa As RSACryptoServiceProvider = CType(certificado.PublicKey.Key, RSACryptoServiceProvider)
            ' The Sello must be a valid SHA-256 RSA signature, made with the certificate's key,
            ' over the UTF-8 bytes of that cadena. The receipt name is the failure message.
            Assert.True(rsa.VerifyData(Text.Encoding.UTF8.GetBytes(cadena.ToString()), "SHA256", Convert.FromBase64String(raiz.GetAttribute("Sello"))), recibo)
        Next
    End Sub

    <Fact>
    Public Sub UnArgumentoEsErrorDeConfiguracion()
        Dim empresa As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(empresa)
        ' With only the certificate folder given, which is never created, the program must still
        ' write the marker in its parent.
        Correr("""" & Path.Combine(empresa, "CERTIFICADO") & """", Path.Combine(empresa, "SelloVelvalor.txt"))
    End Sub

End Class
