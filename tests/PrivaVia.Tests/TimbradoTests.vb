
''' <summary>PrivaVia.exe stamping a folder of payroll receipts, run as its users run it.</summary>
Public Class TimbradoTests

    ' Two receipts through the company's PAC: each comes back stamped, with its TFD cadena and QR,
    ' and the XML folder is emptied; the run ends with the marker.
    Private Shared Sub TimbraDos(numero As Integer, pac As String, prueba As String)
        ' NuevaCarpeta creates only the week folder and its XML subfolder, so any CFDIS folder
        ' found later was made by the program itself.
        Dim carpeta As String = NuevaCarpeta()
        Empresa(numero, pac, prueba, carpeta)
        Recibo(Path.Combine(carpeta, "XML", "R1.XML"), 1)
        Recibo(Path.Combine(carpeta, "XML", "R2.XML"), 2)

        ' Ejecutar returns how many dialogs it closed, so this also requires the run to have shown
        ' at least one dialog.
        Assert.True(Ejecutar(carpeta, numero, "PRUEBAS") >= 1)

        For Each nombre As String In {"R1", "R2"}
            Dim cfdi As String = Path.Combine(carpeta, "CFDIS", nombre)
            Dim timbre As String = Uuid(cfdi & ".XML")
            Assert.Contains(timbre, File.ReadAllText(cfdi & ".txt"))
            Assert.Contains(timbre, Qr(cfdi & ".BMP"))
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
            ' The receipt is left with an empty seal so the PAC rejects it; the test service is
            ' selected with "S".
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

        ' An unknown PAC name in PRODUCCION still has to show at least one dialog.
        Assert.True(Ejecutar(carpeta, 9805, "PRODUCCION") >= 1)

        ' The receipt stays in XML and no CFDIS folder appears, so nothing was sent, but the run
        ' still writes its marker.
        Assert.True(File.Exists(Path.Combine(carpeta, "XML", "R1.XML")))
        Assert.False(Directory.Exists(Path.Combine(carpeta, "CFDIS")))
        Assert.True(File.Exists(Marcador(carpeta)))
    End Sub
End Class
