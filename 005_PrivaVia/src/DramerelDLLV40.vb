' Stamps one CFDI 4.0 XML through the Dramerel eFact SDK4 and writes the stamped file, its
' original string and a QR bitmap to the CFDIS folder. A licence is filled from the arguments in
' production or from fixed values in PRUEBAS. The file is then loaded and passed with that licence
' to TimbrarComprobante, and any exception up to that point is written as a LOG instead. The
' two-element result marks success in index 0 and failure in index 1, and the input XML is deleted
' either way.
Imports System.IO
Imports PrivaVia.Utilerias

Public Class DramerelDLLV40
    ''' <summary>
    ''' SDK4 version of DramerelDLL.TimbrarUnoxUno, for CFDI 4.0. The licence object still comes from
    ''' the Dramerel.eFact.SDK.Comun namespace.
    ''' </summary>
    Public Shared Function TimbrarUnoxUno(_rutaXML As String, fileXML As String, usuariopac As String,
        contraPAC As String, RFCPatron As String, _licenciaSDK As String, _ambienteTimbtado As String) As Array
        Dim _ultimoArchivo = Convert.ToString((fileXML.Replace(_rutaXML & "\XML\", ""))).Trim
        Dim arregloResultado(1) As Integer
        If _ultimoArchivo.Length > 0 Then
            Dim _rutaCFDIS As String = _rutaXML & "\CFDIS\"
            Dim msjError As String = ""
            Dim myComprobanteTimbrado As Dramerel.eFact.SDK4.CFDI.Comprobante
            Try
                Dim myLicencia As New Dramerel.eFact.SDK.Comun.Licencia
                myLicencia.Serie = "A"
                myLicencia.FolioInicial = 1

                ' In PRUEBAS the RFC, PAC user, password and licence arguments are ignored, and
                ' the folio range ends at 1000 instead of 999999.
                If _ambienteTimbtado = "PRUEBAS" Then
                    myLicencia.RFC = "AAA010101AAA"
                    myLicencia.FolioFinal = 1000
                    myLicencia.ClaveLicenciaSDK = "LICENCIA_SDK_PRUEBAS"
                    myLicencia.PACUsuario = "0000000001"
                    myLicencia.PACContraseña = "PASSWORD_PRUEBAS_SDK"
                Else
                    myLicencia.RFC = RFCPatron
                    myLicencia.FolioFinal = 999999
                    myLicencia.ClaveLicenciaSDK = _licenciaSDK
                    myLicencia.PACUsuario = usuariopac
                    myLicencia.PACContraseña = contraPAC
                End If

                Dim myComprobante As Dramerel.eFact.SDK4.CFDI.Comprobante = Dramerel.eFact.SDK4.CFDI.Comprobante.CargarArchivo(fileXML)

                myComprobante.Serialize(True)
                If _ambienteTimbtado = "PRUEBAS" Then
                    ' SDK4 has its own TestMode. It is set on the type rather than per call, so
                    ' each call sets it for its own environment.
                    Dramerel.eFact.SDK4.eFact.TestMode = True
                Else
                    Dramerel.eFact.SDK4.eFact.TestMode = False
                End If

                ' The stamped comprobante is the only value carried past the Try. The save, stamp
                ' read and QR steps run outside it, so a failure there propagates to the caller
                ' with no LOG and without deleting the input.
                myComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.TimbrarComprobante(myLicencia, myComprobante, Nothing)

            Catch ex As Exception
                arregloResultado(1) = 1
                msjError = ex.Message
            End Try
            If arregloResultado(1) = 1 Then
                'no facturo
                AccesoDisco.GuardarArchivoTexto(_rutaCFDIS + _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "LOG", msjError)
                File.Delete(fileXML)
                Return arregloResultado
            End If
            arregloResultado(0) = 1
            myComprobanteTimbrado.GuardarArchivo(IO.Path.Combine(_rutaCFDIS, _ultimoArchivo), True)
            Dim timbre As Dramerel.eFact.SDK4.CFDI.TimbreFiscalDigital = Dramerel.eFact.SDK4.CFDI.TimbreFiscalDigital.Deserialize(myComprobanteTimbrado)
            Dim cadenaOriginal As String = timbre.CadenaOriginalTimbreFiscalDigital
            ' The stamp's original string goes to a .txt with the same base name, e.g. "F1.XML"
            ' gives "F1.txt" beside "F1.BMP".
            AccesoDisco.GuardarArchivoTexto(_rutaCFDIS + _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "txt", cadenaOriginal)
            Dramerel.eFact.SDK4.eFact.GenerarQC(myComprobanteTimbrado, IO.Path.Combine(_rutaCFDIS, _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "BMP"), Dramerel.eFact.SDK4.FormatoQR.BMP)
        End If
        File.Delete(fileXML)
        Return arregloResultado
    End Function
End Class
