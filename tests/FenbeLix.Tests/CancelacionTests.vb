Imports System.Diagnostics
Imports System.Net
Imports System.Xml
Imports System.Xml.Xsl

''' <summary>FenbeLix.exe corre como lo corren sus usuarios, bajo Xvfb, contra los stand-ins de SQL Server y de Solución Factible.</summary>
Public Class CancelacionTests

    ''' <summary>Los avisos del programa van a una pantalla propia, para no cerrar los de otros proyectos de pruebas.</summary>
    Private Shared ReadOnly Pantalla As Process = PantallaPropia.Inicia(":72")

    ''' <summary>
    ''' Four levels above the test output is the repository root. It is used both for this program's
    ''' build and for another project's 4.0 XSLT.
    ''' </summary>
    Private Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private Shared ReadOnly Programa As String = Path.Combine(Raiz, "007_FenbeLix", "src", "bin", "Debug")
    ''' <summary>
    ''' The same RFC goes into the certificate's x500UniqueIdentifier and the receipt's Emisor, so
    ''' the two match.
    ''' </summary>
    Private Const Rfc As String = "EKU9003173C9"

    Private Shared Function Ejecutar(nombre As String, argumentos As String, directorio As String) As Process
        Dim info As New ProcessStartInfo(nombre, argumentos) With {.UseShellExecute = False, .WorkingDirectory = directorio}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ''' <summary>Corre FenbeLix.exe &lt;empresa&gt; &lt;carpeta&gt; "&lt;uuid&gt;|02|", cerrando cada aviso con Enter, y espera cancel.txt.</summary>
    Private Shared Sub Cancelar(empresa As Integer, carpeta As String, uuid As String)
        ' Arguments: company number, folder, and a quoted "UUID|02|". The working directory is the
        ' program folder.
        Using proceso As Process = Ejecutar("mono", String.Format("FenbeLix.exe {0} ""{1}"" ""{2}|02|""", empresa, carpeta, uuid), Programa)
            Dim limite As DateTime = DateTime.Now.AddSeconds(90)
            ' Same wait as elsewhere: poll every 1.5 seconds for up to 90 seconds, pressing Enter
            ' on this project's own display to close each message box.
            While Not proceso.WaitForExit(1500) AndAlso DateTime.Now < limite
                Ejecutar("xdotool", "key Return", Programa).WaitForExit()
            End While
            If Not proceso.HasExited Then proceso.Kill()
        End Using
        ' cancel.txt in the folder is the completion marker. Which other files appear depends on
        ' the PAC.
        Assert.True(File.Exists(Path.Combine(carpeta, "cancel.txt")), "No se escribió cancel.txt")
    End Sub

    ''' <summary>Un CSD de prueba (cfdis.cer, cfdis.key con contraseña 12345678a, k.pem para sellar) en una carpeta nueva.</summary>
    Private Shared Function NuevaCarpeta() As String
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "fenbelix-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        For Each comando As String In {
            "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 30 -subj ""/CN=EMPRESA/x500UniqueIdentifier=" & Rfc & """ -set_serial 0x3330303031303030303030353030303033343136",
            "x509 -in c.pem -outform DER -out cfdis.cer",
            "pkcs8 -topk8 -inform PEM -in k.pem -outform DER -v2 des3 -passout pass:12345678a -out cfdis.key"}
            ' Steps run one at a time because each reads what the previous one wrote.
            Ejecutar("openssl", comando, carpeta).WaitForExit()
        Next
        Return carpeta
    End Function

    ''' <summary>La empresa y sus datos de PAC; las contraseñas se guardan cifradas, como el programa las lee.</summary>
    Private Shared Sub Empresa(numero As Integer, pac As String, prueba As String, carpeta As String)
        ' The company has no registro patronal. Both passwords are stored encrypted, as the
        ' program decrypts them. The certificate path points at this folder's cfdis.cer, and the
        ' PAC name and test flag pick the cancellation route.
        AltaEmpresa(numero, Nothing, New Dictionary(Of String, Object) From {{"NombrePAC", pac}, {"UsuarioProveedor", "usuario.prueba"},
            {"ClaveProveedor", Cifrado("<ENCRYPTION_KEY>", "Clave.Prueba1")}, {"TimbradoDePrueba", prueba},
            {"ArchivoCertificado", Path.Combine(carpeta, "cfdis.cer")}, {"ClaveCertificado", Cifrado("<ENCRYPTION_KEY>", "12345678a")}})
    End Sub

    ''' <summary>Sella un recibo de nómina 4.0 con el CSD de la carpeta y lo timbra en el stand-in de Solución Factible; da su UUID.</summary>
    Private Shared Function Timbrar(carpeta As String) As String
        Dim doc As New XmlDocument()
        ' The placeholders are {0} a random folio from 1 to 999998, {1} the RFC and {2} the Base64
        ' certificate, so repeated runs send different receipts.
        doc.LoadXml(String.Format(Plantilla, New Random().Next(1, 999999), Rfc, Convert.ToBase64String(File.ReadAllBytes(Path.Combine(carpeta, "cfdis.cer")))))
        Dim xslt As New XslCompiledTransform()
        xslt.Load(Path.Combine(Raiz, "008_DramereleFact", "src", "Resources", "cadenaoriginal_4_0.xslt"))
        Dim cadena As New StringWriter()
        xslt.Transform(doc, Nothing, cadena)
        File.WriteAllText(Path.Combine(carpeta, "cadena.txt"), cadena.ToString())
        ' The cadena is signed with k.pem using SHA-256. The Sello, empty in the template, is
        ' filled in only afterwards.
        Ejecutar("openssl", "dgst -sha256 -sign k.pem -out sello.bin cadena.txt", carpeta).WaitForExit()
        doc.DocumentElement.SetAttribute("Sello", Convert.ToBase64String(File.ReadAllBytes(Path.Combine(carpeta, "sello.bin"))))

        Dim cliente As New WebClient()
        cliente.Headers("Content-Type") = "text/xml; charset=utf-8"
        cliente.Headers("SOAPAction") = "urn:timbrar"
        Dim respuesta As New XmlDocument()
        ' The sealed CFDI goes Base64-encoded (UTF-8) inside a SOAP timbrar call to the local
        ' service, unzipped.
        respuesta.LoadXml(cliente.UploadString("http://127.0.0.1:8085/ws/services/Timbrado", "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><timbrar xmlns=""http://timbrado.ws.cfdi.solucionfactible.com"">" &
            "<usuario>usuario.prueba</usuario><password>Clave.Prueba1</password><cfdi>" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(doc.OuterXml)) & "</cfdi><zip>false</zip></timbrar></s:Body></s:Envelope>"))
        ' Takes the first uuid element in the xsd namespace; an answer without one makes this line
        ' throw.
        Return respuesta.GetElementsByTagName("uuid", "http://timbrado.ws.cfdi.solucionfactible.com/xsd")(0).InnerText
    End Function

    Private Const Plantilla As String = "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" Version=""4.0"" Serie=""N"" Folio=""{0}"" Fecha=""2024-01-15T10:00:00"" Sello="""" NoCertificado=""30001000000500003416"" Certificado=""{2}"" SubTotal=""500.00"" Moneda=""MXN"" Total=""500.00"" TipoDeComprobante=""N"" Exportacion=""01"" MetodoPago=""PUE"" LugarExpedicion=""06000"">" &
        "<cfdi:Emisor Rfc=""{1}"" Nombre=""EMPRESA DE PRUEBA"" RegimenFiscal=""601""/>" &
        "<cfdi:Receptor Rfc=""XAXX010101000"" Nombre=""TRABAJADOR DE PRUEBA"" DomicilioFiscalReceptor=""06000"" RegimenFiscalReceptor=""605"" UsoCFDI=""CN01""/>" &
        "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""84111505"" Cantidad=""1"" ClaveUnidad=""ACT"" Descripcion=""Pago de nomina"" ValorUnitario=""500.00"" Importe=""500.00"" ObjetoImp=""01""/></cfdi:Conceptos>" &
        "</cfdi:Comprobante>"

    <Fact>
    Public Sub CancelaEnPruebasUnUUIDTimbrado()
        Dim carpeta As String = NuevaCarpeta()
        ' Test mode "S" with this PAC name should produce a .cnl acuse and no .log.
        Empresa(9901, "SIISARH SF", "S", carpeta)
        Dim uuid As String = Timbrar(carpeta)

        Cancelar(9901, carpeta, uuid)

        Dim acuse As String = File.ReadAllText(Path.Combine(carpeta, uuid & ".cnl"))
        ' The acuse begins with status 200 and names the UUID as its transactionId.
        Assert.StartsWith("200", acuse)
        Assert.Contains("transactionId: " & uuid, acuse)
        Assert.False(File.Exists(Path.Combine(carpeta, uuid & ".log")))
    End Sub

    <Fact>
    Public Sub UUIDDesconocidoEnProduccionDejaSuLog()
        Dim carpeta As String = NuevaCarpeta()
        ' Lower-case name and production mode: the test expects the same cancellation path, so the
        ' name is matched regardless of case.
        Empresa(9902, "siisarh sf", "N", carpeta)
        ' A UUID never stamped, so the service refuses it.
        Dim uuid As String = Guid.NewGuid().ToString().ToUpperInvariant()

        Cancelar(9902, carpeta, uuid)

        ' The refusal leaves a .log starting with 205 and no .cnl.
        Assert.StartsWith("205", File.ReadAllText(Path.Combine(carpeta, uuid & ".log")))
        Assert.False(File.Exists(Path.Combine(carpeta, uuid & ".cnl")))
    End Sub

    <Fact>
    Public Sub OtroPacSoloEscribeCancelTxt()
        Dim carpeta As String = NuevaCarpeta()
        Empresa(9903, "PAX", "S", carpeta)
        Dim uuid As String = Timbrar(carpeta)

        Cancelar(9903, carpeta, uuid)

        ' Only files named after the UUID, plus cancel.txt, are kept; the CSD files are ignored.
        ' With another PAC, cancel.txt must be the only file left.
        Assert.Equal({"cancel.txt"}, Directory.GetFiles(carpeta).Select(Function(f) Path.GetFileName(f)).Where(Function(f) f.StartsWith(uuid) OrElse f = "cancel.txt"))
    End Sub

End Class
