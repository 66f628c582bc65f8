' Sends one comprobante file for stamping through the eFact SDK and stores the outcome in the
' CFDIS subfolder of the given root. On success it writes the stamped XML, a text file holding the
' stamp's original chain and a BMP QR image. On failure it writes a LOG file with the exception
' message instead. The source file is deleted on both the error return and the normal end.
Imports Dramerel.eFact.SDK3
Imports Dramerel.eFact.SDK.Comun
Public Class DramerelV33DLL
    Public Shared Function TimbrarUnoxUno(_rutaXML As String, fileXML As String, usuariopac As String, contraPAC As String, RFCPatron As String, _licenciaSDK As String, _ambienteTimbtado As String) As Array
        ' Strips the root's XML folder prefix to leave the bare file name. For example, root C:\F
        ' and file C:\F\XML\A1.XML give A1.XML, and a file outside that folder keeps its full
        ' path.
        Dim xCodigo_Seguridad As Object = Convert.ToString(fileXML.Replace(_rutaXML + "\XML\", "")).Trim()
        ' Index 0 becomes 1 on success and index 1 becomes 1 on error, so {1,0} means stamped,
        ' {0,1} means failed, and {0,0} comes back when the name is empty.
        Dim salida(1) As Integer
        ', 0=OK; 1=ERROR
        If xCodigo_Seguridad.Length > 0 Then
            Dim cRuta As String = _rutaXML + "\CFDIS\"
            Dim MsgErr As String = ""
            Dim resultImbrar As Dramerel.eFact.SDK3.CFDI.Comprobante
            Try
                Dim licencia As New Dramerel.eFact.SDK.Comun.Licencia()
                licencia.Serie = "A"
                licencia.FolioInicial = 1
                ' PRUEBAS selects fixed test license and PAC credentials, and any other value uses
                ' the caller's RFC, license key and PAC account.
                If _ambienteTimbtado = "PRUEBAS" Then
                    licencia.RFC = "AAA010101AAA"
                    licencia.FolioFinal = 1000
                    licencia.ClaveLicenciaSDK = "<SDK_TEST_LICENSE_KEY>"
                    licencia.PACUsuario = "0000000001"
                    licencia.PACContraseña = "<PAC_TEST_PASSWORD>"
                Else
                    licencia.RFC = RFCPatron
                    licencia.FolioFinal = 999999
                    licencia.ClaveLicenciaSDK = _licenciaSDK
                    licencia.PACUsuario = usuariopac
                    licencia.PACContraseña = contraPAC
                End If
                Dim cfd As Dramerel.eFact.SDK3.CFDI.Comprobante = Dramerel.eFact.SDK3.CFDI.Comprobante.CargarArchivo(fileXML)
                cfd.Serialize(True)
                ' TestMode is set on the eFact type rather than passed with the call, so it is
                ' reassigned every time to match the chosen environment.
                If _ambienteTimbtado = "PRUEBAS" Then
                    eFact.TestMode = True
                Else
                    eFact.TestMode = False
                End If
                resultImbrar = eFact.TimbrarComprobante(licencia, cfd, Nothing)
            Catch ex As Exception
                salida(1) = 1
                MsgErr = ex.Message
            End Try
            If salida(1) = 1 Then
                ' The substring drops the last three characters, so A1.XML becomes A1.LOG, which
                ' assumes a three-letter extension.
                Utilerias.AccesoDisco.GuardarArchivoTexto(cRuta + xCodigo_Seguridad.Substring(0, xCodigo_Seguridad.Length - 3) + "LOG", MsgErr)
                System.IO.File.Delete(fileXML)
                Return salida

            Else
                salida(0) = 1
                resultImbrar.GuardarArchivo(System.IO.Path.Combine(cRuta, xCodigo_Seguridad), True)
                ' The stamp is read back from the returned comprobante to get its original chain,
                ' which is saved as A1.txt; a QR image in the SAT tag format is then saved as
                ' A1.BMP.
                Dim timbre As Dramerel.eFact.SDK3.CFDI.TimbreFiscalDigital = Dramerel.eFact.SDK3.CFDI.TimbreFiscalDigital.Deserialize(resultImbrar)
                Dim cadenaOriginal As String = timbre.CadenaOriginalTimbreFiscalDigital
                Utilerias.AccesoDisco.GuardarArchivoTexto(cRuta + xCodigo_Seguridad.Substring(0, xCodigo_Seguridad.Length - 3) + "txt", cadenaOriginal)
                Dramerel.eFact.SDK3.eFact.GenerarQC(resultImbrar, System.IO.Path.Combine(cRuta, xCodigo_Seguridad.Substring(0, xCodigo_Seguridad.Length - 3) + "BMP"), Dramerel.eFact.SDK3.FormatoQR.TagSAT)
            End If
        End If
        System.IO.File.Delete(fileXML)
        Return salida
    End Function

End Class
