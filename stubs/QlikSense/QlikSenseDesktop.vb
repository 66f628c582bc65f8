' Stand-in for Qlik Sense Desktop (QlikSense.exe, installed per user under
' %LOCALAPPDATA%\Programs\Qlik\Sense). Like the app the launcher prepares, it reads the connection
' the launcher wrote to Documents\Qlik\Sense\Apps\cnx.cfg (an OLEDB CONNECT TO [...] statement),
' loads the rows of the qlik_kardex_anual view through it, logs both to Documents\Qlik\Sense\Log
' and shows them in a window.
Module QlikSenseDesktop

    Sub Main()
        Dim docs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim cfg As String = File.ReadAllText(Path.Combine(docs, "Qlik", "Sense", "Apps", "cnx.cfg"))

        ' Key=value pairs between the brackets of OLEDB CONNECT TO [...].
        Dim props As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim inner As String = cfg.Substring(cfg.IndexOf("["c) + 1, cfg.LastIndexOf("]"c) - cfg.IndexOf("["c) - 1)
        For Each pair As String In inner.Split(";"c)
            If pair.Contains("=") Then props(pair.Split("="c)(0).Trim()) = pair.Substring(pair.IndexOf("="c) + 1)
        Next

        Dim cnxStr As String = "Server=" & props("Data Source") & ";Database=" & props("Initial Catalog") & ";"
        If props.ContainsKey("User ID") Then
            cnxStr &= "User Id=" & props("User ID") & ";Password=" & props("Password") & ";"
        Else
            cnxStr &= "Trusted_Connection=True;"
        End If

        Dim loaded As String
        Try
            Using cnx As New SqlConnection(cnxStr)
                cnx.Open()
                loaded = New SqlCommand("SELECT COUNT(*) FROM qlik_kardex_anual", cnx).ExecuteScalar().ToString() & " registros de kardex cargados"
            End Using
        Catch ex As Exception
            loaded = "Error al cargar datos: " & ex.Message
        End Try

        Dim text As String = "Conexión: " & props("Data Source") & " / " & props("Initial Catalog") &
            If(props.ContainsKey("User ID"), " (usuario " & props("User ID") & ")", " (autenticación de Windows)") & vbNewLine & loaded
        Dim logDir As String = Path.Combine(docs, "Qlik", "Sense", "Log")
        Directory.CreateDirectory(logDir)
        File.AppendAllText(Path.Combine(logDir, "QlikSense.log"), Now.ToString("s") & vbTab & Process.GetCurrentProcess().Id & vbTab & text.Replace(vbNewLine, " | ") & vbNewLine)

        Dim form As New Form With {.Text = "Qlik Sense Desktop", .Width = 520, .Height = 160}
        form.Controls.Add(New Label With {.Text = text, .Dock = DockStyle.Fill})
        Application.Run(form)
    End Sub

End Module
