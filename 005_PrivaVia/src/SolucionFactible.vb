' Sends one CFDI XML file to the stamping web service behind the SolucionFactible proxies, using
' either the test or the production endpoint, and writes the outcome in the CFDIS subfolder of the
' given root. The file text is encoded as UTF-8 bytes and passed to timbrar, and the client is
' closed through Detecno_PAC.CerrarCliente whether or not the call throws. A status of 200 at both
' the response level and the first-result level counts as stamped: the returned CFDI is written as
' XML and a QR BMP is built from it. Any other status, or any exception, writes a LOG file
' instead, and the function returns {stamped, errors}.
Imports System.Text
Imports PrivaVia.SolucionFactibleProd
Imports System.IO
Imports System.Xml


Public Class SolucionFactible
    Public Shared Function Timbrar(cPath As String, cFile As String, cidCliente As String, cToken As String, cAmbiente As String) As Array
        ',Estatus=0 cancelado
        ',Estatus=1-Timbrado
        ',Estatus=-1 Error de timbrado
        Dim nTimbrados = 0
        Dim nErr = 0
        Dim encoding As New UTF8Encoding()
        ' For example, root C:\F and file C:\F\XML\A1.XML give A1. Replace is case-sensitive, so a
        ' lowercase .xml extension stays in the name and the outputs become A1.xml.XML and so on.
        Dim cf As String = cFile.Replace(cPath + "\XML\", "").Trim()
        cf = cf.Replace(".XML", "")
        Dim rutaLog As String = cPath + "\CFDIS\" + cf + ".LOG"
        Dim rutaTMP As String = cPath + "\CFDIS\" + cf + ".TMP"
        Dim rutaCFDI As String = cPath + "\CFDIS\" + cf + ".XML"
        Dim rutaBMP As String = cPath + "\CFDIS\" + cf + ".BMP"
        ' Removes a LOG left by an earlier attempt, so the folder reflects only this run's
        ' outcome.
        If IO.File.Exists(rutaLog) Then
            Kill(rutaLog)
        End If
        Try

            Dim contenido As Byte() = encoding.GetBytes(System.IO.File.ReadAllText(cFile))
            Dim returnGT

            If cAmbiente = "PRUEBAS" Then
                ' The test branch uses its own proxy, named endpoint and fixed test credentials,
                ' so cidCliente and cToken are ignored here.
                Dim webservicePruebas As New PrivaVia.SolucionFactibleTest.TimbradoPortTypeClient("TimbradoHttpsSoap11Endpoint")
                Try
                    returnGT = webservicePruebas.timbrar("testing@solucionfactible.com", "<SF_TEST_PASSWORD>", contenido, False)
                Finally
                    Detecno_PAC.CerrarCliente(webservicePruebas)
                End Try
                ' Only the first entry of resultados is read, matching the single document sent.
                Dim objetoCFDI = CType(returnGT, SolucionFactibleTest.CFDICertificacion)
                If Trim(objetoCFDI.status) = "200" Then
                    If Trim(objetoCFDI.resultados(0).status) = "200" Then
                        Dim documentoFinal As Byte() = objetoCFDI.resultados(0).cfdiTimbrado
                        Dim textoNormal As String = System.Text.Encoding.UTF8.GetString(documentoFinal)
                        System.IO.File.WriteAllText(rutaCFDI, textoNormal)
                        Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(rutaCFDI), rutaBMP)
                        nTimbrados += 1
                    Else
                        nErr += 1
                        System.IO.File.WriteAllText(rutaLog, CStr(objetoCFDI.resultados(0).status) + vbCrLf + vbCrLf + objetoCFDI.resultados(0).mensaje)
                    End If
                Else
                    nErr += 1
                    System.IO.File.WriteAllText(rutaLog, CStr(objetoCFDI.status) + vbCrLf + vbCrLf + objetoCFDI.mensaje)
                End If
            Else
                ' Production sends the caller's client id and token to the second configured
                ' endpoint, and the response handling mirrors the test branch.
                Dim webservice As New PrivaVia.SolucionFactibleProd.TimbradoPortTypeClient("TimbradoHttpsSoap11Endpoint1")
                Try
                    returnGT = webservice.timbrar(cidCliente, cToken, contenido, False)
                Finally
                    Detecno_PAC.CerrarCliente(webservice)
                End Try
                Dim objetoCFDI = CType(returnGT, SolucionFactibleProd.CFDICertificacion)
                If Trim(objetoCFDI.status) = "200" Then
                    If Trim(objetoCFDI.resultados(0).status) = "200" Then
                        Dim documentoFinal As Byte() = objetoCFDI.resultados(0).cfdiTimbrado
                        Dim textoNormal As String = System.Text.Encoding.UTF8.GetString(documentoFinal)
                        System.IO.File.WriteAllText(rutaCFDI, textoNormal)
                        Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(rutaCFDI), rutaBMP)
                        nTimbrados += 1
                    Else
                        nErr += 1
                        System.IO.File.WriteAllText(rutaLog, CStr(objetoCFDI.resultados(0).status) + vbCrLf + vbCrLf + objetoCFDI.resultados(0).mensaje)
                    End If
                Else
                    nErr += 1
                    System.IO.File.WriteAllText(rutaLog, CStr(objetoCFDI.status) + vbCrLf + vbCrLf + objetoCFDI.mensaje)
                End If
            End If

            ' The source file is deleted after any handled response, success or status error, but
            ' kept when an exception is caught, because Kill is then skipped.
            Kill(cFile)


        Catch ex As Exception
            ' An exception overwrites the LOG with the full exception text, so for example an
            ' unreachable service yields {0,1}.
            System.IO.File.WriteAllText(rutaLog, ex.ToString + vbCrLf + vbCrLf)
            nErr += 1
        End Try

        Return New Integer() {nTimbrados, nErr}
    End Function
End Class
