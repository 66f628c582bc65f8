' Stamps one CFDI through the invoiceone TimbreCFDI web service, sending the XML as text to the
' test or production method chosen by the ambiente argument. The returned Xml is saved in the
' CFDIS folder, which is created if missing, with a QR bitmap beside it. A failure while reading
' or calling writes a LOG instead. The result is a two-element array with 1 in index 0 for success
' or in index 1 for failure.
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports PrivaVia.Utilerias

Public Class Invoice
    Public Shared Function TimbrarUnoxUno(_rutaXML As String, fileXML As String, _usuarioPAC As String, _contraPAC As String, _ambienteTimbtado As String, sTipoCFDI As String) As Array
        Dim _rutaCFDIS As String = _rutaXML & "\CFDIS\"
        Dim _rutaXMLs As String = _rutaXML & "\XML\"
        Dim _ultimoArchivo As String = ""

        If System.IO.Directory.Exists(_rutaCFDIS) = True Then
        Else
            My.Computer.FileSystem.CreateDirectory(_rutaCFDIS)
        End If

        Dim Exitosos As Integer = 0
        Dim ErrorFacture As Integer = 0
        Dim Mensaje As String = ""
        Dim xmlXFacturar As String = ""
        Dim aret(1) As Integer

        ' A name that trims to empty returns {0, 0} and leaves the input in place.
        _ultimoArchivo = Convert.ToString(fileXML.Replace(_rutaXML & "\XML\", "")).Trim
        If _ultimoArchivo.Length > 0 Then
            Dim resultadoFacturacion As New mx.invoiceone.IOAcuseTimbradoCfdi
            Dim ErrorFactura As String = ""

            Try
                xmlXFacturar = AccesoDisco.LeerArchivoXML(fileXML)

                Dim ClaseFacturar As mx.invoiceone.TimbreCFDI
                ClaseFacturar = New mx.invoiceone.TimbreCFDI
                If _ambienteTimbtado = "PRUEBAS" Then
                    resultadoFacturacion = ClaseFacturar.ObtenerCFDIPrueba(_usuarioPAC, _contraPAC, xmlXFacturar)
                Else
                    resultadoFacturacion = ClaseFacturar.ObtenerCFDI(_usuarioPAC, _contraPAC, xmlXFacturar)
                End If

            Catch exfact As Exception
                aret(1) = 1
                ErrorFactura = exfact.Message & exfact.ToString
            End Try
            ' The LOG receives the exception message followed by the full ToString text.
            If aret(1) = 1 Then
                'no facturo
                AccesoDisco.GuardarArchivoTexto(_rutaCFDIS & _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) & "LOG", ErrorFactura)
                File.Delete(fileXML)
                Return aret
            Else
                'si facturo
                aret(0) = 1
                ' Saving and QR generation are outside the Try, so a failure there propagates to
                ' the caller without a LOG, and the input is kept.
                AccesoDisco.GuardarCFDI(_rutaCFDIS & _ultimoArchivo, resultadoFacturacion.Xml)
                AccesoDisco.GenerarQCV33(AccesoDisco.GeneraDatosQRV33(_rutaCFDIS & _ultimoArchivo), _rutaCFDIS & _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) & "BMP")
                File.Delete(fileXML)
            End If
        End If
        Return aret

    End Function

    ''' <summary>
    ''' Accepts a server certificate only when the TLS handshake reported no policy errors; its
    ''' signature fits RemoteCertificateValidationCallback.
    ''' </summary>
    Private Function ValidarCertificado(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None

    End Function
End Class
