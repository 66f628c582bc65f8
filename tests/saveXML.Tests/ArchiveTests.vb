' saveXML run as its users run it: the program started with its one argument under the X display,
' against the SQL Server stand-in (started before the tests) and its PostgreSQL database NOMINA_CFDI.
' Every run ends on a message box, so a run is over once its log files are written.
Public Class ArchiveTests
    Const Cn As String = "Data Source=127.0.0.1;Initial Catalog=NOMINA_CFDI;User Id=sa;Password=Apsi2013;Pooling=false"
    Const Rfc As String = "-XEXX010101HDFXXX09-"

    Private Shared Function NewFolder(empresa As Integer) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "saveXML" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "CFDIS"))
        Using c As New SqlConnection(Cn), cmd As New SqlCommand("DELETE FROM dbo.CFDI WHERE empresa = @e", c)
            cmd.Parameters.AddWithValue("@e", empresa)
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
        Return dir
    End Function

    ''' <summary>Writes CFDIS\name.ext with contents of its own and returns them.</summary>
    Private Shared Function Put(dir As String, name As String, run As Integer) As Byte()
        Dim data As Byte() = Text.Encoding.UTF8.GetBytes("<cfdi n=""" & name & """ corrida=""" & run & """>Nómina ñ</cfdi>")
        If name.EndsWith(".PDF") Then data = New Byte() {0, 255, 37, 80, 68, 70, CByte(run), 0, 128}
        File.WriteAllBytes(Path.Combine(dir, "CFDIS", name), data)
        Return data
    End Function

    ''' <summary>Runs saveXML.exe on the folder; returns the error log's text, or Nothing.</summary>
    Private Shared Function Run(dir As String, usuario As String, expectErrors As Boolean) As String
        Dim log As String = Path.Combine(dir, "RESGUARDOAPSI.TXT"), errs As String = Path.Combine(dir, "ERRORESRESGUARDOAPSI.TXT")
        File.Delete(log)
        Dim si As New ProcessStartInfo("mono", "saveXML.exe """ & dir & "/|1|20240115|" & usuario & "|PNG""")
        si.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        si.UseShellExecute = False
        si.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(si)
            Dim waited As Integer = 0
            While Not (File.Exists(log) AndAlso (File.Exists(errs) OrElse Not expectErrors)) AndAlso Not p.HasExited AndAlso waited < 30000
                Threading.Thread.Sleep(200) : waited += 200
            End While
            ' Leave it time to write the error log, then close its closing message box.
            p.WaitForExit(1500)
            If Not p.HasExited Then p.Kill()
        End Using
        Assert.True(File.Exists(log), "RESGUARDOAPSI.TXT not written")
        Return If(File.Exists(errs), File.ReadAllText(errs), Nothing)
    End Function

    Private Shared Function Rows(empresa As Integer) As List(Of Object())
        Dim list As New List(Of Object())
        Using c As New SqlConnection(Cn), cmd As New SqlCommand("SELECT codigo, tiponom, nomina, periodo, ayo_operacion, fileXml, filePdf, nameXml, namePdf, usuario FROM dbo.CFDI WHERE empresa = @e ORDER BY codigo", c)
            cmd.Parameters.AddWithValue("@e", empresa)
            c.Open()
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim v(r.FieldCount - 1) As Object
                    r.GetValues(v)
                    list.Add(v)
                End While
            End Using
        End Using
        Return list
    End Function

    <Fact>
    Public Sub ArchivesEachPairThenUpdatesItOnTheNextRun()
        Dim dir As String = NewFolder(91)
        Dim a As String = "E91" & Rfc & "833-ORD232013", b As String = "E91" & Rfc & "834-ORD072014-01"
        Dim ax = Put(dir, a & ".XML", 1), ap = Put(dir, a & ".PDF", 1), bx = Put(dir, b & ".XML", 1), bp = Put(dir, b & ".PDF", 1)

        Assert.Null(Run(dir, "capturista", False))
        Dim r = Rows(91)
        Assert.Equal(2, r.Count)
        Assert.Equal(New Object() {833, 1, "ORD", 23, 2013, ax, ap, a & ".XML", a & ".PDF", "capturista"}, r(0))
        Assert.Equal(New Object() {834, 1, "ORD", 7, 2014, bx, bp, b & ".XML", b & ".PDF", "capturista"}, r(1))
        ' What the public RestoreFiles reads back, through its stored procedure (APSIADO.INI in the working folder).
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim back = Global.saveXML.Data.FilesBinary.ObtieneRecuperaCFDI(91, 833, "ORD", 23, 2013)
        Assert.Equal(New Object() {ax, ap, a & ".XML"}, New Object() {back(0)("fileXml"), back(0)("filePdf"), back(0)("nameXml")})

        ' Same receipts again, new contents: the rows are updated, keeping who archived them first.
        ax = Put(dir, a & ".XML", 2) : ap = Put(dir, a & ".PDF", 2) : bx = Put(dir, b & ".XML", 2) : bp = Put(dir, b & ".PDF", 2)
        Assert.Null(Run(dir, "otro", False))
        r = Rows(91)
        Assert.Equal(2, r.Count)
        Assert.Equal(New Object() {ax, ap, "capturista"}, New Object() {r(0)(5), r(0)(6), r(0)(9)})
        Assert.Equal(New Object() {bx, bp, "capturista"}, New Object() {r(1)(5), r(1)(6), r(1)(9)})
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub XmlWithoutItsPdfIsReportedAndTheOthersStillArchived()
        Dim dir As String = NewFolder(92)
        Dim a As String = "E92" & Rfc & "900-ORD012015", b As String = "E92" & Rfc & "901-ORD012015"
        Put(dir, a & ".XML", 1) : Put(dir, a & ".PDF", 1) : Put(dir, b & ".XML", 1)

        Dim errs As String = Run(dir, "capturista", True)
        Assert.Contains("No se encontro el archivo: ", errs)
        Assert.Contains(b & ".PDF", errs)
        Assert.DoesNotContain(a, errs)
        Dim r = Rows(92)
        Assert.Single(r)
        Assert.Equal(900, r(0)(0))
        Directory.Delete(dir, True)
    End Sub
End Class
