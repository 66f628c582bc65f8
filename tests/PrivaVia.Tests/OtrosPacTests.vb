Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Xml

''' <summary>
''' PrivaVia.exe stamping through COMERCIO-DIGITAL, DIVERZA WEB SERVICE, BANBAJIO and DRAMEREL, and the
''' PAC clients' other public calls made directly, as their callers make them (paths written with "\"
''' as Form1 writes them: PrivaVia.runsettings gives the test host MONO_IOMAP=all), against the services stand-in.
''' </summary>
Public Class OtrosPacTests
    Private Const Usuario As String = "usuario.prueba", Clave As String = "clave.prueba", Rfc As String = "EKU9003173C9"

    Shared Sub New()
        ' Under Mono the settings are read from the starting program's configuration, here the test host's,
        ' so PrivaVia's own App.config values (this assembly's .config) are handed to them as the program gets them.
        Dim ajustes As System.Configuration.ApplicationSettingsBase = CType(GetType(ComercioDigital).Assembly.GetType("PrivaVia.My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
        Dim config As New XmlDocument()
        config.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        For Each ajuste As XmlElement In config.SelectNodes("//PrivaVia.My.MySettings/setting")
            ajustes(ajuste.GetAttribute("name")) = ajuste.InnerText.Trim()
        Next
    End Sub

    Public Sub New()
        ' The 3.2 calls read .\XSLT\cadenaoriginal_TFD_1_0.xslt from the working folder, as the program does.
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
    End Sub

    ''' <summary>A new week folder with its CFDIS folder, which these clients expect to find.</summary>
    Private Shared Function Carpeta() As String
        Dim c As String = NuevaCarpeta()
        Directory.CreateDirectory(Path.Combine(c, "CFDIS"))
        Return c
    End Function

    ' The stand-in gives a receipt sent again its first stamp: receipts to be cancelled get a folio of their own.
    Private Shared ReadOnly Azar As New Random()
    Private Shared Function Folio() As Integer
        SyncLock Azar
            Return Azar.Next(1000, 1000000000)
        End SyncLock
    End Function

    ' Detecno's service at the stand-in, bound as App.config binds it. Under Mono the WCF configuration is
    ' no longer seen once an ASMX client has run in the process, so the tests give it to the clients.
    Private Shared ReadOnly Enlace As New CustomBinding(New TextMessageEncodingBindingElement(MessageVersion.Soap11, Text.Encoding.UTF8), New HttpTransportBindingElement() With {.KeepAliveEnabled = False})
    Private Shared ReadOnly Detecno As New EndpointAddress("http://127.0.0.1:8085/PacDetecno/DetecnoPac.svc")

    Private Shared Function Cuenta(resultado As Array) As String
        Return String.Join(",", resultado.Cast(Of Integer)())
    End Function

    ' Through the program: two sealed receipts, one whose concept reads "Error", come back stamped with
    ' their TFD cadena and QR, an unsealed one gets its .LOG with the PAC's refusal, the XML folder is
    ' emptied and the marker written.
    Private Shared Sub TimbraDosYRechazaUno(numero As Integer, pac As String, prueba As String)
        Dim c As String = Carpeta()
        Empresa(numero, pac, prueba, c)
        Recibo(Path.Combine(c, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(c, "XML", "R2.XML"), 2, descripcion:="Pago de nómina, ajuste por Error de cálculo")
        Recibo(Path.Combine(c, "XML", "MAL.XML"), 3, sellar:=False)

        Ejecutar(c, numero, "PRUEBAS")

        For Each nombre As String In {"R1", "R2"}
            Dim cfdi As String = Path.Combine(c, "CFDIS", nombre)
            Dim timbre As String = Uuid(cfdi & ".XML")
            Assert.Contains(timbre, File.ReadAllText(cfdi & ".txt"))
            Assert.Contains(timbre, Qr(cfdi & ".BMP"))
        Next
        Assert.Contains("302 - Sello mal formado", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL.LOG")))
        Assert.Empty(Directory.GetFiles(Path.Combine(c, "XML")))
        Assert.True(File.Exists(Marcador(c)))
    End Sub

    <Fact>
    Public Sub TimbraPorComercioDigital()
        TimbraDosYRechazaUno(9821, "COMERCIO-DIGITAL", "S")
    End Sub

    <Fact>
    Public Sub TimbraPorDiverzaEnPruebas()
        TimbraDosYRechazaUno(9822, "DIVERZA WEB SERVICE", "S")
    End Sub

    <Fact>
    Public Sub TimbraPorBanBajio()
        TimbraDosYRechazaUno(9823, "BANBAJIO", "N")
    End Sub

    ' DRAMEREL goes through the SDK (3.3 and 4.0), whose licence check refuses: each receipt gets that
    ' message as its .LOG and leaves the XML folder.
    <Fact>
    Public Sub DramerelTerminaEnLaLicencia()
        Dim c As String = Carpeta()
        Empresa(9824, "DRAMEREL", "N", c)
        Recibo(Path.Combine(c, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(c, "XML", "R2.XML"), 2)
        File.WriteAllText(Path.Combine(c, "XML", "R2.XML"), File.ReadAllText(Path.Combine(c, "XML", "R2.XML")).Replace("http://www.sat.gob.mx/cfd/4", "http://www.sat.gob.mx/cfd/3").Replace("Version=""4.0""", "Version=""3.3"""))

        Ejecutar(c, 9824, "PRODUCCION")

        Assert.Equal("Licencia Inválida.", File.ReadAllText(Path.Combine(c, "CFDIS", "R1.LOG")))
        Assert.Equal("Licencia Inválida.", File.ReadAllText(Path.Combine(c, "CFDIS", "R2.LOG")))
        Assert.Empty(Directory.GetFiles(Path.Combine(c, "XML")))
    End Sub

    ' ComercioDigital.Timbrar (3.2: the answer is the TFD alone, merged into the receipt) and Timbrar3_3
    ' (the whole stamped CFDI); a refused receipt leaves its .LOG (NAME.LOG and NAME.XML.LOG).
    <Fact>
    Public Sub ComercioDigitalTimbra32y33()
        Dim c As String = Carpeta()
        For i As Integer = 1 To 2
            Recibo(Path.Combine(c, "XML", "R" & i & ".XML"), i)
            Recibo(Path.Combine(c, "XML", "MAL" & i & ".XML"), i, sellar:=False)
        Next

        Assert.Equal("1,0", Cuenta(ComercioDigital.Timbrar(Usuario, Clave, c & "\XML\R1.XML", 0, c, "PRUEBAS")))
        Assert.Equal("1,0", Cuenta(ComercioDigital.Timbrar3_3(Usuario, Clave, c & "\XML\R2.XML", 0, c, "PRODUCCION")))
        Assert.Equal("0,1", Cuenta(ComercioDigital.Timbrar(Usuario, Clave, c & "\XML\MAL1.XML", 0, c, "PRUEBAS")))
        Assert.Equal("0,1", Cuenta(ComercioDigital.Timbrar3_3(Usuario, Clave, c & "\XML\MAL2.XML", 0, c, "PRUEBAS")))

        Assert.Contains(Uuid(Path.Combine(c, "CFDIS", "R1.XML")), File.ReadAllText(Path.Combine(c, "CFDIS", "R1.TXT")))
        Assert.Contains(Uuid(Path.Combine(c, "CFDIS", "R2.XML")), File.ReadAllText(Path.Combine(c, "CFDIS", "R2.txt")))
        Assert.Contains("Error 302", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL1.LOG")))
        Assert.Contains("Error 302", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL2.XML.LOG")))
        Assert.Empty(Directory.GetFiles(Path.Combine(c, "XML")))
    End Sub

    ' Diversa (token) and Diversa2 (token and client id): Timbrar stamps the posted CFDI, Cancelar cancels
    ' a stamped one (its acuse replaces it in CFDIS); what the service refuses is logged with its status.
    <Fact>
    Public Sub DiverzaTimbraYCancela()
        ' 1: Diversa.Timbrar and Diversa.Cancelar, 2: Diversa.Timbrar3_3, 3: Diversa2.Timbrar and Cancelar.
        For n As Integer = 1 To 3
            Dim caso As Integer = n
            Dim c As String = Carpeta()
            Recibo(Path.Combine(c, "XML", "R1.XML"), Folio())
            Recibo(Path.Combine(c, "XML", "MAL.XML"), 2, sellar:=False)
            Dim timbra As Func(Of String, Array) = Function(f) If(caso = 1, Diversa.Timbrar(c, f, "token", "PRUEBAS"),
                If(caso = 2, Diversa.Timbrar3_3(c, f, "token", "PRODUCCION"), Diversa2.Timbrar(c, f, "cliente", "token", "PRUEBAS")))
            Dim cancela As Func(Of String, Array) = Function(f) If(caso = 3, Diversa2.Cancelar(c, f, "token", "PRODUCCION"), Diversa.Cancelar(c, f, "token", "PRUEBAS"))

            Assert.Equal("1,0", Cuenta(timbra(c & "\XML\R1.XML")))
            Assert.Equal("0,1", Cuenta(timbra(c & "\XML\MAL.XML")))
            Assert.Contains("(400)", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL.LOG")))
            Dim uuidR1 As String = Uuid(Path.Combine(c, "CFDIS", "R1.XML"))
            If caso = 2 Then Continue For

            File.Copy(Path.Combine(c, "CFDIS", "R1.XML"), Path.Combine(c, "XML", "R1.XML"))
            Recibo(Path.Combine(c, "XML", "MAL.XML"), 2, sellar:=False)
            Assert.Equal("1,0", Cuenta(cancela(c & "\XML\R1.XML")))
            Assert.Equal("0,1", Cuenta(cancela(c & "\XML\MAL.XML")))

            Dim acuse As String = File.ReadAllText(Path.Combine(c, "CFDIS", "R1.XML"))
            Assert.Contains(uuidR1.ToUpper(), acuse.ToUpper())
            Assert.Contains("201", acuse)
            Assert.Contains("(400)", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL.LOG")))
            Assert.Empty(Directory.GetFiles(Path.Combine(c, "XML")))
        Next
    End Sub

    ' Diversa2.Timbrar3_3 sends the receipt in JSON (v1) and reads the stamped one from its "content"; a
    ' refusal logs the request with the token hidden.
    <Fact>
    Public Sub Diversa2TimbraEnJson()
        Dim c As String = Carpeta()
        Recibo(Path.Combine(c, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(c, "XML", "MAL.XML"), 2, sellar:=False)

        Assert.Equal("1,0", Cuenta(Diversa2.Timbrar3_3(c, c & "\XML\R1.XML", "cliente", "token.secreto", "PRODUCCION", "30001000000500003416", Rfc)))
        Assert.Equal("0,1", Cuenta(Diversa2.Timbrar3_3(c, c & "\XML\MAL.XML", "cliente", "token.secreto", "PRODUCCION", "30001000000500003416", Rfc)))

        Assert.Contains(Uuid(Path.Combine(c, "CFDIS", "R1.XML")), File.ReadAllText(Path.Combine(c, "CFDIS", "R1.txt")))
        Dim log As String = File.ReadAllText(Path.Combine(c, "CFDIS", "MAL.LOG"))
        Assert.Contains("(400)", log)
        Assert.DoesNotContain("token.secreto", log)
    End Sub

    ''' <summary>SAT's cancellation request for one UUID, signed with the test CSD as its issuer signs it.</summary>
    Private Shared Function Solicitud(uuid As String) As String
        Dim doc As New XmlDocument()
        doc.LoadXml("<Cancelacion xmlns=""http://cancelacfd.sat.gob.mx"" RfcEmisor=""" & Rfc & """><Folios><Folio UUID=""" & uuid & """ Motivo=""02""/></Folios></Cancelacion>")
        Dim csd As New X509Certificate2(Path.Combine(AppContext.BaseDirectory, "csd_prueba.pfx"), "12345678a")
        Dim firma As New SignedXml(doc) With {.SigningKey = csd.GetRSAPrivateKey(), .KeyInfo = New KeyInfo()}
        firma.KeyInfo.AddClause(New KeyInfoX509Data(csd))
        Dim referencia As New Reference("")
        referencia.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        firma.AddReference(referencia)
        firma.ComputeSignature()
        doc.DocumentElement.AppendChild(doc.ImportNode(firma.GetXml(), True))
        Return doc.OuterXml
    End Function

    ' Detecno's 2025 contract: a stamp is recovered (TFD and acuse de envío) and cancelled with a signed SAT
    ' cancellation request; an unknown UUID is neither recovered nor cancelled.
    <Fact>
    Public Sub DetecnoRecuperaYCancela()
        Dim archivo As String = Path.Combine(Carpeta(), "XML", "R1.XML")
        Recibo(archivo, Folio())
        Dim otro As String = Guid.NewGuid().ToString().ToUpper()
        Using cliente As New Detecno2025.DetecnoPacClient(Enlace, Detecno)
            Dim timbre As Detecno2025.Xml = cliente.TimbrarCfdi(Usuario, Clave, File.ReadAllText(archivo), "1")
            Assert.True(timbre.Success, timbre.ErrDesc)

            Assert.Equal(timbre.XmlTfd, cliente.RecuperarTfd(Usuario, Clave, timbre.DocId, timbre.Uuid).XmlTfd)
            Assert.Equal(timbre.Uuid, cliente.RecuperarAcuseEnvio(Usuario, Clave, timbre.Uuid).Uuid)
            Assert.False(cliente.RecuperarTfd(Usuario, Clave, "", otro).Success)
            Assert.False(cliente.RecuperarAcuseEnvio(Usuario, Clave, otro).Success)

            Dim cancelado As Detecno2025.Xml = cliente.CancelacionCfdiConXML(Usuario, Clave, Rfc, Solicitud(timbre.Uuid))
            Assert.True(cancelado.Success, cancelado.Msg)
            Assert.Equal("201", cancelado.EstatusCanc)
            Assert.Equal("205", cliente.CancelacionCfdiConXML(Usuario, Clave, Rfc, Solicitud(otro)).EstatusCanc)
            Assert.False(cliente.CancelacionCfdiConXML("", "", Rfc, Solicitud(otro)).Success)
        End Using
    End Sub

    ' Detecno's earlier contract (PrivaVia.DetecnoPacClient): cancel by UUID, then its status.
    <Fact>
    Public Sub DetecnoCancelaPorUuidYConsulta()
        Dim archivo As String = Path.Combine(Carpeta(), "XML", "R1.XML")
        Recibo(archivo, Folio())
        Using cliente As New PrivaVia.DetecnoPacClient(Enlace, Detecno)
            Dim timbre As Timbrador.Xml = cliente.TimbrarCfdi(Usuario, Clave, File.ReadAllText(archivo))
            Assert.True(timbre.Success, timbre.ErrDesc)
            Dim tfd As New XmlDocument()
            tfd.LoadXml(timbre.XmlTfd)
            Dim uuidTimbre As String = tfd.DocumentElement.GetAttribute("UUID")

            Assert.Equal("Vigente", cliente.ConsultarEstatusCancelacion(Usuario, Clave, Rfc, uuidTimbre).EstatusCanc)
            Assert.Equal("201", cliente.CancelarCfdi(Usuario, Clave, Rfc, uuidTimbre).EstatusCanc)
            Assert.Equal("Cancelado", cliente.ConsultarEstatusCancelacion(Usuario, Clave, Rfc, uuidTimbre).EstatusCanc)
            Assert.Equal("No Encontrado", cliente.ConsultarEstatusCancelacion(Usuario, Clave, Rfc, Guid.NewGuid().ToString()).EstatusCanc)
            Assert.False(cliente.CancelarCfdi(Usuario, "", Rfc, uuidTimbre).Success)
        End Using
    End Sub

    ' FactureHoyClass.TimbrarFactureHoy (3.2, test or production service): the stamped CFDI comes back in
    ' Base64; a refusal (isError) leaves its message as NAME.LOG.
    <Fact>
    Public Sub FactureHoyTimbra32()
        Dim c As String = Carpeta()
        Recibo(Path.Combine(c, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(c, "XML", "MAL.XML"), 2, sellar:=False)

        Assert.Equal("1,0", Cuenta(FactureHoyClass.TimbrarFactureHoy(Usuario, Clave, c & "\XML\R1.XML", 1, c, "PRUEBAS")))
        Assert.Equal("0,1", Cuenta(FactureHoyClass.TimbrarFactureHoy(Usuario, Clave, c & "\XML\MAL.XML", 1, c, "PRODUCCION")))

        Assert.Contains(Uuid(Path.Combine(c, "CFDIS", "R1.XML")), File.ReadAllText(Path.Combine(c, "CFDIS", "R1.TXT")))
        Assert.Contains("302", File.ReadAllText(Path.Combine(c, "CFDIS", "MAL.LOG")))
        Assert.Empty(Directory.GetFiles(Path.Combine(c, "XML")))
    End Sub

    ' DramerelDLL (the SDK's earlier API, CFDI 3.2): a 4.0 receipt it cannot load is logged with the reason.
    <Fact>
    Public Sub DramerelDllRegistraLoQueNoCarga()
        Dim c As String = Carpeta()
        Recibo(Path.Combine(c, "XML", "R1.XML"), 1)

        Assert.Equal("0,1", Cuenta(DramerelDLL.TimbrarUnoxUno(c, c & "\XML\R1.XML", Usuario, Clave, Rfc, "", "PRUEBAS")))

        Assert.Contains("La version de archivo a cargar es diferente a la esperada: CFDI 3.2.", File.ReadAllText(Path.Combine(c, "CFDIS", "R1.LOG")))
        Assert.False(File.Exists(Path.Combine(c, "XML", "R1.XML")))
    End Sub

    ' A stamped 3.2 receipt with payroll 1.2, as the 3.2 calls read it: its payroll version, its QR data with
    ' the total in ten integer and six decimal digits, and its schema location taken out.
    <Fact>
    Public Sub UnRecibo32DaSuNominaYSuQrLlevaElTotalConCeros()
        Dim archivo As String = Path.Combine(Carpeta(), "CFDIS", "R32.XML")
        File.WriteAllText(archivo, "<?xml version=""1.0"" encoding=""UTF-8""?><cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" " &
            "xsi:schemaLocation=""http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd"" version=""3.2"" total=""1234.56""><cfdi:Emisor rfc=""EKU9003173C9""/><cfdi:Receptor rfc=""XAXX010101000""/>" &
            "<cfdi:Complemento><nomina12:Nomina xmlns:nomina12=""http://www.sat.gob.mx/nomina12"" Version=""1.2""/><tfd:TimbreFiscalDigital xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" version=""1.0"" UUID=""AD662D33-6934-459C-A128-BDF0393E0F44""/></cfdi:Complemento></cfdi:Comprobante>")

        Assert.Equal("1.2", Global.PrivaVia.Utilerias.AccesoDisco.TipoCFDI_V2(archivo))
        Assert.Equal("?re=EKU9003173C9&rr=XAXX010101000&tt=0000001234.560000&id=AD662D33-6934-459C-A128-BDF0393E0F44", Global.PrivaVia.Utilerias.AccesoDisco.GeneraDatosQR(archivo))
        Global.PrivaVia.Utilerias.AccesoDisco.QuitaElemento(archivo)
        Assert.DoesNotContain("schemaLocation", File.ReadAllText(archivo))
    End Sub
End Class
