' Stamps one CFDI through the PAX wcfRecepcionASMX service, choosing test or production from the
' ambiente argument and CFDI version 3.3 or 4.0 from sTipoCFDI. The XML is sent as text without
' its declaration. A reply containing a cfdi:Comprobante element is saved to the CFDIS folder,
' which is created if missing, together with a QR bitmap; any other reply is written to a LOG as
' the error text. The input is then deleted and {successes, errors} returned.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports PrivaVia.Utilerias

Public Class PAX
    Public Shared Function TimbrarUnoxUno(_rutaXML As String, fileXML As String, _usuarioPAC As String,
                                          _contraPAC As String, _ambienteTimbtado As String, sTipoCFDI As String) As Array
        Dim _rutaCFDIS As String = _rutaXML & "\CFDIS\"
        Dim _rutaXMLs As String = _rutaXML & "\XML\"
        Dim _ultimoArchivo As String = ""

        If System.IO.Directory.Exists(_rutaCFDIS) = True Then
        Else
            My.Computer.FileSystem.CreateDirectory(_rutaCFDIS)
        End If

        ' Only the last assignment, Tls12, stays in effect, and it applies process-wide.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Ssl3
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Dim Exitosos As Integer = 0
        Dim ErrorFacture As Integer = 0
        Dim Mensaje As String = ""
        Dim xmlXFacturar As String = ""


        _ultimoArchivo = Convert.ToString(fileXML.Replace(_rutaXML & "\XML\", "")).Trim
        If _ultimoArchivo.Length > 0 Then
            Dim resultadoFacturacion As String
            xmlXFacturar = AccesoDisco.LeerArchivoXML(fileXML)

            ' Only this exact declaration, with double quotes and uppercase UTF-8, is removed;
            ' single quotes or different spacing leave it in the text sent.
            xmlXFacturar = xmlXFacturar.Replace("<?xml version=""1.0"" encoding=""UTF-8""?>", "")

            If _ambienteTimbtado = "PRUEBAS" Then
                Dim servicio As New PaxPruebas.wcfRecepcionASMX
                If sTipoCFDI = "3.3" Then
                    resultadoFacturacion = servicio.fnEnviarXML(xmlXFacturar, 10, 0, _usuarioPAC, _contraPAC, "3.3")
                ElseIf sTipoCFDI = "4.0" Then
                    resultadoFacturacion = servicio.fnEnviarXML(xmlXFacturar, 10, 0, _usuarioPAC, _contraPAC, "4.0")
                End If
            Else
                Dim servicio As New mx.Pax.wcfRecepcionASMX
                If sTipoCFDI = "3.3" Then
                    resultadoFacturacion = servicio.fnEnviarXML(xmlXFacturar, 10, 0, _usuarioPAC, _contraPAC, "3.3")
                ElseIf sTipoCFDI = "4.0" Then
                    resultadoFacturacion = servicio.fnEnviarXML(xmlXFacturar, 10, 0, _usuarioPAC, _contraPAC, "4.0")
                End If

            End If

            ' Success is detected by a substring match, not by parsing. The declaration is added
            ' back before saving, followed by a space.
            If resultadoFacturacion.Contains("<cfdi:Comprobante") Then
                Exitosos = Exitosos + 1
                Dim xFile As String = _rutaCFDIS & _ultimoArchivo
                resultadoFacturacion = "<?xml version=""1.0"" encoding=""UTF-8""?> " & resultadoFacturacion
                AccesoDisco.GuardarCFDI(xFile, resultadoFacturacion)
                AccesoDisco.GenerarQCV33(AccesoDisco.GeneraDatosQRV33(_rutaCFDIS & _ultimoArchivo), _rutaCFDIS & _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) & "BMP")
            Else
                ErrorFacture = ErrorFacture + 1
                ' "F1.XML" gives "F1.LOG", which holds the file name followed by the whole service
                ' reply.
                Dim xFileError As String = _rutaCFDIS & _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) & "LOG"
                AccesoDisco.GuardarArchivoTexto(xFileError, "Error en el archivo: " & _ultimoArchivo & " " & resultadoFacturacion)
            End If

            ' No Try wraps the service call, so a network or service exception skips this delete
            ' and reaches the caller.
            File.Delete(fileXML)

        End If
        Dim aret(1) As Integer
        aret(0) = Exitosos
        aret(1) = ErrorFacture
        Return aret
    End Function
End Class
