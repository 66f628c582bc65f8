' Sends one CFDI XML file as bytes to a FactureHoy emission-and-stamping web service and files the
' answer in the CFDIS folder under the input's name. There are three variants: the older service,
' CFDI 3.3 and CFDI 4.0. Each picks a test or production proxy from cAmbiente and treats the
' late-bound isError flag as a rejection written to a .LOG; otherwise it stores the returned XML
' and a QR bitmap and removes earlier LOG files for that name. Exceptions inside the call go to a
' .XML.LOG. Each variant returns {successes, errors} and removes the input from pathFile\XML
' afterwards.
Imports System.IO
Imports PrivaVia.Utilerias

Public Class FactureHoyClass
    Private Structure CamposObtenerServicio
        Dim Mensaje As String
        Dim NombreServicio As String
        Dim CantidadCFDI As Double
        Dim FolioInicial As Double
        Dim FolioFinal As Double
        Dim UltimoFolioUsado As Double
        Dim Serie As String
        Dim IdProcess As Double
    End Structure
    Private Structure CamposTimbrado
        Dim IsError As String
        Dim Message As String
        Dim FolioUDDI As Double
        Dim FechaHoraTimbrado As String
        Dim CadenaOriginal As String
        Dim SelloDigitalEmisor As String
        Dim SelloDigitalTimbreSAT As String
        Dim RutaDescargaXML As String
        Dim RutaDescargaPDF As String
        Dim XML As Byte
        Dim PDF As Byte
        Dim Acuse As Byte
    End Structure
    Public Shared Function Cancelar(user As String, pass As String, fileCER As String, fileKey As String, cAmbiente As String, ClaveCertificado As String) As Array
        Dim drec(1) As Integer
        Return drec
    End Function
    Public Shared Function TimbrarFactureHoy(user As String, pass As String, fileXML As String, service As Integer, pathFile As String, cAmbiente As String) As Array
        Dim _usuarioPAC As String = Trim(user)
        Dim _contraPAC As String = Trim(pass)
        Dim service_ As Integer = service
        ' Declared Object so the test and production proxies share the checks below. isError,
        ' message and xml are resolved at run time.
        Dim TimbradoCFDIV32 As Object
        Dim Exitosos As Integer = 0
        Dim ErrorFacture As Integer = 0
        ' Both names come from the input path: "C:\Datos\XML\F1.XML" gives NombreArchivoXML
        ' "F1.XML" and NombreArchivo "F1". Replace is case-sensitive, so "f1.xml" keeps its
        ' extension and its logs become "f1.xml.LOG".
        Dim NombreArchivoXML As String = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        Dim NombreArchivo As String = Convert.ToString(NombreArchivoXML.Replace(".XML", "")).Trim

        ' The file is read before the Try, so a read failure propagates to the caller with no log,
        ' and the input is not deleted.
        Dim stream As System.IO.MemoryStream = AccesoDisco.FileToMemory(fileXML)
        Dim archivoBytes As Byte() = stream.ToArray()
        Try
            ' Only the exact string PRUEBAS selects the test proxy; any other value, including
            ' lowercase, goes to production.
            If cAmbiente = "PRUEBAS" Then
                Dim Servicio As New com.facturehoy.pruebasclientes.WsEmisionTimbradoService
                TimbradoCFDIV32 = Servicio.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            Else
                Dim ServicioProd As New PrivaVia.FactureHoy12.WsEmisionTimbradoService
                TimbradoCFDIV32 = ServicioProd.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            End If


            ' A rejection writes the service's trimmed message to F1.LOG and counts one error; no
            ' XML is saved.
            If TimbradoCFDIV32.isError Then
                AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & NombreArchivo & ".LOG", TimbradoCFDIV32.message.Trim)
                ErrorFacture = ErrorFacture + 1
            Else
                ' The next two calls read the stamped file back from CFDIS\F1.XML, so they depend
                ' on ResuperaXmlBinario having written it there. The BMP name replaces the last
                ' three characters, turning F1.XML into F1.BMP.
                AccesoDisco.ResuperaXmlBinario(TimbradoCFDIV32.xml, NombreArchivoXML, pathFile)
                AccesoDisco.GenerarQC(AccesoDisco.GeneraDatosQR(pathFile & "\CFDIS\" & NombreArchivoXML), pathFile & "\CFDIS\" & NombreArchivoXML.Substring(0, NombreArchivoXML.Length - 3) & "BMP")
                AccesoDisco.GeneradorCadenasOrginal(pathFile & "\CFDIS\" & NombreArchivoXML)
                ' Logs left by earlier attempts for the same name, both F1.LOG and F1.XML.LOG, are
                ' removed, so a log remains only after a failed run.
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".LOG")
                End If
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG")
                End If
                Exitosos = Exitosos + 1
            End If
        Catch ex As Exception
            ' Exceptions, whether from the proxy call or the late-bound member access, write the
            ' full ex.ToString to F1.XML.LOG, separate from the service-message log.
            File.WriteAllText(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG", ex.ToString)
            ErrorFacture = ErrorFacture + 1
        End Try

        ' When this point is reached, exactly one of the two counters is 1.
        Dim ArregloResultado(1) As Integer
        ArregloResultado(0) = Exitosos
        ArregloResultado(1) = ErrorFacture

        ' Kill rebuilds the path from pathFile and the name rather than using fileXML, and it runs
        ' after both branches, so the input is removed whether stamping worked or not.
        Kill(pathFile & "\XML\" & NombreArchivoXML)

        Return ArregloResultado
    End Function
    Public Shared Function TimbrarFactureHoy3_3(user As String, pass As String, fileXML As String, service As String, pathFile As String, cAmbiente As String) As Array
        Dim _usuarioPAC As String = Trim(user)
        Dim _contraPAC As String = Trim(pass)
        Dim service_ As Integer = 0
        Dim TimbradoCFDIV32 As Object
        Dim Exitosos As Integer = 0
        Dim ErrorFacture As Integer = 0
        Dim NombreArchivoXML As String = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        Dim NombreArchivo As String = Convert.ToString(NombreArchivoXML.Replace(".XML", "")).Trim

        Dim stream As System.IO.MemoryStream = AccesoDisco.FileToMemory(fileXML)
        Dim archivoBytes As Byte() = stream.ToArray()
        ' Each assignment replaces the process-wide SecurityProtocol, so only Tls12 remains in
        ' effect, for this request and any later one in the process.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Ssl3
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Try
            ' PRUEBAS ignores the user, pass and service arguments and uses a fixed test account
            ' and service number.
            If cAmbiente = "PRUEBAS" Then
                _usuarioPAC = "AAA010101AAA.Test.User"
                _contraPAC = "PASSWORD_PRUEBAS_PAC"
                service_ = 5906390

                Dim Servicio As New FactureHoy3_3Prueba.WsEmisionTimbrado33
                TimbradoCFDIV32 = Servicio.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            Else
                ' service arrives as text; CInt of a non-numeric value throws inside the Try and
                ' ends in F1.XML.LOG.
                service_ = CInt(service)
                Dim ServicioProd As New com.facturehoy.wsprod31.WsEmisionTimbrado33
                TimbradoCFDIV32 = ServicioProd.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            End If


            If TimbradoCFDIV32.isError Then
                AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & NombreArchivo & ".LOG", TimbradoCFDIV32.message.Trim)
                ErrorFacture = ErrorFacture + 1
            Else
                AccesoDisco.ResuperaXmlBinario(TimbradoCFDIV32.xml, NombreArchivoXML, pathFile)
                ' Unlike the older variant, no original-string file is produced here, only the XML
                ' and the BMP, using the 3.3 QR helpers.
                AccesoDisco.GenerarQCV33(AccesoDisco.GeneraDatosQRV33(pathFile & "\CFDIS\" & NombreArchivoXML), pathFile & "\CFDIS\" & NombreArchivoXML.Substring(0, NombreArchivoXML.Length - 3) & "BMP")
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".LOG")
                End If
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG")
                End If
                Exitosos = Exitosos + 1
            End If
        Catch ex As Exception
            File.WriteAllText(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG", ex.ToString)
            ErrorFacture = ErrorFacture + 1
        End Try

        Dim ArregloResultado(1) As Integer
        ArregloResultado(0) = Exitosos
        ArregloResultado(1) = ErrorFacture

        Kill(pathFile & "\XML\" & NombreArchivoXML)

        Return ArregloResultado
    End Function

    Public Shared Function TimbrarFactureHoy40(user As String, pass As String, fileXML As String, service As String, pathFile As String, cAmbiente As String) As Array
        Dim _usuarioPAC As String = Trim(user)
        Dim _contraPAC As String = Trim(pass)
        Dim service_ As Integer = 0
        Dim TimbradoCFDIV32 As Object
        Dim Exitosos As Integer = 0
        Dim ErrorFacture As Integer = 0
        Dim NombreArchivoXML As String = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        Dim NombreArchivo As String = Convert.ToString(NombreArchivoXML.Replace(".XML", "")).Trim

        Dim stream As System.IO.MemoryStream = AccesoDisco.FileToMemory(fileXML)
        Dim archivoBytes As Byte() = stream.ToArray()
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Ssl3
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Try
            ' Protocol and test-account handling match the 3.3 variant; only the proxies and the
            ' fixed test values differ.
            If cAmbiente = "PRUEBAS" Then
                _usuarioPAC = "EWE1709045U0.Test"
                _contraPAC = "PASSWORD_PRUEBAS_PAC"
                service_ = 192919990

                Dim Servicio As New FactureHoy40_Pruebas.WsEmisionTimbrado40
                TimbradoCFDIV32 = Servicio.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            Else
                service_ = CInt(service)
                Dim ServicioProd As New FactureHoy40.WsEmisionTimbrado40
                TimbradoCFDIV32 = ServicioProd.EmitirTimbrar(_usuarioPAC, _contraPAC, service_, archivoBytes)
            End If


            If TimbradoCFDIV32.isError Then
                AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & NombreArchivo & ".LOG", TimbradoCFDIV32.message.Trim)
                ErrorFacture = ErrorFacture + 1
            Else
                AccesoDisco.ResuperaXmlBinario(TimbradoCFDIV32.xml, NombreArchivoXML, pathFile)
                ' The 4.0 result reuses the 3.3 QR helpers on the saved file.
                AccesoDisco.GenerarQCV33(AccesoDisco.GeneraDatosQRV33(pathFile & "\CFDIS\" & NombreArchivoXML), pathFile & "\CFDIS\" & NombreArchivoXML.Substring(0, NombreArchivoXML.Length - 3) & "BMP")
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".LOG")
                End If
                If System.IO.File.Exists(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG") Then
                    Kill(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG")
                End If
                Exitosos = Exitosos + 1
            End If
        Catch ex As Exception
            File.WriteAllText(pathFile & "\CFDIS\" & NombreArchivo & ".XML.LOG", ex.ToString)
            ErrorFacture = ErrorFacture + 1
        End Try

        Dim ArregloResultado(1) As Integer
        ArregloResultado(0) = Exitosos
        ArregloResultado(1) = ErrorFacture

        Kill(pathFile & "\XML\" & NombreArchivoXML)

        Return ArregloResultado
    End Function


End Class
