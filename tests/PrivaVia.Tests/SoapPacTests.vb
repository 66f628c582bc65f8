Imports System.Data.SqlClient
Imports System.Xml

''' <summary>PrivaVia.exe stamping through the SOAP PACs (FACTURE HOY, INVOICE ONE, SIISARH SF), run as its users run it.</summary>
Public Class SoapPacTests

    ' A week folder as the payroll leaves it, with CFDIS already beside XML: these clients write there
    ' without creating it.
    Private Shared Function Semana() As String
        Dim carpeta As String = NuevaCarpeta()
        Directory.CreateDirectory(Path.Combine(carpeta, "CFDIS"))
        Return carpeta
    End Function

    ' The company's Facture Hoy service number, kept in ClaveLicenciaSDK.
    Private Shared Sub Servicio(numero As Integer, servicio As String)
        Using cn As New SqlConnection("Data Source=127.0.0.1;Initial Catalog=NOMINA_CFDI;User Id=sa;Password=Apsi2013;"),
              cmd As New SqlCommand("UPDATE dbo.Parametros_Empresas SET ClaveLicenciaSDK = @s WHERE Empresa = @e", cn)
            cmd.Parameters.AddWithValue("@s", servicio)
            cmd.Parameters.AddWithValue("@e", numero)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Two receipts through the company's PAC (its test service when prueba is "S"): each comes back
    ' with a TFD the stand-in's SAT key signed, and its QR; the XML folder is emptied and the run
    ' ends with the marker.
    Private Shared Sub TimbraDos(numero As Integer, pac As String, prueba As String, Optional servicio As String = Nothing)
        Dim carpeta As String = Semana()
        Empresa(numero, pac, prueba, carpeta)
        If servicio IsNot Nothing Then SoapPacTests.Servicio(numero, servicio)
        Recibo(Path.Combine(carpeta, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(carpeta, "XML", "R2.XML"), 2)

        Ejecutar(carpeta, numero, "PRODUCCION")

        Dim uuids As New List(Of String)
        For Each nombre As String In {"R1", "R2"}
            uuids.Add(Uuid(Path.Combine(carpeta, "CFDIS", nombre & ".XML")))
            Assert.Contains(uuids.Last(), Qr(Path.Combine(carpeta, "CFDIS", nombre & ".BMP")))
        Next
        Assert.NotEqual(uuids(0), uuids(1))
        Assert.Empty(Directory.GetFiles(Path.Combine(carpeta, "XML")))
        Assert.True(File.Exists(Marcador(carpeta)))
    End Sub

    <Fact>
    Public Sub TimbraPorFactureHoy()
        TimbraDos(9811, "FACTURE HOY", "N", "5906390")
    End Sub

    <Fact>
    Public Sub TimbraPorInvoiceOne()
        TimbraDos(9812, "INVOICE ONE", "S")
    End Sub

    <Fact>
    Public Sub TimbraPorSolucionFactible()
        TimbraDos(9813, "SIISARH SF", "S")
    End Sub

    ' A receipt with no seal, sent to each PAC's other service: the PAC's reason lands in MAL.LOG, no
    ' stamped file is written and the receipt leaves the XML folder.
    <Fact>
    Public Sub ReciboRechazadoDejaSuLog()
        For Each caso In {New With {.Empresa = 9814, .Pac = "FACTURE HOY", .Prueba = "S"}, New With {.Empresa = 9815, .Pac = "INVOICE ONE", .Prueba = "N"},
                          New With {.Empresa = 9816, .Pac = "SIISARH SF", .Prueba = "N"}}
            Dim carpeta As String = Semana()
            Empresa(caso.Empresa, caso.Pac, caso.Prueba, carpeta)
            Recibo(Path.Combine(carpeta, "XML", "MAL.XML"), 3, sellar:=False)

            Ejecutar(carpeta, caso.Empresa, "PRODUCCION")

            Assert.Contains("302 - Sello mal formado", File.ReadAllText(Path.Combine(carpeta, "CFDIS", "MAL.LOG")))
            Assert.False(File.Exists(Path.Combine(carpeta, "CFDIS", "MAL.XML")))
            Assert.Empty(Directory.GetFiles(Path.Combine(carpeta, "XML")))
        Next
    End Sub

    ' Facture Hoy in production with no service number: nothing is sent, the failure goes to
    ' MAL.XML.LOG and the receipt counts as not stamped.
    <Fact>
    Public Sub FactureHoySinServicioDejaSuLog()
        Dim carpeta As String = Semana()
        Empresa(9817, "FACTURE HOY", "N", carpeta)
        Recibo(Path.Combine(carpeta, "XML", "MAL.XML"), 4)

        Ejecutar(carpeta, 9817, "PRODUCCION")

        Assert.Contains("InvalidCastException", File.ReadAllText(Path.Combine(carpeta, "CFDIS", "MAL.XML.LOG")))
        Assert.False(File.Exists(Path.Combine(carpeta, "CFDIS", "MAL.XML")))
    End Sub

    ' InvoiceOne's cancellation, through the client the program stamps with: a payroll receipt it
    ' stamped is cancelled at once with SAT's acuse, and asking again finds it cancelled already.
    <Fact>
    Public Sub InvoiceOneCancelaLoQueTimbro()
        Dim carpeta As String = Semana()
        Recibo(Path.Combine(carpeta, "XML", "C.XML"), New Random().Next(1000, 999999))
        Dim cliente As New PrivaVia.mx.invoiceone.TimbreCFDI()
        ' Under Mono the test host does not hand the program's settings to its classes: the client gets the
        ' address the program's configuration (this assembly's .config) gives it.
        Dim config As New XmlDocument()
        config.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        cliente.Url = config.SelectSingleNode("//setting[@name='PrivaVia_mx_invoiceone_TimbreCFDI']/value").InnerText
        Dim timbrado As String = cliente.ObtenerCFDIPrueba("usuario.prueba", "clave.prueba", File.ReadAllText(Path.Combine(carpeta, "XML", "C.XML"))).Xml
        Dim uuid As New Guid(Text.RegularExpressions.Regex.Match(timbrado, "UUID=""([^""]+)""").Groups(1).Value)
        Dim pfx As String = Convert.ToBase64String(File.ReadAllBytes(Path.Combine(AppContext.BaseDirectory, "csd_prueba.pfx")))

        Dim acuse = cliente.cancelaCFDIPruebas("usuario.prueba", "clave.prueba", "EKU9003173C9", {uuid}, pfx, "12345678a")

        Assert.Equal(PrivaVia.mx.invoiceone.EnumCancelado.Cancelado, acuse.Estatus)
        Assert.Contains(uuid.ToString().ToUpperInvariant(), acuse.Acuse)
        Assert.Equal(PrivaVia.mx.invoiceone.EnumCancelado.PreviamenteCancelado, cliente.cancelaCFDIPruebas("usuario.prueba", "clave.prueba", "EKU9003173C9", {uuid}, pfx, "12345678a").Estatus)
    End Sub
End Class
