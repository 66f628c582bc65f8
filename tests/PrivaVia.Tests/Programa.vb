Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Xml.Xsl

' The test classes share one X display and close its dialogs, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs PrivaVia.exe as its users do: its rows in the database (through the SQL Server stand-in),
''' a folder of sealed receipts, the program started with its one argument, and each dialog it
''' leaves for a person answered (closed) from the X display the tests run in.
''' </summary>
Friend Module Programa
    ''' <summary>The program's dialogs go to a display of their own, so that other test projects' dialogs are not closed here.</summary>
    Private ReadOnly Pantalla As Process = PantallaPropia.Inicia(":73")

    Private ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
    Private ReadOnly Salida As String = Path.Combine(Raiz, "005_PrivaVia", "src", "bin", New DirectoryInfo(AppContext.BaseDirectory.TrimEnd("/"c, "\"c)).Name)
    Friend Const RegistroPatronal As String = "Y0000000105"

    ''' <summary>A new week folder like the payroll's (RutaCFDIS, registro patronal, 2024, SEM01) with its XML subfolder.</summary>
    Friend Function NuevaCarpeta() As String
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "privavia-" & Guid.NewGuid().ToString("N"), RegistroPatronal.Substring(0, 10), "2024", "SEM01")
        Directory.CreateDirectory(Path.Combine(carpeta, "XML"))
        Return carpeta
    End Function

    ''' <summary>Where the program writes its marker: the registro patronal's folder.</summary>
    Friend Function Marcador(carpeta As String) As String
        Return Path.Combine(carpeta, "..", "..", "TimbreVelvalor.txt")
    End Function

    ''' <summary>The company's row and its PAC settings; the PAC password is stored ciphered, as the program reads it.</summary>
    Friend Sub Empresa(numero As Integer, pac As String, prueba As String, carpeta As String)
        AltaEmpresa(numero, RegistroPatronal, New Dictionary(Of String, Object) From {{"NombrePAC", pac}, {"UsuarioProveedor", "usuario.prueba"},
            {"ClaveProveedor", Cifrado("CLAVE_CIFRADO", "clave.prueba")}, {"TimbradoDePrueba", prueba},
            {"RutaCFDIS", Path.GetFullPath(Path.Combine(carpeta, "..", "..", "..")) & Path.DirectorySeparatorChar}})
    End Sub

    ''' <summary>The UUID of a stamped CFDI, once its TFD carries the document's seal and the stand-in's SAT key signed it.</summary>
    Friend Function Uuid(cfdi As String) As String
        Dim doc As New XmlDocument()
        doc.Load(cfdi)
        Dim tfd As XmlElement = CType(doc.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital")(0), XmlElement)
        Dim cadena As String = String.Format("||1.1|{0}|{1}|{2}|{3}|{4}||", tfd.GetAttribute("UUID"), tfd.GetAttribute("FechaTimbrado"),
            tfd.GetAttribute("RfcProvCertif"), tfd.GetAttribute("SelloCFD"), tfd.GetAttribute("NoCertificadoSAT"))
        Dim sat As New X509Certificate2(Path.Combine(Raiz, "stubs", "Services", "sat_test.cer"))
        Assert.True(sat.GetRSAPublicKey().VerifyData(Text.Encoding.UTF8.GetBytes(cadena), Convert.FromBase64String(tfd.GetAttribute("SelloSAT")), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
        Assert.Equal(doc.DocumentElement.GetAttribute("Sello"), tfd.GetAttribute("SelloCFD"))
        Return tfd.GetAttribute("UUID")
    End Function

    ''' <summary>The text of a QR image the program wrote.</summary>
    Friend Function Qr(imagen As String) As String
        Using bmp As New Drawing.Bitmap(imagen)
            Return New ZXing.BarcodeReader().Decode(bmp).Text
        End Using
    End Function

    ''' <summary>A CFDI 4.0 payroll receipt sealed with the test CSD (or left with an empty seal).</summary>
    Friend Sub Recibo(archivo As String, folio As Integer, Optional sellar As Boolean = True, Optional descripcion As String = "Pago de nómina")
        Dim cert As New X509Certificate2(Path.Combine(AppContext.BaseDirectory, "csd_prueba.pfx"), "12345678a", X509KeyStorageFlags.Exportable)
        Dim doc As New XmlDocument()
        doc.LoadXml(String.Format(Plantilla, folio, Convert.ToBase64String(cert.RawData), descripcion))
        If sellar Then
            Dim xslt As New XslCompiledTransform()
            xslt.Load(Path.Combine(Raiz, "008_DramereleFact", "src", "Resources", "cadenaoriginal_4_0.xslt"))
            Dim cadena As New StringWriter()
            xslt.Transform(doc, Nothing, cadena)
            Dim sello As Byte() = cert.GetRSAPrivateKey().SignData(Text.Encoding.UTF8.GetBytes(cadena.ToString()), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            doc.DocumentElement.SetAttribute("Sello", Convert.ToBase64String(sello))
        End If
        doc.Save(archivo)
    End Sub

    Private Const Plantilla As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
        "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" Version=""4.0"" Serie=""N"" Folio=""{0}"" Fecha=""2024-01-15T10:00:00"" Sello="""" NoCertificado=""30001000000500003416"" Certificado=""{1}"" SubTotal=""1000.00"" Moneda=""MXN"" Total=""1000.00"" TipoDeComprobante=""N"" Exportacion=""01"" MetodoPago=""PUE"" LugarExpedicion=""06000"">" &
        "<cfdi:Emisor Rfc=""EKU9003173C9"" Nombre=""EMPRESA DE PRUEBA"" RegimenFiscal=""601""/>" &
        "<cfdi:Receptor Rfc=""XAXX010101000"" Nombre=""TRABAJADOR DE PRUEBA"" DomicilioFiscalReceptor=""06000"" RegimenFiscalReceptor=""605"" UsoCFDI=""CN01""/>" &
        "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""84111505"" Cantidad=""1"" ClaveUnidad=""ACT"" Descripcion=""{2}"" ValorUnitario=""1000.00"" Importe=""1000.00"" ObjetoImp=""01""/></cfdi:Conceptos>" &
        "</cfdi:Comprobante>"

    ''' <summary>Starts PrivaVia.exe "&lt;folder&gt;\|&lt;empresa&gt;|&lt;ambiente&gt;" from its folder and waits for it, closing each dialog it shows.</summary>
    Friend Function Ejecutar(carpeta As String, empresa As Integer, ambiente As String) As Integer
        Dim psi As New ProcessStartInfo("mono", String.Format("PrivaVia.exe ""{0}\|{1}|{2}""", carpeta, empresa, ambiente)) With {.WorkingDirectory = Salida, .UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim cerrados As Integer = 0
        Using p As Process = Process.Start(psi)
            Dim limite As DateTime = DateTime.Now.AddMinutes(2)
            While Not p.WaitForExit(300)
                cerrados += CerrarDialogos()
                If DateTime.Now > limite Then p.Kill() : Throw New TimeoutException("PrivaVia.exe no terminó")
            End While
        End Using
        Return cerrados
    End Function

    ' Xlib, to answer the program's message boxes: each shown dialog (a top-level window marked
    ' transient for its owner) gets WM_DELETE_WINDOW, as when a person closes it.
    <DllImport("libX11.so.6")> Private Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XDefaultRootWindow(d As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XQueryTree(d As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef n As Integer) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XGetWindowAttributes(d As IntPtr, w As IntPtr, atributos As Integer()) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XGetTransientForHint(d As IntPtr, w As IntPtr, ByRef dueno As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XInternAtom(d As IntPtr, nombre As String, existente As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XSendEvent(d As IntPtr, w As IntPtr, propagar As Boolean, mascara As IntPtr, evento As Long()) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XCloseDisplay(d As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XFree(p As IntPtr) As Integer
    End Function

    Private Function CerrarDialogos() As Integer
        Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
        If d = IntPtr.Zero Then Return 0
        Dim cerrados As Integer = 0
        Dim root, parent, hijos As IntPtr, n As Integer
        XQueryTree(d, XDefaultRootWindow(d), root, parent, hijos, n)
        For i As Integer = 0 To n - 1
            Dim w As IntPtr = Marshal.ReadIntPtr(hijos, i * IntPtr.Size)
            Dim atributos(63) As Integer, dueno As IntPtr
            ' map_state sits at byte 92 of XWindowAttributes (64-bit); 2 = IsViewable.
            If XGetWindowAttributes(d, w, atributos) <> 0 AndAlso atributos(23) = 2 AndAlso XGetTransientForHint(d, w, dueno) <> 0 Then
                Dim evento(23) As Long
                evento(0) = 33 : evento(4) = w.ToInt64() : evento(6) = 32  ' ClientMessage, window, format
                evento(5) = XInternAtom(d, "WM_PROTOCOLS", False).ToInt64()
                evento(7) = XInternAtom(d, "WM_DELETE_WINDOW", False).ToInt64()
                XSendEvent(d, w, False, IntPtr.Zero, evento)
                cerrados += 1
            End If
        Next
        If hijos <> IntPtr.Zero Then XFree(hijos)
        XCloseDisplay(d)
        If cerrados > 0 Then Threading.Thread.Sleep(500)
        Return cerrados
    End Function
End Module
