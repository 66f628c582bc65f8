' Loads one CFDI XML from the XML input folder with the Dramerel eFact SDK inside a Try. It
' reports the outcome in a two-element Integer array: index 1 is set to 1 when an exception
' occurs, and index 0 is set to 1 once the Try completes. Any exception while building the licence
' or loading the file is written as a LOG in the CFDIS folder. The input file is deleted on both
' paths before returning.
Imports System.IO
Imports PrivaVia.Utilerias

Public Class DramerelDLL
    ''' <summary>
    ''' Stamps one file with the Dramerel eFact SDK. Index 1 of the result is set in the Catch and
    ''' serves as the failure flag.
    ''' </summary>
    Public Shared Function TimbrarUnoxUno(_rutaXML As String, fileXML As String, usuariopac As String,
                                          contraPAC As String, RFCPatron As String, _licenciaSDK As String, _ambienteTimbtado As String) As Array
        ' Strips the input folder prefix to get the bare file name, e.g. _rutaXML "C:\Datos" and
        ' fileXML "C:\Datos\XML\F1.XML" give "F1.XML". A path outside that folder is kept whole.
        Dim _ultimoArchivo = Convert.ToString((fileXML.Replace(_rutaXML & "\XML\", ""))).Trim
        ' Both elements start at 0, so a name that trims to empty returns {0, 0} after the input
        ' is deleted.
        Dim arregloResultado(1) As Integer
        If _ultimoArchivo.Length > 0 Then
            Dim _rutaCFDIS As String = _rutaXML & "\CFDIS\"
            Dim msjError As String = ""
            Dim myComprobanteTimbrado As Dramerel.eFact.SDK.CFDI.Comprobante
            Try
                Dim myLicencia As New Dramerel.eFact.SDK.Comun.Licencia
                myLicencia.Serie = "A"
                myLicencia.FolioInicial = 1

                If _ambienteTimbtado = "PRUEBAS" Then
                    myLicencia.RFC = RFCPatron
                    myLicencia.FolioFinal = 999999
                    myLicencia.ClaveLicenciaSDK = _licenciaSDK
                    myLicencia.PACUsuario = usuariopac
                    myLicencia.PACContraseña = contraPAC
                Else
                    myLicencia.RFC = RFCPatron
                    myLicencia.FolioFinal = 999999
                    myLicencia.ClaveLicenciaSDK = _licenciaSDK
                    myLicencia.PACUsuario = usuariopac
                    myLicencia.PACContraseña = contraPAC
                End If

                ' Loading sits inside the Try so that a missing or malformed file ends in the LOG
                ' branch instead of reaching the caller.
                Dim myComprobanteV32 As Dramerel.eFact.SDK.CFDI.Comprobante = Dramerel.eFact.SDK.CFDI.Comprobante.CargarArchivo(fileXML)

                myComprobanteV32.Serialize(True)
                If _ambienteTimbtado = "PRUEBAS" Then
                    Dramerel.eFact.SDK.eFact.TestMode = True
                End If

            Catch ex As Exception
                arregloResultado(1) = 1
                msjError = ex.Message
            End Try
            ' The LOG name drops the last three characters and appends LOG, so "F1.XML" becomes
            ' "F1.LOG". A name shorter than three characters makes Substring throw here, outside
            ' the Try.
            If arregloResultado(1) = 1 Then
                'no facturo
                AccesoDisco.GuardarArchivoTexto(_rutaCFDIS + _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "LOG", msjError)
                File.Delete(fileXML)
                Return arregloResultado
            End If
            arregloResultado(0) = 1
            myComprobanteTimbrado.GuardarArchivo(IO.Path.Combine(_rutaCFDIS, _ultimoArchivo), True)
            Dim timbre As Dramerel.eFact.SDK.CFDI.TimbreFiscalDigital = Dramerel.eFact.SDK.CFDI.TimbreFiscalDigital.Deserialize(myComprobanteTimbrado)
            Dim cadenaOriginal As String = timbre.CadenaOriginalTimbreFiscalDigital
            AccesoDisco.GuardarArchivoTexto(_rutaCFDIS + _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "txt", cadenaOriginal)
            Dramerel.eFact.SDK.eFact.GenerarQC(myComprobanteTimbrado, IO.Path.Combine(_rutaCFDIS, _ultimoArchivo.Substring(0, _ultimoArchivo.Length - 3) + "BMP"), Dramerel.eFact.SDK.FormatoQR.BMP)

        End If
        File.Delete(fileXML)
        Return arregloResultado

    End Function
End Class
