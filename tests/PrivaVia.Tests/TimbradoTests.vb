Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml

''' <summary>PrivaVia.exe stamping a folder of payroll receipts, run as its users run it.</summary>
Public Class TimbradoTests

    ' Two receipts through the company's PAC: each comes back stamped, with its TFD cadena and QR,
    ' and the XML folder is emptied; the run ends with the marker.
    Private Shared Sub TimbraDos(numero As Integer, pac As String, prueba As String)
        Dim carpeta As String = NuevaCarpeta()
        Empresa(numero, pac, prueba, carpeta)
        Recibo(Path.Combine(carpeta, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(carpeta, "XML", "R2.XML"), 2)

        Assert.True(Ejecutar(carpeta, numero, "PRUEBAS") >= 1)

        Dim sat As New X509Certificate2(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "Services", "sat_test.cer"))
        For Each nombre As String In {"R1", "R2"}
            Dim cfdi As String = Path.Combine(carpeta, "CFDIS", nombre)
            Dim doc As New XmlDocument()
            doc.Load(cfdi & ".XML")
            Dim tfd As XmlElement = CType(doc.GetElementsByTagName("tfd:TimbreFiscalDigital")(0), XmlElement)
            Dim cadena As String = String.Format("||1.1|{0}|{1}|{2}|{3}|{4}||", tfd.GetAttribute("UUID"), tfd.GetAttribute("FechaTimbrado"),
                tfd.GetAttribute("RfcProvCertif"), tfd.GetAttribute("SelloCFD"), tfd.GetAttribute("NoCertificadoSAT"))
            Assert.True(sat.GetRSAPublicKey().VerifyData(Text.Encoding.UTF8.GetBytes(cadena), Convert.FromBase64String(tfd.GetAttribute("SelloSAT")), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
            Assert.Contains(tfd.GetAttribute("UUID"), File.ReadAllText(cfdi & ".txt"))
            Assert.True(New FileInfo(cfdi & ".BMP").Length > 0)
        Next
        Assert.Empty(Directory.GetFiles(Path.Combine(carpeta, "XML")))
        Assert.True(File.Exists(Marcador(carpeta)))
    End Sub

    <Fact>
    Public Sub TimbraPorPAX()
        TimbraDos(9801, "pax", "N")
    End Sub

    <Fact>
    Public Sub TimbraPorDetecnoEnPruebas()
        TimbraDos(9802, "Detecno", "S")
    End Sub

    <Fact>
    Public Sub ReciboRechazadoDejaSuLog()
        For Each caso In {New With {.Empresa = 9803, .Pac = "PAX"}, New With {.Empresa = 9804, .Pac = "DETECNO"}}
            Dim carpeta As String = NuevaCarpeta()
            Empresa(caso.Empresa, caso.Pac, "S", carpeta)
            Recibo(Path.Combine(carpeta, "XML", "MAL.XML"), 3, sellar:=False)

            Ejecutar(carpeta, caso.Empresa, "PRUEBAS")

            Assert.Contains("Error en el archivo: MAL.XML", File.ReadAllText(Path.Combine(carpeta, "CFDIS", "MAL.LOG")))
            Assert.False(File.Exists(Path.Combine(carpeta, "CFDIS", "MAL.XML")))
        Next
    End Sub

    <Fact>
    Public Sub PacDesconocidoEstaEnDesarrollo()
        Dim carpeta As String = NuevaCarpeta()
        Empresa(9805, "OTRO PAC", "N", carpeta)
        Recibo(Path.Combine(carpeta, "XML", "R1.XML"), 1, sellar:=False)

        Assert.True(Ejecutar(carpeta, 9805, "PRODUCCION") >= 1)

        Assert.True(File.Exists(Path.Combine(carpeta, "XML", "R1.XML")))
        Assert.False(Directory.Exists(Path.Combine(carpeta, "CFDIS")))
        Assert.True(File.Exists(Marcador(carpeta)))
    End Sub
End Class
