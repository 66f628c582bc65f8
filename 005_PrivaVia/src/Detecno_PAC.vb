' Stamps one CFDI XML file through a SOAP stamping service, choosing the sandbox or production
' client from the environment text. A rejected file gets a .LOG file in the CFDIS folder. An
' accepted one is merged with the returned stamp by add_timbre and saved there with a QR bitmap.
' The input file is deleted either way, and CerrarCliente closes each SOAP client after its call.
Option Explicit On
Imports System.IO
Imports System
Public Class Detecno_PAC

    ''' <summary>
    ''' Returns {successes, failures}: {1, 0} or {0, 1} for a processed file, and {0, 0} when the
    ''' name left after removing the "\XML\" prefix is empty.
    ''' </summary>
    Overloads Shared Function TimbrarUnoxUno(ByVal _rutaXML As String, ByVal fileXML As String, ByVal _usuarioPAC As String, ByVal _contraPAC As String, ByVal _ambienteTimbtado As String, ByVal sTipoCFDI As String) As Array

        Dim _rutaCFDI As String = _rutaXML & "\CFDIS\"
        Dim _rutaXMLArchivoSalida As String = _rutaXML & "\XML\"
        Dim _Archivo As String = ""

        ' The CFDIS folder is created on first use so the log or stamped file can be written.
        If Directory.Exists(_rutaCFDI) Then
        Else
            My.Computer.FileSystem.CreateDirectory(_rutaCFDI)
        End If
        Dim iRegistrosCorrectos As Integer = 0
        Dim iRegistrosInvalidos As Integer = 0

        Dim strXMLContent As String = ""
        Dim contrato As String = "1"
        _Archivo = Convert.ToString(fileXML.Replace(_rutaXML & "\XML\", "")).Trim

        If _Archivo.Length > 0 Then
            strXMLContent = Utilerias.AccesoDisco.LeerArchivoXML(fileXML)
            Dim strMessage As String = ""
            Dim xmlTimbrado As String = ""
            ' Only the exact text "PRUEBAS" selects the sandbox client.
            If _ambienteTimbtado = "PRUEBAS" Then
                ' Sandbox
                Dim ClientWebService As New DetecnoPruebas2025.DetecnoPacClient()
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                Dim respuesta As New DetecnoPruebas2025.Xml

                ' The Finally closes the client even when the call throws; the exception still
                ' propagates, and the input file is then not deleted.
                Try
                    respuesta = ClientWebService.TimbrarCfdi(_usuarioPAC, _contraPAC, strXMLContent, contrato)
                Finally
                    CerrarCliente(ClientWebService)
                End Try
                If respuesta.Success = False Then
                    ' VB strings have no escape sequences, so "\r\n" is inserted as four literal
                    ' characters; even with empty Msg and ErrDesc the text is non-empty and counts
                    ' as a failure.
                    strMessage = respuesta.Msg + "\r\n" + respuesta.ErrDesc
                Else
                    xmlTimbrado = respuesta.XmlTfd
                End If

            Else

                ' Produccion
                Dim ClientWebService As New Detecno2025.DetecnoPacClient()
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                Dim respuesta As New Detecno2025.Xml

                Try
                    respuesta = ClientWebService.TimbrarCfdi(_usuarioPAC, _contraPAC, strXMLContent, contrato)
                Finally
                    CerrarCliente(ClientWebService)
                End Try

                If respuesta.Success = False Then
                    strMessage = respuesta.Msg + "\r\n" + respuesta.ErrDesc
                Else
                    xmlTimbrado = respuesta.XmlTfd
                End If

            End If

            If strMessage.Length > 0 Then
                iRegistrosInvalidos = iRegistrosInvalidos + 1
                ' Example: "F001.XML" gives the log "<route>\CFDIS\F001.LOG".
                Utilerias.AccesoDisco.GuardarArchivoTexto(_rutaCFDI & _Archivo.Substring(0, _Archivo.Length - 3) & "LOG", "Error en el archivo: " & _Archivo + " " & strMessage)
            Else
                iRegistrosCorrectos = iRegistrosCorrectos + 1
                Dim _RutaArchivoFinal As String = _rutaCFDI + _Archivo
                ' The service returns only the stamp fragment, so it is placed into the original
                ' document before saving.
                strXMLContent = add_timbre(strXMLContent, xmlTimbrado)
                Utilerias.AccesoDisco.GuardarCFDI(_RutaArchivoFinal, strXMLContent)

                Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(_rutaCFDI & _Archivo), (_rutaCFDI & _Archivo.Substring(0, _Archivo.Length - 3)) & "BMP")

            End If
            ' The input is deleted once the reply has been handled, after either outcome.
            IO.File.Delete(fileXML)

        End If

        Dim response As Array = New Integer() {iRegistrosCorrectos, iRegistrosInvalidos}
        Return response


    End Function
    ''' <summary>
    ''' Same merge as ComercioDigital.add_timbre: an already stamped document is returned as is, and
    ''' the stamp goes into the existing Complemento or into a new one before the closing root tag.
    ''' "" means a closing tag was missing, and "@@@" marks an exception.
    ''' </summary>
    Shared Function add_timbre(xml1 As String, tim_xml As String) As String
        Try
            If xml1.Contains("<tfd:TimbreFiscalDigital") = True Then
                Return xml1
            End If

            If xml1.Contains("<cfdi:Complemento/>") = True Then
                xml1 = xml1.Replace("<cfdi:Complemento/>", "")
            End If
            If xml1.Contains("<cfdi:Complemento />") = True Then
                xml1 = xml1.Replace("<cfdi:Complemento />", "")
            End If

            If xml1.Contains("<cfdi:Complemento>") = True Then  ' connect with complement tag
                Dim inicio As Integer
                inicio = xml1.IndexOf("</cfdi:Complemento>")
                If inicio < 0 Then Return "" 'missing closing complement tag

                Dim res As String = xml1.Substring(0, inicio) & vbLf & tim_xml & vbLf & xml1.Substring(inicio)
                Return res
            End If


            Dim new_comp As String
            new_comp = "<cfdi:Complemento>" & tim_xml & "</cfdi:Complemento>"
            Dim inicio2 As Integer
            inicio2 = xml1.IndexOf("</cfdi:Comprobante>")
            If inicio2 < 0 Then Return "" 'missing end tag-xml error

            Dim res2 As String = xml1.Substring(0, inicio2) & vbLf & new_comp & vbLf & xml1.Substring(inicio2)
            Return res2
        Catch err As Exception
            Return "@@@" & err.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Closes a SOAP client after its call, or aborts it when it is faulted or closing fails. The
    ''' other SOAP stamping clients call it too.
    ''' </summary>
    Friend Shared Sub CerrarCliente(ByVal cliente As System.ServiceModel.ICommunicationObject)
        Try
            If cliente.State = System.ServiceModel.CommunicationState.Faulted Then
                cliente.Abort()
            Else
                cliente.Close()
            End If
        Catch
            cliente.Abort()
        End Try
    End Sub


End Class
