' Runs a one-shot setup sequence when the form loads, then starts Qlik Sense Desktop and closes.
' It reads database settings from config.ini, builds and tests a SQL Server connection string,
' runs an embedded SQL script, and writes a Qlik Sense connection file from a template. It then
' fills in missing company coordinates through Google's Places text search or Geocoding XML
' endpoints, and may ask for a company/year choice when kardex_anual is large. Every step shares
' the private fields filled by GetVELVALORConfigIniData and ConnectDB, and the later steps depend
' on _dbCnxStr existing. Progress lines go to txtResultados.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Net
Imports System.Data.SqlClient
Imports System.Text

Public Class frmMain

    ''' <summary>
    ''' Folder that holds config.ini, set by GetVELVALORPath and passed to GetVELVALORConfigIniData.
    ''' </summary>
    Private _velvalorPath As String
    Private _dbHost As String
    Private _dbName As String
    Private _dbUser As String
    Private _dbPwd As String
    ''' <summary>
    ''' Raw "autowin" value from config.ini; only the exact text ".T." selects Windows
    ''' authentication, and any other value, including Nothing when the key is absent, selects
    ''' user/password login.
    ''' </summary>
    Private _dbWin As String
    ''' <summary>
    ''' Built by ConnectDB; the geolocation and data-count steps open their own connections from it.
    ''' </summary>
    Private _dbCnxStr As String
    ''' <summary>
    ''' Default host for the Google requests, replaced when config.ini has a "google" key.
    ''' </summary>
    Private _googleUrl As String = "https://maps.googleapis.com"
    Private timeStamp As String = Now().ToString("yyyyMMddHHmmss")
    ''' <summary>
    ''' Assigned in ExecuteDBScript to read the embedded SQL script resource.
    ''' </summary>
    Private _assembly As Assembly

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim vsnInfo As System.Version

        vsnInfo = Assembly.GetExecutingAssembly().GetName().Version
        ' Only Build and MinorRevision come from the assembly; the "1.0" prefix is fixed. Example:
        ' version 1.0.7123.5 gives "Ver: 1.0.7123.5". MinorRevision is a signed 16-bit value, so a
        ' revision of 45678 reads as -19858, and Math.Abs shows 19858.
        lblVersion.Text = "Ver: 1.0." + (Math.Abs(vsnInfo.Build)).ToString + "." + (Math.Abs(vsnInfo.MinorRevision)).ToString

        ' All work runs on the UI thread inside Load, so DoEvents lets the text box repaint
        ' between the long steps.
        Application.DoEvents()
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Inicia configuración." + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => -----------------------------------" + vbNewLine)

        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Ejecutando tareas de base de datos." + vbNewLine)
        Application.DoEvents()
        ' _03_Database catches nothing itself, so a missing config.ini or a failed connection test
        ' throws out of Load, and none of the later steps run.
        _03_Database()
        Application.DoEvents()
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Finalizan tareas de base de datos." + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => -----------------------------------" + vbNewLine)

        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Ejecutando tareas de geolocalización." + vbNewLine)
        Application.DoEvents()
        _04_Geolocalizacion()
        Application.DoEvents()
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Finalizan tareas de geolocalización." + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => -----------------------------------" + vbNewLine)

        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Revisando cantidad de datos a visualizar." + vbNewLine)
        Application.DoEvents()
        _05_CargaDatos()
        Application.DoEvents()
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Finalizan la revisión de cantidad de datos a visualizar." + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => -----------------------------------" + vbNewLine)

        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Configuración terminada correctamente." + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => -----------------------------------" + vbNewLine)
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Inicia la aplicación." + vbNewLine)
        Application.DoEvents()
        _06_Iniciar()
        Application.DoEvents()

        ' Closing happens after Qlik Sense has been started or after the "not installed" message
        ' is dismissed.
        Me.Close()

    End Sub

    Private Sub _03_Database()

        'Get VELVALOR PATH
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Recupera el path de los sistemas velvalor desde el registro de windows." + vbNewLine)
        ' Cleared before the lookup so no earlier value survives; the Boolean result of
        ' GetVELVALORPath is not checked.
        _velvalorPath = String.Empty
        GetVELVALORPath()

        ' Get VELVALOR Config Data from CONFIG.INI
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Recupera datos desde el archivo CONFIG.INI." + vbNewLine)
        GetVELVALORConfigIniData(_velvalorPath)

        ' Connect to SQL Server
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Hace prueba de conexión a la base de datos." + vbNewLine)
        ConnectDB()

        ' Execute Script
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Ejecuta script de actualización de base de datos." + vbNewLine)
        ExecuteDBScript()

        ' Crea archivo de conexión
        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Crea archivo de conexión de Qlik Sense Desktop." + vbNewLine)
        ' The False results of ExecuteDBScript and this call are not checked, so the sequence goes
        ' on even when they fail.
        CreateCnxStrQlikSenseDesktop()


    End Sub

    Private Sub _04_Geolocalizacion()

        txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Buscando empresas con Google Geocode API." + vbNewLine)

        ' _dbCnxStr is Nothing unless ConnectDB has run, and in VB Nothing = "" is True, so this
        ' rebuilds the settings only when needed.
        If _dbCnxStr = "" Then
            GetVELVALORPath()
            GetVELVALORConfigIniData(_velvalorPath)
            ConnectDB()
        End If

        ' This connection keeps the reader open for the whole scan, so each UPDATE below opens its
        ' own second connection instead of reusing it.
        Dim Cnx As New SqlConnection(_dbCnxStr)
        Try
            If Cnx.State = ConnectionState.Closed Then Cnx.Open()

            Dim strQuery As String = "SELECT empresa, nombre_empresa, direccion_empresa, colonia_empresa, poblacion_empresa, latitud, longitud, googlePlaceId FROM empresas ORDER BY empresa"
            Dim cmd As New SqlCommand(strQuery, Cnx)

            ' Any exception from the download, the XML parsing or a missing node lands in the
            ' outer Catch, which ends the scan, so rows after the failing one are not processed in
            ' this run.
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Dim idEmpresa As Integer = dr("empresa")
                    Dim nombreEmpresa As String = dr("nombre_empresa").ToString()
                    Dim direccionEmpresa As String = dr("direccion_empresa").ToString()
                    Dim coloniaEmpresa As String = dr("colonia_empresa").ToString()
                    Dim poblacionEmpresa As String = dr("poblacion_empresa").ToString()

                    ' Only a NULL latitude marks a company for lookup; a row with a latitude is
                    ' skipped whatever its longitude holds.
                    Dim Latitud As Double? = IIf(dr("latitud") Is DBNull.Value, Nothing, dr("latitud"))
                    Dim Longitud As Double? = IIf(dr("longitud") Is DBNull.Value, Nothing, dr("longitud"))
                    Dim googlePlaceId As String = dr("googlePlaceId").ToString()

                    If Latitud Is Nothing Then
                        ' The Places text search uses only the company name and town, with commas
                        ' removed, plus ", Mexico". It is tried first, and the address-based
                        ' Geocoding request below is the fallback when its status is not OK.
                        Dim _url As String = _googleUrl + "/maps/api/place/textsearch/xml?query=" + nombreEmpresa.Trim().Replace(",", "") + ", " + poblacionEmpresa.Trim.Replace(",", "") + ", Mexico&key=YOUR_GOOGLE_API_KEY"
                        Dim _xmlResultado As String
                        Dim _client As New WebClient()

                        _xmlResultado = _client.DownloadString(_url)

                        Dim doc As New XmlDocument
                        ' With no resolver, LoadXml does not fetch external DTDs or entities named
                        ' in the response.
                        doc.XmlResolver = Nothing
                        doc.LoadXml(_xmlResultado)

                        ' Only the first result is used. If the status node is absent, (0) is
                        ' Nothing and the InnerText access throws, which ends the scan.
                        If (doc.SelectNodes("PlaceSearchResponse/status")(0)).InnerText = "OK" Then

                            ' The InnerText strings are converted implicitly to Double? on
                            ' assignment.
                            Latitud = (doc.SelectNodes("PlaceSearchResponse/result/geometry/location/lat")(0)).InnerText
                            Longitud = (doc.SelectNodes("PlaceSearchResponse/result/geometry/location/lng")(0)).InnerText
                            googlePlaceId = (doc.SelectNodes("PlaceSearchResponse/result/place_id")(0)).InnerText

                            Dim CnxUpd As New SqlConnection(_dbCnxStr)
                            Try
                                If CnxUpd.State = ConnectionState.Closed Then CnxUpd.Open()
                                Dim strUpdate As String = "UPDATE empresas SET latitud=@latitud, longitud=@longitud, googlePlaceId=@googlePlaceId WHERE empresa = @empresa"
                                Dim cmdUpdate As New SqlCommand(strUpdate, CnxUpd)
                                cmdUpdate.Parameters.AddWithValue("@latitud", Latitud.Value)
                                cmdUpdate.Parameters.AddWithValue("@longitud", Longitud.Value)
                                cmdUpdate.Parameters.AddWithValue("@googlePlaceId", googlePlaceId)
                                cmdUpdate.Parameters.AddWithValue("@empresa", idEmpresa)
                                cmdUpdate.ExecuteNonQuery()
                            Catch ex As Exception

                            Finally
                                CnxUpd.Close()
                            End Try
                        Else
                            ' Falls back to street, colonia and town when the name search does not
                            ' answer OK.
                            Dim _urlGeocode As String = _googleUrl + "/maps/api/geocode/xml?address=" + direccionEmpresa.Trim + ", " + coloniaEmpresa.Trim + ", " + poblacionEmpresa.Trim + ", Mexico"
                            Dim _xmlGeocode As String
                            Dim _clientGeocode As New WebClient()

                            _xmlGeocode = _clientGeocode.DownloadString(_urlGeocode)

                            Dim docGeocode As New XmlDocument
                            docGeocode.XmlResolver = Nothing
                            docGeocode.LoadXml(_xmlGeocode)

                            ' A non-OK geocode status leaves the row untouched, so it is tried
                            ' again on the next run.
                            If (docGeocode.SelectNodes("GeocodeResponse/status")(0)).InnerText = "OK" Then
                                Latitud = (docGeocode.SelectNodes("GeocodeResponse/result/geometry/location/lat")(0)).InnerText
                                Longitud = (docGeocode.SelectNodes("GeocodeResponse/result/geometry/location/lng")(0)).InnerText

                                Dim CnxUpd As New SqlConnection(_dbCnxStr)
                                Try
                                    If CnxUpd.State = ConnectionState.Closed Then CnxUpd.Open()
                                    ' The geocode response carries no place id, so any stored
                                    ' googlePlaceId is cleared.
                                    Dim strUpdate As String = "UPDATE empresas SET latitud=@latitud, longitud=@longitud, googlePlaceId=NULL WHERE empresa = @empresa"
                                    Dim cmdUpdate As New SqlCommand(strUpdate, CnxUpd)
                                    cmdUpdate.Parameters.AddWithValue("@latitud", Latitud.Value)
                                    cmdUpdate.Parameters.AddWithValue("@longitud", Longitud.Value)
                                    cmdUpdate.Parameters.AddWithValue("@empresa", idEmpresa)
                                    cmdUpdate.ExecuteNonQuery()
                                Catch ex As Exception

                                Finally
                                    CnxUpd.Close()
                                End Try

                            End If
                        End If
                    End If

                End While
            End If

        Catch ex As Exception

        Finally
            Cnx.Close()
        End Try

    End Sub

    Private Sub _05_CargaDatos()

        Dim totalDataKardexAnual As Integer = 0
        Dim Cnx As New SqlConnection(_dbCnxStr)
        Try
            If Cnx.State = ConnectionState.Closed Then Cnx.Open()

            Dim strQuery As String = "SELECT count(*) FROM kardex_anual"
            Dim cmd As New SqlCommand(strQuery, Cnx)
            ' ExecuteScalar returns an Object that VB converts implicitly to Integer.
            totalDataKardexAnual = cmd.ExecuteScalar()

            ' The threshold is strict: 600,000 rows opens the dialog, while exactly 500,000 does
            ' not.
            If totalDataKardexAnual > 500000 Then
                Dim FrmEmpresaAño As New FrmEmpresaAño
                ' The selection form gets the same connection string before being shown modally,
                ' and this method waits until it closes.
                FrmEmpresaAño._dbCnxStr = _dbCnxStr
                FrmEmpresaAño.ShowDialog()

            End If

        Catch ex As Exception
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            ' The message includes the full connection string, which in user/password mode
            ' contains the password.
            RadMessageBox.Show("Error al conectarse a la DB." + vbNewLine + ex.Message + vbNewLine + ex.Source + vbNewLine + "CNX: " + _dbCnxStr, " ", MessageBoxButtons.OK, RadMessageIcon.Error)
        Finally
            Cnx.Close()
        End Try

    End Sub

    Private Sub _06_Iniciar()

        ' Looks only at the per-user install location under LocalApplicationData; an install
        ' anywhere else is reported as missing.
        Dim ProgramsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\Programs\Qlik\Sense\QlikSense.exe"

        If IO.File.Exists(ProgramsPath) Then
            Dim iniciarQlikSenseDesktop As New ProcessStartInfo()
            iniciarQlikSenseDesktop.FileName = ProgramsPath
            Process.Start(iniciarQlikSenseDesktop)
        Else
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            RadMessageBox.Show("No esta instalado el componente.", " ", MessageBoxButtons.OK, RadMessageIcon.Error)
        End If

    End Sub

#Region "Database"

    Private Function GetVELVALORPath() As Boolean
        ' BaseDirectory ends with a separator, so GetParent returns the application's own folder
        ' rather than its parent. For example, "C:\App\Launcher\" yields "C:\App\Launcher". No
        ' registry is read, despite the log text.
        Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
        _velvalorPath = Directory.GetParent(appPath).ToString

        If File.Exists(_velvalorPath + "\config.ini") Then
            txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => Ruta encontrada en el registro: " + _velvalorPath + vbNewLine)
            Return True
        Else
            txtResultados.AppendText(Now().ToString("dd/MMM/yyyy HH:mm:ss") + " => No existe archivo CONFIG.INI en la encontrada en el registro: " + _velvalorPath + vbNewLine)
            ' Callers ignore this result. A missing config.ini shows up when
            ' GetVELVALORConfigIniData reads it and throws.
            Return False
        End If


    End Function

    Private Sub GetVELVALORConfigIniData(filePath As String)
        ' Reads the whole file; a missing file throws FileNotFoundException out to the caller.
        Dim lines As String() = File.ReadAllLines(filePath + "\config.ini")
        Dim key As String
        Dim params As String

        For Each line As String In lines
            ' Lines without "=" are skipped. Only the first two pieces are kept, so "pwd=a=b"
            ' stores "a".
            If line.Split("="c).Count > 1 Then
                key = line.Split("="c)(0)
                params = line.Split("="c)(1)

                ' Keys are matched without regard to case, but neither keys nor values are
                ' trimmed, so "server = X" does not match "server". A later duplicate key
                ' overwrites an earlier one, and unknown keys are ignored.
                Select Case key.ToLower
                    Case "server"
                        _dbHost = params
                    Case "bd"
                        _dbName = params
                    Case "id"
                        _dbUser = params
                    Case "pwd"
                        _dbPwd = params
                    Case "autowin"
                        _dbWin = params
                    Case "google"
                        _googleUrl = params
                End Select
            End If
        Next

    End Sub

    Private Function ConnectDB() As Boolean

        ' An empty or absent server setting falls back to localhost.
        If _dbHost = "" Then _dbHost = "localhost"
        Select Case _dbWin
            Case ".T."
                ' Example: autowin=.T., server=SRV, bd=VV gives "Server=SRV; Database=VV;
                ' Trusted_Connection=True; ".
                _dbCnxStr = "Server=" + _dbHost + "; Database=" + _dbName + "; Trusted_Connection=True; "
            Case Else
                _dbCnxStr = "Server=" + _dbHost + "; Database=" + _dbName + "; User Id=" + _dbUser + "; Password=" + _dbPwd + "; "
        End Select

        Dim Cnx As New SqlConnection(_dbCnxStr)
        Dim _err As Exception
        Try
            ' The connection is opened only as a test and closed in Finally. On failure the
            ' exception is rethrown, so the function returns True or throws and never returns
            ' False.
            If Cnx.State = ConnectionState.Closed Then Cnx.Open()
            Return True
        Catch ex As Exception
            _err = ex
            Throw _err
        Finally
            Cnx.Close()
        End Try

    End Function

    Private Function ExecuteDBScript() As Boolean

        _assembly = Assembly.GetExecutingAssembly()

        Dim textStreamReader As StreamReader
        ' The script is compiled into the assembly under this exact resource name. If the name
        ' does not match, GetManifestResourceStream returns Nothing and the StreamReader
        ' constructor throws outside the Try.
        textStreamReader = New StreamReader(_assembly.GetManifestResourceStream("VELVALOR.MITETIX.Launcher.03_Database.Script.v1.0.sql"))

        Dim script As String = textStreamReader.ReadToEnd()

        Dim commandLines As String() = script.Split(Environment.NewLine)

        Dim Cnx As New SqlConnection(_dbCnxStr)
        ' If any batch throws, the loop stops, the remaining batches are skipped, the error is
        ' shown and the function returns False.
        Try
            If Cnx.State = ConnectionState.Closed Then Cnx.Open()

            Dim sqlBatch As New System.Text.StringBuilder()
            For Each command As String In commandLines
                ' Lines are trimmed and uppercased before the test, so "go" or "GO;" with spaces
                ' also end a batch. Text after the last GO line is never executed. For example,
                ' "CREATE…/GO/ALTER…" with no final GO runs only the CREATE.
                If (command.Trim.ToUpper.StartsWith("GO;") Or command.Trim.ToUpper = "GO") Then
                    Dim cmd As New SqlCommand(sqlBatch.ToString, Cnx)
                    cmd.ExecuteNonQuery()
                    ' A fresh builder starts the next batch so that statements already run are not
                    ' sent again.
                    sqlBatch = New System.Text.StringBuilder()
                Else
                    sqlBatch.AppendLine(command)
                End If
            Next


        Catch ex As Exception
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            ' The error is shown, but _03_Database ignores the False result.
            RadMessageBox.Show("Existió un error al configurar la aplicación. " & vbCrLf & ex.Message, " ", MessageBoxButtons.OK, RadMessageIcon.Error)
            Return False
        Finally
            Cnx.Close()
        End Try

        Return True

    End Function

    Private Function CreateCnxStrQlikSenseDesktop() As Boolean
        Try
            Dim fileCont As String

            ' The template depends on the authentication mode: cnxT.cfg for trusted login,
            ' cnxU.cfg otherwise. Both are read from Documents\Qlik\Sense\Apps.
            Select Case _dbWin
                Case ".T."
                    fileCont = File.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Qlik\Sense\Apps\cnxT.cfg")
                Case Else
                    fileCont = File.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Qlik\Sense\Apps\cnxU.cfg")
            End Select

            fileCont = fileCont.Replace("<dbHost>", _dbHost)
            fileCont = fileCont.Replace("<dbName>", _dbName)
            fileCont = fileCont.Replace("<dbUser>", _dbUser)
            ' In trusted mode _dbUser and _dbPwd may be Nothing, and String.Replace with a null
            ' replacement removes the placeholder.
            fileCont = fileCont.Replace("<dbPwd>", _dbPwd)

            ' cnx.cfg is fully overwritten on each run, so changes made to it by hand do not
            ' survive.
            File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Qlik\Sense\Apps\cnx.cfg", fileCont)

            Return True
        Catch ex As Exception
            ' A missing template or a write error returns False without writing cnx.cfg and
            ' without showing any message.
            Return False
        End Try

    End Function

#End Region

End Class
