' Reads command-line settings when the form loads, then stamps every XML receipt in a folder
' through the invoice-stamping provider configured for a company. Form1_Load splits the first
' argument on "|" into the folder path, company number and environment, and checks that the helper
' DLLs and XSLT files are present. Form1_Shown then starts ButtonTimbrar_Click without a click.
' That routine loads the provider settings from the database, overwriting the environment, and
' sends each file to the matching provider class. Refrescar adds each returned success and failure
' count to the on-screen totals.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports Newtonsoft.Json
Imports PrivaVia.Utilerias
Imports PrivaVia.PAC

Public Class Form1
    ''' <summary>
    ''' Company number passed to GetConnexionData; it is set from the second "|" field or defaults
    ''' to 1.
    ''' </summary>
    Private _Empresa As Integer = 0
    Private _xml As String = "" 'contenido de el xml a timbrar
    Private _exitosos As Integer = 0 'xml Timbrados
    Private _fallidos As Integer = 0

    Private _rutaXML As String = ""
    Private _rutaTimbre As String = ""
    Private _PAC As String = ""
    Private _usuarioPAC As String = ""
    Private _contraPAC As String = ""
    Private _RFCPatron As String = ""
    Private _licenciaSDK As String = ""
    Private _ambienteTimbtado As String = ""
    Private _TipoTimbrado As String = ""
    Private _rutaCancelados As String = ""
    Private _archivoCER As String = ""
    Private _archivoKEY As String = ""
    Private _ClaveCertificado As String = ""
    ''' <summary>
    ''' Each Exit Sub and the normal end write the TimbreVelvalor.txt marker under _rutaTimbre, so
    ''' whatever waits for it sees the run has finished.
    ''' </summary>
    Private Sub ButtonTimbrar_Click(sender As Object, e As EventArgs) Handles ButtonTimbrar.Click
        Dim rfc_empresa As String

        ' Only the first row returned is used; an empty or missing result takes the error branch
        ' below.
        Dim listaDatos As Hashtable() = Data.DatosDramerel.GetConnexionData(_Empresa)
        If IsArray(listaDatos) AndAlso listaDatos.Length > 0 Then
            Dim datosDramerel As Hashtable = listaDatos(0)
            _PAC = Convert.ToString(datosDramerel("NombrePAC"))
            _usuarioPAC = Convert.ToString(datosDramerel("UsuarioProveedor"))
            ' The provider password from the database is passed through EncryptString with mode 2
            ' and trimmed before it is sent to the provider classes.
            _contraPAC = AccesoDisco.EncryptString("CLAVE_CIFRADO", datosDramerel("ClaveProveedor"), 2)
            _contraPAC = _contraPAC.Trim
            _RFCPatron = Convert.ToString(datosDramerel("rfc_empresa"))
            _licenciaSDK = Convert.ToString(datosDramerel("ClaveLicenciaSDK"))
            ' The database flag replaces any environment given on the command line: "S" gives
            ' PRUEBAS and any other value gives PRODUCCION.
            _ambienteTimbtado = IIf(Convert.ToString(datosDramerel("TimbradoDePrueba")) = "S", "PRUEBAS", "PRODUCCION")
            LabelPAC.Text &= " " & _PAC
            ' The stamp folder is RutaCFDIS plus the first 10 characters of registro_patronal and
            ' a backslash, so registro_patronal needs at least 10 characters or Substring throws.
            _rutaTimbre = Convert.ToString(datosDramerel("RutaCFDIS")) & Convert.ToString(datosDramerel("registro_patronal")).Substring(0, 10) & "\"
            LabelPAC.Refresh()
            rfc_empresa = datosDramerel("ClaveProveedor")
            _archivoCER = (Convert.ToString(datosDramerel("ArchivoCertificado")))
            _ClaveCertificado = Convert.ToString(datosDramerel("ClaveCertificado"))
            datosDramerel = Nothing

            ' The certificate, XSLT and OpenSSL checks run only when _TipoTimbrado is "C".
            If _TipoTimbrado = "C" Then
                If _archivoCER.Length > 0 And File.Exists(_archivoCER) Then
                    ' The key path is the certificate path with its last three characters
                    ' replaced, so "C:\a.cer" becomes "C:\a.key".
                    _archivoKEY = _archivoCER.Substring(0, _archivoCER.Length - 3) & "key"
                Else
                    MessageBox.Show("Error seleccionando el archivo de Certificado, por favor revice su configuración.")
                    File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
                    Exit Sub
                End If
                If Not File.Exists(".\XSLT\CadOri_3_2.xslt") Then
                    MessageBox.Show("No se encontro el componente ""CadOri_3_2.xslt"" para la generacion de la cadena original", "Error de configuración")
                    File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
                    Exit Sub
                End If
                If Not File.Exists(".\OpenSSL\openssl.exe") Then
                    MessageBox.Show("No se encontro el componente ""openssl"" para el sellado", "Error de configuración")
                    File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
                    Exit Sub
                End If
            End If
        Else
            MessageBox.Show("Error en la conexión con la base da datos, favor de revisar la configuración, no se timbro ningun recibo")
            ' If no connection data came back, _rutaTimbre is still empty here, so the marker is
            ' written relative to the working directory.
            File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
            Exit Sub
        End If

        ' In PRUEBAS, providers in the first list get a warning and stamping goes on. Those not in
        ' the second list stop the run before any file is touched.
        If _ambienteTimbtado = "PRUEBAS" And (_PAC = "DETECNO" Or _PAC = "DIVERZA WEB SERVICE" Or _PAC = "INVOICE ONE" Or _PAC = "DRAMEREL" Or _PAC = "PAX" Or _PAC = "FACTURE HOY" Or _PAC = "COMERCIO-DIGITAL" Or _PAC = "BANBAJIO") Then
            MessageBox.Show("Timbrando en ambiente de pruebas, los recibos no seran validos")
        ElseIf _ambienteTimbtado = "PRUEBAS" And Not (_PAC = "DETECNOPAC" Or _PAC = "DIVERZA WEB SERVICE" Or _PAC = "INVOICE ONE" Or _PAC = "DRAMEREL" Or _PAC = "PAX" Or _PAC = "BANBAJIO" Or _PAC = "FACTURE HOY" Or _PAC = "COMERCIO-DIGITAL" Or _PAC = "SIISARH SF") Then
            MessageBox.Show("El pac seleccionado no tiene timbrado de pruebas, no se timbro ningun recibo")
            File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
            Exit Sub
        End If

        ' Three-element array, replaced by whatever array each provider call returns.
        Dim resultado(2) As Integer
        ' Each path is rebuilt as _rutaXML & "\XML\" & file name, so the Replace calls below find
        ' the "\XML\" segment.
        Dim files As String() = Directory.GetFiles(_rutaXML & "\XML", "*.XML").Select(Function(f) _rutaXML & "\XML\" & Path.GetFileName(f)).ToArray()    'Arreglo de rutas + archivos
        Dim archivo As String
        Dim archivoLOG As String
        'Inicializar contadores
        Dim versionCFDI As String = ""
        Dim usoCFDI As String = ""
        Dim serieCFDI As String = ""
        ' The progress bar counts one step per file found.
        ProgressBarAvance.Maximum = files.Length
        ProgressBarAvance.Value = 0
        GroupAvance.Refresh()
        'recorre cada archivo xml para timbrarlo
        For Each archivo In files
            'Verificamos si ya se timbro
            archivoLOG = archivo.Replace("\XML\", "\CFDIS\").Replace(".XML", ".LOG")
            GroupAvance.Text = "Procesando :" & archivo.Replace(_rutaXML & "\XML\", "")
            ProgressBarAvance.Value += 1
            ' A log left from an earlier run is deleted before the file is stamped again.
            If File.Exists(archivoLOG) Then Kill(archivoLOG)    'Borramos archivo logs existentes
            ' The version read from the file picks the provider method. Where there are two, "3.3"
            ' goes to the 3.3 call and any other value to the 4.0 call.
            versionCFDI = AccesoDisco.TipoCFDI_V2(archivo)
            If _PAC = "PAX" Then
                resultado = PAX.TimbrarUnoxUno(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado, versionCFDI)
            ElseIf _PAC = "DETECNO" Then
                resultado = Detecno_PAC.TimbrarUnoxUno(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado, versionCFDI)
            ElseIf _PAC = "COMERCIO-DIGITAL" Then
                If versionCFDI = "3.3" Then
                    resultado = ComercioDigital.Timbrar3_3(_usuarioPAC, _contraPAC, archivo, 5652422, _rutaXML, _ambienteTimbtado)
                Else
                    'Ahora se encuenta disponible la version 4.0 de CFDI
                    resultado = ComercioDigital.Timbrar40(_usuarioPAC, _contraPAC, archivo, 5652422, _rutaXML, _ambienteTimbtado)
                End If
            ElseIf _PAC = "FACTURE HOY" Then
                If versionCFDI = "3.3" Then
                    resultado = FactureHoyClass.TimbrarFactureHoy3_3(_usuarioPAC, _contraPAC, archivo, _licenciaSDK, _rutaXML, _ambienteTimbtado)
                Else
                    'soporte disponible segun lo reportado por el PAC 
                    resultado = FactureHoyClass.TimbrarFactureHoy40(_usuarioPAC, _contraPAC, archivo, _licenciaSDK, _rutaXML, _ambienteTimbtado)
                End If
            ElseIf _PAC = "BANBAJIO" Then
                resultado = BanBajio.Timbrar(_usuarioPAC, _contraPAC, archivo, _rutaXML, _ambienteTimbtado)
            ElseIf _PAC = "DIVERZA WEB SERVICE" Then
                ' The two values taken from the XML are passed to Diversa2 in reverse order, index
                ' 1 before index 0.
                Dim CerYCer As Array = AccesoDisco.ExtraeCer(archivo)
                If versionCFDI = "3.3" Then
                    resultado = Diversa2.Timbrar3_3(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado, CerYCer(1), CerYCer(0))
                Else
                    resultado = Diversa2.Timbrar40(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado, CerYCer(1), CerYCer(0))
                End If
            ElseIf _PAC = "DRAMEREL" Then
                If versionCFDI = "3.3" Then
                    resultado = DramerelV33DLL.TimbrarUnoxUno(_rutaXML, archivo, _usuarioPAC, _contraPAC, _RFCPatron, _licenciaSDK, _ambienteTimbtado)
                Else
                    resultado = DramerelDLLV40.TimbrarUnoxUno(_rutaXML, archivo, _usuarioPAC, _contraPAC, _RFCPatron, _licenciaSDK, _ambienteTimbtado)
                End If
            ElseIf _PAC = "INVOICE ONE" Then
                resultado = Invoice.TimbrarUnoxUno(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado, versionCFDI)
            ElseIf _PAC = "SIISARH SF" Then
                resultado = SolucionFactible.Timbrar(_rutaXML, archivo, _usuarioPAC, _contraPAC, _ambienteTimbtado)
            Else
                ' An unknown provider name ends the whole run at the first file. It resets the
                ' bar, writes the marker and closes the form.
                ProgressBarAvance.Value = 0
                MsgBox("El tipo de enlace esta en desarrollo")
                File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
                Me.Close()
                Exit Sub
            End If
            ' The totals are updated after every file, so the labels show progress during the
            ' loop.
            Refrescar(resultado)
        Next
        ' The summary reads the totals back from the labels, not from the counter fields.
        MsgBox("Se terminaron de timbrar los archivos" & vbNewLine & "ARCHIVOS TIMBRADOS : " & LabelCorrectos.Text & vbNewLine & "ARCHIVOS ERRONEOS " & labelFallidos.Text)
        File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", "Timbrando CFDs Velvalor")
        Me.Close()
    End Sub
    Private Sub ButtonSalir_Click(sender As Object, e As EventArgs) Handles ButtonSalir.Click  'Salir del programa
        Me.Close()
    End Sub
    ''' <summary>
    ''' resultado(0) is added to the stamped total and resultado(1) to the failed total. Both labels
    ''' must already hold integer text, or Convert.ToInt32 throws.
    ''' </summary>
    Private Sub Refrescar(ByVal resultado As Object)
        LabelCorrectos.Text = resultado(0) + Convert.ToInt32(LabelCorrectos.Text)  'xml's timbrados
        labelFallidos.Text = resultado(1) + Convert.ToInt32(labelFallidos.Text)  'xml's no timbrados
        LabelCorrectos.Refresh()
        labelFallidos.Refresh()
    End Sub
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim errores As Boolean = False
        Dim erroMsg As String = ""
        ' Each missing component adds its message to erroMsg. The paths are relative to the
        ' working directory.
        If Not File.Exists("ThoughtWorks.QRCode.DLL") Then erroMsg = "Error falta el componente para la generacion del codigo QR. "
        If Not File.Exists("joaquinh.Core.dll") Then erroMsg &= "Error falta el componente para la conexión a la base de datos"
        If Not File.Exists("Dramerel.eFact.SDK.2012.dll") Then erroMsg &= "Error falta el componente para la conexión a la base de datos"
        If Not File.Exists("Dramerel.Security.LV.DLL") Then erroMsg &= "Error falta el componente para la conexión a la base de datos"
        If Not File.Exists(".\XSLT\cadenaoriginal_TFD_1_0.xslt") Then erroMsg &= "Error falta el componente para la generacion de la cadena original del timbre fiscal digital"
        If Not File.Exists(".\XSLT\cadenaoriginal_TFD_1_1.xslt") Then erroMsg &= "Error falta el componente para la generacion de la cadena original del timbre fiscal digital"
        ' Centres the form on the primary screen's working area.
        Me.Top = ((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
        Me.Left = ((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2)
        Dim Cuenta As Integer = 0
        Dim ArgumentosTotales As String
        Dim Argumentos As String = ""
        Dim values As Integer
        ' With an argument the form runs unattended: both buttons are hidden and Form1_Shown
        ' starts stamping.
        If My.Application.CommandLineArgs.Count > 0 Then
            ButtonTimbrar.Visible = False
            ButtonSalir.Visible = False
            ArgumentosTotales = My.Application.CommandLineArgs.Item(0)
            values = ArgumentosTotales.Length
            ' Characters build up in Argumentos until a "|" closes a field. The check at the last
            ' character closes the final field, which has no trailing "|". For "C:\R\|3|PRUEBAS"
            ' this gives _rutaXML "C:\R", _Empresa 3 and environment "PRUEBAS".
            For conta As Integer = 1 To values
                If ArgumentosTotales.Substring(conta - 1, 1) <> "|" Then
                    Argumentos = Argumentos & ArgumentosTotales.Substring(conta - 1, 1)
                Else
                    Cuenta = Cuenta + 1
                    If Cuenta = 1 Then
                        ' The first field loses its last character, which is expected to be a
                        ' trailing backslash, because "\XML" is appended later.
                        _rutaXML = Argumentos.Substring(0, Argumentos.Length - 1)
                        Argumentos = ""
                    ElseIf Cuenta = 2 Then
                        _Empresa = Convert.ToInt32(Argumentos)
                        Argumentos = ""
                    ElseIf Cuenta = 3 Then
                        _ambienteTimbtado = Argumentos
                        Argumentos = ""
                    End If
                End If
                If conta = values Then
                    Cuenta = Cuenta + 1
                    If Cuenta = 1 Then
                        _rutaXML = Argumentos.Substring(0, Argumentos.Length - 1)
                        Argumentos = ""
                    ElseIf Cuenta = 2 Then
                        _Empresa = Convert.ToInt32(Argumentos)
                        Argumentos = ""
                    ElseIf Cuenta = 3 Then
                        _ambienteTimbtado = Argumentos
                        Argumentos = ""
                    End If
                End If
            Next
        Else
            ' Fixed folder, company 1 and PRUEBAS are used when no argument is given.
            _rutaXML = "C:\VelvalorSistemas\CFDIS\0000000000\2019\SEM01\"
            _Empresa = 1
            _ambienteTimbtado = "PRUEBAS"
        End If
        If erroMsg.Length > 0 Then
            MessageBox.Show(erroMsg, "Error de configuración")
            ' _rutaTimbre is still empty during Load, so this marker goes to the working
            ' directory.
            File.WriteAllText(_rutaTimbre & "TimbreVelvalor.txt", erroMsg)
            Me.Close()
        End If
        ' These lines still run after Me.Close above.
        RutaArchivos.Text = _rutaXML & "\XML"
        ' Dropping 10 characters steps up two levels, so "C:\R\2019\SEM01" gives
        ' "C:\R\CANCELADOS\".
        _rutaCancelados = _rutaXML.Substring(0, Len(_rutaXML) - 10) & "CANCELADOS\"
    End Sub
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Starts stamping as soon as the form is first shown.
        ButtonTimbrar_Click(sender, e)
    End Sub
End Class
