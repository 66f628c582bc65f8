Imports System.Text.RegularExpressions
Imports Telerik.WinControls

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Helpers shared by the tests: the database named by the launcher's shipped config.ini (through
' the SQL Server stand-in), the launcher run as a user runs it, and the dialogs driven like a user.
Module Launcher

    ''' <summary>
    ''' config.ini, Schema.sql, the Qlik templates and the launcher's exe are all read from this
    ''' folder.
    ''' </summary>
    Public ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function CnxStr() As String
        ' Only lines containing '=' are kept, and each is split on '='. The value is the text
        ' between the first and second '=', and a key that appears twice makes ToDictionary throw.
        Dim ini = File.ReadAllLines(Path.Combine(Bin, "config.ini")).Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0), Function(l) l.Split("="c)(1))
        ' The keys server, bd, id and pwd must all be present, or the lookup throws
        ' KeyNotFoundException.
        Return "Server=" & ini("server") & ";Database=" & ini("bd") & ";User Id=" & ini("id") & ";Password=" & ini("pwd") & ";"
    End Function

    Public Function Sql(text As String) As Object
        Using cnx As New SqlConnection(CnxStr())
            cnx.Open()
            Dim result As Object = Nothing
            ' Multiline makes ^ and $ match per line, so the text splits at lines holding only GO.
            ' Blank batches are dropped, and the result is the first cell of the last batch, or
            ' Nothing when there is none.
            For Each batch In Regex.Split(text, "^\s*GO\s*$", RegexOptions.Multiline).Where(Function(b) b.Trim() <> "")
                result = New SqlCommand(batch, cnx).ExecuteScalar()
            Next
            Return result
        End Using
    End Function

    ' A fresh VELVALOR database: the part's schema, companies as "id|name|address|colonia|town", and kardex rows (empresa, año, count).
    Public Sub ResetDatabase(companies As String(), ParamArray kardex As Integer()())
        ' Each DROP is its own GO batch, and IF EXISTS lets the reset also run on a database that
        ' has no schema yet.
        Sql("DROP VIEW IF EXISTS qlik_kardex_anual" & vbLf & "GO" & vbLf & "DROP VIEW IF EXISTS qlik_empresas" & vbLf & "GO" & vbLf & "DROP VIEW IF EXISTS qlik_ayos" & vbLf & "GO" & vbLf &
            "DROP TABLE IF EXISTS kardex_anual" & vbLf & "GO" & vbLf & "DROP TABLE IF EXISTS empresas")
        Sql(File.ReadAllText(Path.Combine(Bin, "Schema.sql")))
        Using cnx As New SqlConnection(CnxStr())
            cnx.Open()
            For Each c In companies
                ' A company string must have five '|'-separated fields, with an integer id first,
                ' or this throws.
                Dim f = c.Split("|"c)
                Dim cmd As New SqlCommand("INSERT INTO empresas (empresa, nombre_empresa, direccion_empresa, colonia_empresa, poblacion_empresa) VALUES (@e, @n, @d, @c, @p)", cnx)
                cmd.Parameters.AddWithValue("@e", CInt(f(0))) : cmd.Parameters.AddWithValue("@n", f(1)) : cmd.Parameters.AddWithValue("@d", f(2))
                cmd.Parameters.AddWithValue("@c", f(3)) : cmd.Parameters.AddWithValue("@p", f(4))
                cmd.ExecuteNonQuery()
            Next
            For Each k In kardex
                ' Each (empresa, año, count) triple inserts count rows ART1..ARTn in month 1, with
                ' 10 in, 4 out and 6 left. For example, {2, 2024, 3} gives three rows for empresa
                ' 2 in 2024, and a count of 0 gives none.
                For i = 1 To k(2)
                    Dim cmd As New SqlCommand("INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (@e, @a, 1, @art, 10, 4, 6)", cnx)
                    cmd.Parameters.AddWithValue("@e", k(0)) : cmd.Parameters.AddWithValue("@a", k(1)) : cmd.Parameters.AddWithValue("@art", "ART" & i)
                    cmd.ExecuteNonQuery()
                Next
            Next
        End Using
    End Sub

    ' Runs VELVALORMITETIXLauncher.exe as a user does, with its own Documents (the Qlik templates) and,
    ' when asked, the Qlik Sense Desktop stand-in installed; returns that home folder.
    Public Function RunLauncher(qlikInstalled As Boolean) As String
        Dim home = Path.Combine(Bin, "home-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(home, "Qlik", "Sense", "Apps"))
        For Each t In {"cnxT.cfg", "cnxU.cfg"}
            File.Copy(Path.Combine(Bin, "Qlik", t), Path.Combine(home, "Qlik", "Sense", "Apps", t))
        Next
        Dim programs = Path.Combine(home, "data", "Programs", "Qlik", "Sense")
        Directory.CreateDirectory(programs)
        ' Without qlikInstalled the Programs folder exists but stays empty.
        If qlikInstalled Then File.Copy(Path.Combine(Bin, "QlikSense.exe"), Path.Combine(programs, "QlikSense.exe"))

        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Bin, "VELVALORMITETIXLauncher.exe") & """") With {.UseShellExecute = False}
        ' HOME and XDG_DATA_HOME both point into the new home, so the launcher's per-user paths
        ' resolve there.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(home, "data")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            ' This waits at most two minutes; on timeout the assertion fails without killing the
            ' process.
            Assert.True(p.WaitForExit(120000), "the launcher did not finish")
        End Using
        Return home
    End Function

    ' The Qlik Sense stand-in's log line, once it has written it; the stand-in is then closed.
    Public Function QlikLog(home As String) As String
        Dim log = Path.Combine(home, "Qlik", "Sense", "Log", "QlikSense.log")
        ' The loop polls up to 120 times at 500 ms, about a minute. If the log never appears, the
        ' ReadAllText below throws.
        For i = 1 To 120
            If File.Exists(log) Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Dim line = File.ReadAllText(log)
        Try
            Process.GetProcessById(CInt(line.Split(vbTab)(1))).Kill()
        Catch ex As Exception
        End Try
        Return line
    End Function

    Public Sub Tick(f As Form, list As String, item As String)
        ' The list is looked up by name among the form's direct controls only.
        Dim box = CType(f.Controls(list), CheckedListBox)
        For i = 0 To box.Items.Count - 1
            ' Every item whose text matches exactly is ticked, and no match leaves the list
            ' unchanged.
            If box.Items(i).ToString() = item Then box.SetItemChecked(i, True)
        Next
    End Sub

    Public Sub Siguiente(f As Form)
        CType(f.Controls("btnSiguiente"), Button).PerformClick()
    End Sub

End Module

' Drives open dialogs while the code under test waits on them: each RadMessageBox is read and
' closed; the company/year dialog, if a company is given, gets it and the year ticked and Siguiente.
Class DialogDriver
    Inherits MarshalByRefObject
    Implements IDisposable

    ReadOnly _messages As New List(Of String)
    ''' <summary>
    ''' This is a Forms timer, so Tick runs on the message loop of the thread that started it, every
    ''' 200 ms, and keeps running while a modal dialog is open.
    ''' </summary>
    ReadOnly timer As New Timer With {.Interval = 200}
    ''' <summary>
    ''' acted ensures the company dialog is filled in only once, even if it is still visible on
    ''' later ticks.
    ''' </summary>
    Dim acted As Boolean

    Public Sub New(Optional company As String = Nothing, Optional year As String = Nothing)
        AddHandler timer.Tick, Sub()
                                   ' OpenForms is copied first because closing a form changes the
                                   ' collection during the loop.
                                   For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                       If TypeOf f Is RadMessageBoxForm Then
                                           _messages.Add(f.Controls("lblMessage").Text)
                                           f.Close()
                                       ElseIf company IsNot Nothing AndAlso Not acted AndAlso f.Name = "FrmEmpresaAño" AndAlso f.Visible Then
                                           acted = True
                                           ' BeginInvoke lets this tick return first, so a message
                                           ' box raised by Siguiente is read and closed by a later
                                           ' tick.
                                           f.BeginInvoke(New MethodInvoker(Sub()
                                                                               Tick(f, "CheckedListBox1", company)
                                                                               Tick(f, "CheckedListBox2", year)
                                                                               Siguiente(f)
                                                                           End Sub))
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public ReadOnly Property Messages As String()
        Get
            ' ToArray hands back a snapshot; when the driver lives in another AppDomain, that copy
            ' is what the caller receives.
            Return _messages.ToArray()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing stops further ticks, and the messages already collected stay readable.
        timer.Dispose()
    End Sub

End Class
