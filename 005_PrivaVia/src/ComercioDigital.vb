''' <summary>
''' Sends one CFDI XML file at a time to a REST stamping service and sorts the outcome into folders
''' under a base path. Each Timbrar method reads &lt;base&gt;\XML\&lt;name&gt; and picks the test or
''' production host from the environment text. It posts through its matching ws_rest variant, then
''' either writes the stamped document and a QR bitmap into &lt;base&gt;\CFDIS\ or saves the reply
''' there as a .LOG file. Timbrar gets only a stamp fragment and merges it into the original with
''' add_timbre; Timbrar3_3 and Timbrar40 store the reply body itself. Each method returns a
''' two-element Integer array of successes and failures and deletes the input file.
''' </summary>
Public Class ComercioDigital
    ''' <summary>
    ''' fileXML may be the full path under &lt;pathFile&gt;\XML\ or only the file name, since the
    ''' folder prefix is stripped and rebuilt. The returned counts are {1, 0} on success and {0, 1}
    ''' on failure.
    ''' </summary>
    Public Shared Function Timbrar(ByVal user As String, ByVal pass As String, ByVal fileXML As String, ByVal service As Integer, ByVal pathFile As String, ByVal cAmbiente As String) As Array


        Dim _xml As String
        Dim _pathArchentrsa As String
        Dim _pathArchenSale As String
        Dim _urlComercioDigital As String
        Dim _nombreArchivo As String
        Dim _nombreCortoArchivo As String


        Dim iRegistrosError As Integer = 0
        Dim iRegistrosCorrectos As Integer = 0

        ' Worked example: with pathFile "C:\Datos" and fileXML "C:\Datos\XML\F001.XML", the name
        ' becomes "F001.XML" and the short name below becomes "F001".
        _nombreArchivo = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        ' The replace is case-sensitive, so only an upper-case ".XML" is removed; "f001.xml" stays
        ' whole, and its log names carry the full name.
        _nombreCortoArchivo = Convert.ToString(_nombreArchivo.Replace(".XML", "")).Trim
        Dim _isTest As Boolean = True

        _pathArchenSale = pathFile & "\CFDIS\"
        _pathArchentrsa = pathFile & "\XML\"
        fileXML = _pathArchentrsa & _nombreArchivo
        _xml = Utilerias.AccesoDisco.LeerArchivoXML(fileXML)


        ' Only the exact text "PRUEBAS" selects the test host; any other value, including lower
        ' case or empty, selects production.
        If cAmbiente = "PRUEBAS" Then
            _isTest = True
            _urlComercioDigital = "pruebas.comercio-digital.mx"
        Else
            _isTest = False
            _urlComercioDigital = "ws.comercio-digital.mx"
        End If

        ' The empty and zero arguments fill ByRef parameters, so only the returned text reaches
        ' this method: the stamp fragment on success or a message otherwise. ws_rest turns the
        ' test flag into a query parameter.
        Dim xml_tim As String = ws_rest(_urlComercioDigital, "timbre", user, pass, _xml, "", "", 0, _isTest)
        Dim xmlresp As String

        Dim response As Array

        ' Success here requires characters 1 to 4 to be "tfd:", so the reply must begin with one
        ' character before "tfd:". A reply shorter than 10 characters counts as a failure.
        If xml_tim.Length < 10 OrElse xml_tim.Substring(1, 5) = "Error" OrElse xml_tim.Substring(5, 5) = "Error" OrElse xml_tim.Substring(1, 3) = "ERR" OrElse xml_tim.Substring(1, 4) <> "tfd:" Then
            ' A transport failure returning "ERR-TXM  ..." reaches this branch through the last
            ' test, because its characters 1 to 4 are "RR-T" rather than "tfd:".
            iRegistrosError = iRegistrosError + 1
            ' The raw reply is saved as <pathFile>\CFDIS\<short name>.LOG, e.g. "F001.LOG", the
            ' same name the success branch removes.
            Utilerias.AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG", xml_tim)

        Else
            ' add_timbre places the fragment inside the original's cfdi:Complemento; it returns ""
            ' when a needed closing tag is missing, and that empty result fails the next test.
            xmlresp = add_timbre(_xml, xml_tim)
            If xmlresp.Length <= 0 OrElse xmlresp.Substring(1, 3) = "@@@" OrElse xmlresp.Substring(5, 5) = "Error" Then
                iRegistrosError = iRegistrosError + 1
                Utilerias.AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG", xmlresp)
            Else
                iRegistrosCorrectos = iRegistrosCorrectos + 1
                fileXML = _pathArchenSale & _nombreArchivo
                IO.File.WriteAllText(fileXML, xmlresp)


                ' The bitmap name drops the last three characters of the file name and appends
                ' "BMP": "F001.XML" (8 characters) gives "F001." and then "F001.BMP".
                Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(_pathArchenSale & _nombreArchivo), (_pathArchenSale & _nombreArchivo.Substring(0, _nombreArchivo.Length - 3)) & "BMP")
                Utilerias.AccesoDisco.GeneradorCadenasOrginal(_pathArchenSale & _nombreArchivo)

                ' After a success, logs from earlier failed attempts are removed: <short>.LOG is
                ' the naming used here and in Timbrar40, and <short>.XML.LOG matches Timbrar3_3's
                ' name-plus-".LOG" naming.
                If System.IO.File.Exists(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG") Then
                    Kill(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG")
                End If

                If System.IO.File.Exists(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".XML.LOG") Then
                    Kill(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".XML.LOG")
                End If

            End If

        End If


        response = New Integer() {iRegistrosCorrectos, iRegistrosError}
        ' The input is deleted after either outcome, so a failed file has to be placed back in the
        ' XML folder before it can be retried.
        Kill(_pathArchentrsa & _nombreArchivo)
        Return response
    End Function
    ''' <summary>
    ''' Same input and host handling as Timbrar, but it posts through ws_rest3_3 and treats the
    ''' reply body as the whole stamped document, so no merge step is done.
    ''' </summary>
    Public Shared Function Timbrar3_3(ByVal user As String, ByVal pass As String, ByVal fileXML As String, ByVal service As Integer, ByVal pathFile As String, ByVal cAmbiente As String) As Array


        Dim _xml As String
        Dim _pathArchentrsa As String
        Dim _pathArchenSale As String
        Dim _urlComercioDigital As String
        Dim _nombreArchivo As String
        Dim _nombreCortoArchivo As String

        Dim iRegistrosError As Integer = 0
        Dim iRegistrosCorrectos As Integer = 0

        _nombreArchivo = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        _nombreCortoArchivo = Convert.ToString(_nombreArchivo.Replace(".XML", "")).Trim
        Dim _isTest As Boolean = True

        _pathArchenSale = pathFile & "\CFDIS\"
        _pathArchentrsa = pathFile & "\XML\"
        fileXML = _pathArchentrsa & _nombreArchivo
        _xml = Utilerias.AccesoDisco.LeerArchivoXML(fileXML)


        If cAmbiente = "PRUEBAS" Then
            _isTest = True
            _urlComercioDigital = "pruebas.comercio-digital.mx"
        Else
            _isTest = False
            _urlComercioDigital = "ws.comercio-digital.mx"
        End If

        Dim xml_tim As String = ws_rest3_3(_urlComercioDigital, "timbre", user, pass, _xml, "", "", 0, _isTest)

        Dim response As Array
        xml_tim = xml_tim.Trim

        ' Any non-XML reply containing "Error", a reply shorter than 10 characters, or one starting
        ' with "ERR" from a transport failure, counts as a failure.
        If (InStr(xml_tim, "Error") > 0 AndAlso Not xml_tim.StartsWith("<")) OrElse xml_tim.Length < 10 OrElse xml_tim.Substring(1, 5) = "Error" OrElse xml_tim.Substring(5, 5) = "Error" OrElse xml_tim.Substring(0, 3) = "ERR" Then
            ' Example: ws_rest3_3's own "Error <errMsg>" for an empty body fails the first test,
            ' since it contains "Error" and does not start with "<"; a stamped XML that merely
            ' mentions "Error" in its content is not caught by that test.
            iRegistrosError = iRegistrosError + 1
            ' Here the log takes the full file name plus ".LOG", e.g. "F001.XML.LOG", unlike
            ' Timbrar and Timbrar40, which use the short name.
            Utilerias.AccesoDisco.GuardarArchivoTexto(_pathArchenSale & _nombreArchivo & ".LOG", xml_tim)
            Kill(_pathArchentrsa & _nombreArchivo)

        Else
            IO.File.WriteAllText(pathFile & "\CFDIS\" & _nombreArchivo, xml_tim)
            ' The QR bitmap is built with the V33 helpers from the file just written and is named
            ' as in Timbrar, e.g. "F001.BMP".
            Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(pathFile & "\CFDIS\" & _nombreArchivo), pathFile & "\CFDIS\" & _nombreArchivo.Substring(0, _nombreArchivo.Length - 3) & "BMP")

            If System.IO.File.Exists(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG") Then
                Kill(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG")
            End If
            If System.IO.File.Exists(pathFile & "\CFDIS\" & _nombreArchivo & ".LOG") Then
                Kill(pathFile & "\CFDIS\" & _nombreArchivo & ".LOG")
            End If
            Kill(_pathArchentrsa & _nombreArchivo)
            iRegistrosCorrectos = iRegistrosCorrectos + 1
        End If


        response = New Integer() {iRegistrosCorrectos, iRegistrosError}
        Return response
    End Function
    ''' <summary>
    ''' Same flow as Timbrar3_3, but it uses the "timbre4" service path through ws_rest40; failure
    ''' logs use the short name, e.g. "F001.LOG", and only that name is cleared after a success.
    ''' </summary>
    Public Shared Function Timbrar40(ByVal user As String, ByVal pass As String, ByVal fileXML As String, ByVal service As Integer, ByVal pathFile As String, ByVal cAmbiente As String) As Array


        Dim _xml As String
        Dim _pathArchentrsa As String
        Dim _pathArchenSale As String
        Dim _urlComercioDigital As String
        Dim _nombreArchivo As String
        Dim _nombreCortoArchivo As String

        Dim iRegistrosError As Integer = 0
        Dim iRegistrosCorrectos As Integer = 0

        _nombreArchivo = Convert.ToString(fileXML.Replace(pathFile & "\XML\", "")).Trim
        _nombreCortoArchivo = Convert.ToString(_nombreArchivo.Replace(".XML", "")).Trim
        Dim _isTest As Boolean = True

        _pathArchenSale = pathFile & "\CFDIS\"
        _pathArchentrsa = pathFile & "\XML\"
        fileXML = _pathArchentrsa & _nombreArchivo
        _xml = Utilerias.AccesoDisco.LeerArchivoXML(fileXML)

        If cAmbiente = "PRUEBAS" Then
            _isTest = True
            _urlComercioDigital = "pruebas.comercio-digital.mx"
        Else
            _isTest = False
            _urlComercioDigital = "ws.comercio-digital.mx"

        End If

        Dim xml_tim As String = ws_rest40(_urlComercioDigital, "timbre4", user, pass, _xml, "", "", 0, _isTest)

        Dim response As Array
        xml_tim = xml_tim.Trim

        If (InStr(xml_tim, "Error") > 0 AndAlso Not xml_tim.StartsWith("<")) OrElse xml_tim.Length < 10 OrElse xml_tim.Substring(1, 5) = "Error" OrElse xml_tim.Substring(5, 5) = "Error" OrElse xml_tim.Substring(0, 3) = "ERR" Then
            iRegistrosError = iRegistrosError + 1
            Utilerias.AccesoDisco.GuardarArchivoTexto(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG", xml_tim)
            Kill(_pathArchentrsa & _nombreArchivo)

        Else
            IO.File.WriteAllText(pathFile & "\CFDIS\" & _nombreArchivo, xml_tim)
            Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(pathFile & "\CFDIS\" & _nombreArchivo), pathFile & "\CFDIS\" & _nombreArchivo.Substring(0, _nombreArchivo.Length - 3) & "BMP")

            If System.IO.File.Exists(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG") Then
                Kill(pathFile & "\CFDIS\" & _nombreCortoArchivo & ".LOG")
            End If

            Kill(_pathArchentrsa & _nombreArchivo)

            iRegistrosCorrectos = iRegistrosCorrectos + 1
        End If

        response = New Integer() {iRegistrosCorrectos, iRegistrosError}
        Return response

    End Function
    ''' <summary>
    ''' Inserts a stamp fragment into a CFDI document. The fragment goes before the existing
    ''' &lt;/cfdi:Complemento&gt;, or into a new Complemento just before &lt;/cfdi:Comprobante&gt;.
    ''' Returns "" when the needed closing tag is absent and "@@@" plus the exception text on an
    ''' exception.
    ''' </summary>
    Public Shared Function add_timbre(xml1 As String, tim_xml As String) As String
        Try
            If xml1.Contains("<tfd:TimbreFiscalDigital") = True Then
                Return xml1
            End If

            ' Both spellings of an empty Complemento are removed so the document falls through to
            ' the branch that builds a new one holding the stamp.
            If xml1.Contains("<cfdi:Complemento/>") = True Then
                xml1 = xml1.Replace("<cfdi:Complemento/>", "")
            End If
            If xml1.Contains("<cfdi:Complemento />") = True Then
                xml1 = xml1.Replace("<cfdi:Complemento />", "")
            End If

            If xml1.Contains("<cfdi:Complemento>") = True Then
                Dim inicio As Integer
                inicio = xml1.IndexOf("</cfdi:Complemento>")
                If inicio < 0 Then
                    Return ""
                End If

                ' Example: "...<cfdi:Complemento><a/></cfdi:Complemento></cfdi:Comprobante>"
                ' becomes "...<cfdi:Complemento><a/>", a line feed, the stamp, a line feed, then
                ' "</cfdi:Complemento></cfdi:Comprobante>", keeping the other complements.
                Dim res As String = xml1.Substring(0, inicio) + vbLf + tim_xml + vbLf + xml1.Substring(inicio)
                Return res
            End If


            Dim new_comp As String
            new_comp = "<cfdi:Complemento>" + tim_xml + "</cfdi:Complemento>"
            Dim inicio2 As Integer
            ' With no Complemento left, a new one wrapping the stamp is placed just before the
            ' closing root tag.
            inicio2 = xml1.IndexOf("</cfdi:Comprobante>")
            If inicio2 < 0 Then
                Return ""
            End If

            Dim res2 As String = xml1.Substring(0, inicio2) + vbLf + new_comp + vbLf + xml1.Substring(inicio2)
            Return res2
        Catch err As Exception
            Return "@@@" + err.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Posts the XML to timbrarV5.aspx with the credentials in request headers. It returns the body
    ''' when it starts with "&lt;" after one leading space is dropped. Otherwise it returns "Error "
    ''' plus the errMsg header for an empty body, the body for a non-OK status or non-XML text, or
    ''' "ERR-TXM  " plus URL and exception text on any exception.
    ''' </summary>
    Public Shared Function ws_rest3_3(ByVal host As String, ByVal serv As String, ByVal rfc As String, ByVal pwd As String, ByVal xml1 As String, ByRef xml_tim As String, ByRef cadena As String, ByRef saldo As Integer, ByVal es_prueba As Boolean) As String
        xml_tim = ""
        cadena = ""
        saldo = 0

        Dim req As Net.HttpWebRequest = Nothing
        Dim res As Net.HttpWebResponse = Nothing
        Dim str_isaldo As String = ""
        Dim str_error As String = ""

        ' The user is URL-encoded and then upper-cased, so escapes come out upper-case too: "ab&c"
        ' becomes "ab%26c" and then "AB%26C"; the password is only encoded.
        rfc = Web.HttpUtility.UrlEncode(rfc).ToUpper
        pwd = Web.HttpUtility.UrlEncode(pwd)


        Dim strurl As String = Direccion("https://" & host & "/" & serv & "/timbrarV5.aspx", My.MySettings.Default.ComercioDigital)
        Dim status As Net.HttpStatusCode
        Try
            Dim encoding As New System.Text.UTF8Encoding
            Dim bytes As Byte() = encoding.GetBytes(xml1)

            req = CType(Net.WebRequest.Create(strurl), Net.HttpWebRequest)
            req.Method = "POST"
            req.ContentType = "text/xml"
            ' Timeout is in milliseconds, so 90000 allows up to 90 seconds before GetRequestStream
            ' or GetResponse throws into the Catch below.
            req.Timeout = 90000

            ' ContentLength is the UTF-8 byte count, not the character count: "ñ" is one character
            ' but two bytes.
            req.ContentLength = bytes.Length

            req.Headers.Add("usrws", rfc)
            req.Headers.Add("pwdws", pwd)
            req.Headers.Add("tipo", "XML")

            Dim datastream As IO.Stream = req.GetRequestStream()
            datastream.Write(bytes, 0, bytes.Length)
            datastream.Close()

            res = CType(req.GetResponse(), Net.HttpWebResponse)
            str_error = res.GetResponseHeader("errMsg")
            cadena = res.GetResponseHeader("cadena")
            str_isaldo = res.GetResponseHeader("saldo")
            If str_isaldo <> "" Then
                ' The saldo header may hold a decimal; CInt rounds it to the nearest integer, e.g.
                ' "125.7" gives 126.
                saldo = CInt(Convert.ToDouble(str_isaldo))
            Else
                saldo = 0
            End If

            status = res.StatusCode
            Dim dt_received As New System.IO.StreamReader(res.GetResponseStream)
            xml_tim = dt_received.ReadToEnd
            dt_received.Close()

            If xml_tim = "" Then
                Return "Error " & str_error
            End If

            ' GetResponse throws a WebException for error statuses, so this covers other non-OK
            ' codes; the body is returned as the message and the xml output is cleared.
            If status <> Net.HttpStatusCode.OK Then
                str_isaldo = xml_tim
                xml_tim = ""
                Return str_isaldo
            End If


            If xml_tim(0) = " " Then
                xml_tim = xml_tim.Substring(1)
            End If

            If xml_tim(0) <> "<" Then
                str_isaldo = xml_tim
                xml_tim = ""
                ' A message prefixed "@@" loses the prefix, e.g. "@@Usuario invalido" returns
                ' "Usuario invalido"; text of two characters or fewer is returned as is.
                If str_isaldo.Length > 2 Then
                    If str_isaldo(0) = "@" And str_isaldo(1) = "@" Then
                        str_isaldo = str_isaldo.Substring(2)
                    End If
                End If
                Return str_isaldo
            End If
        Catch ex As Exception
            Console.WriteLine("Error CFDI TXM " & strurl & "   err=" & ex.ToString & vbLf & vbLf)
            ' Any exception, including timeouts and error statuses, becomes returned text starting
            ' with "ERR-TXM", which the Timbrar methods test for.
            Return "ERR-TXM  " & strurl & vbLf & ex.ToString
        Finally
            If res IsNot Nothing Then
                res.Close()
            End If
        End Try
        Return xml_tim
    End Function
    ''' <summary>
    ''' Variant of ws_rest3_3 for the timbrarV5 path: it forces TLS 1.2, sends the body as
    ''' text/plain with a zip=NO header, and reads cadena, saldo and the body only when the status
    ''' is OK.
    ''' </summary>
    Public Shared Function ws_rest40(ByVal host As String, ByVal serv As String, ByVal rfc As String, ByVal pwd As String, ByVal xml1 As String, ByRef xml_tim As String, ByRef cadena As String, ByRef saldo As Integer, ByVal es_prueba As Boolean) As String
        xml_tim = ""
        cadena = ""
        saldo = 0

        Dim req As Net.HttpWebRequest = Nothing
        Dim res As Net.HttpWebResponse = Nothing
        Dim str_isaldo As String = ""
        Dim str_error As String = ""

        rfc = Web.HttpUtility.UrlEncode(rfc).ToUpper
        pwd = Web.HttpUtility.UrlEncode(pwd)

        Dim status As Net.HttpStatusCode


        Dim strurl As String = Direccion("https://" & host & "/" & serv & "/timbrarV5", My.MySettings.Default.ComercioDigital)
        Try
            ' SecurityProtocol is process-wide, so after this call other requests in the process,
            ' ws_rest and ws_rest3_3 included, also use TLS 1.2.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            Dim encoding As New System.Text.UTF8Encoding
            Dim bytes As Byte() = encoding.GetBytes(xml1)

            req = CType(Net.WebRequest.Create(strurl), Net.HttpWebRequest)
            req.Method = "POST"

            req.Headers.Add("usrws", rfc)
            req.Headers.Add("pwdws", pwd)
            req.Headers.Add("tipo", "XML")


            req.Host = req.RequestUri.Authority
            req.ContentLength = bytes.Length
            req.Headers.Add("zip", "NO")

            req.ContentType = "text/plain"
            req.Timeout = 90000
            Dim datastream As IO.Stream = req.GetRequestStream()
            datastream.Write(bytes, 0, bytes.Length)
            datastream.Close()

            res = CType(req.GetResponse(), Net.HttpWebResponse)

            Dim cod_error As String = res.GetResponseHeader("codigo")
            str_error = res.GetResponseHeader("errMsg")

            status = res.StatusCode

            ' For a non-OK status the body is never read, so xml_tim stays empty and the next
            ' check returns "Error " with the errMsg header rather than the body.
            If status = Net.HttpStatusCode.OK Then
                cadena = res.GetResponseHeader("cadena")
                str_isaldo = res.GetResponseHeader("saldo")


                If str_isaldo <> "" Then
                    saldo = CInt(Convert.ToDouble(str_isaldo))
                Else
                    saldo = 0
                End If

                Dim dt_received As New System.IO.StreamReader(res.GetResponseStream)

                xml_tim = dt_received.ReadToEnd
                dt_received.Close()
            End If

            If xml_tim = "" Then
                Return "Error " & str_error
            End If

            If status <> Net.HttpStatusCode.OK Then
                str_isaldo = xml_tim
                xml_tim = ""
                Return str_isaldo
            End If


            If xml_tim(0) = " " Then
                xml_tim = xml_tim.Substring(1)
            End If

            If xml_tim(0) <> "<" Then
                str_isaldo = xml_tim
                xml_tim = ""
                If str_isaldo.Length > 2 Then
                    If str_isaldo(0) = "@" And str_isaldo(1) = "@" Then
                        str_isaldo = str_isaldo.Substring(2)
                    End If
                End If
                Return str_isaldo
            End If
        Catch ex As Exception
            Console.WriteLine("Error CFDI TXM " & strurl & "   err=" & ex.ToString & vbLf & vbLf)
            Return "ERR-TXM  " & strurl & vbLf & ex.ToString
        Finally
            If res IsNot Nothing Then
                res.Close()
            End If
        End Try
        Return xml_tim
    End Function

    ''' <summary>
    ''' Credentials travel in the query string of timbrar.aspx; return values follow ws_rest3_3,
    ''' except that an empty body gives a fixed error text.
    ''' </summary>
    Public Shared Function ws_rest(ByVal host As String, ByVal serv As String, ByVal rfc As String, ByVal pwd As String, ByVal xml1 As String, ByRef xml_tim As String, ByRef cadena As String, ByRef saldo As Integer, ByVal es_prueba As Boolean) As String
        xml_tim = ""
        cadena = ""
        saldo = 0

        Dim req As Net.HttpWebRequest = Nothing
        Dim res As Net.HttpWebResponse = Nothing
        Dim str_isaldo As String = ""

        rfc = Web.HttpUtility.UrlEncode(rfc).ToUpper
        pwd = Web.HttpUtility.UrlEncode(pwd)


        Dim strurl As String = Direccion("https://" & host & "/" & serv & "/timbrar.aspx?rfc=" & rfc & "&pwd=" & pwd, My.MySettings.Default.ComercioDigital)
        Dim strurlLog As String = Direccion("https://" & host & "/" & serv & "/timbrar.aspx?rfc=" & rfc, My.MySettings.Default.ComercioDigital)
        ' The test marker is added only to the URL actually requested, not to the password-free
        ' URL used in messages.
        If es_prueba Then
            strurl = strurl & "&tipo=PRUEBA"
        End If
        Dim status As Net.HttpStatusCode

        Try
            Dim encoding As New System.Text.UTF8Encoding
            Dim bytes As Byte() = encoding.GetBytes(xml1)

            req = CType(Net.WebRequest.Create(strurl), Net.HttpWebRequest)
            req.Method = "POST"
            req.ContentType = "text/xml"
            req.Timeout = 90000

            req.ContentLength = bytes.Length

            Dim datastream As IO.Stream = req.GetRequestStream()
            datastream.Write(bytes, 0, bytes.Length)
            datastream.Close()

            res = CType(req.GetResponse(), Net.HttpWebResponse)
            cadena = res.GetResponseHeader("cadena")
            str_isaldo = res.GetResponseHeader("saldo")
            If str_isaldo <> "" Then
                saldo = CInt(Convert.ToDouble(str_isaldo))
            Else
                saldo = 0
            End If
            status = res.StatusCode
            Dim dt_received As New System.IO.StreamReader(res.GetResponseStream)
            xml_tim = dt_received.ReadToEnd
            dt_received.Close()

            If xml_tim = "" Then
                Return "Error Timbre viene vacio"
            End If

            If status <> Net.HttpStatusCode.OK Then
                str_isaldo = xml_tim
                xml_tim = ""
                Return str_isaldo
            End If


            If xml_tim(0) = " " Then
                xml_tim = xml_tim.Substring(1)
            End If

            If xml_tim(0) <> "<" Then
                str_isaldo = xml_tim
                xml_tim = ""
                If str_isaldo.Length > 2 Then
                    If str_isaldo(0) = "@" And str_isaldo(1) = "@" Then
                        str_isaldo = str_isaldo.Substring(2)
                    End If
                End If
                Return str_isaldo
            End If
        Catch ex As Exception
            Console.WriteLine("Error CFDI TXM " & strurlLog & "   err=" & ex.ToString & vbLf & vbLf)
            Return "ERR-TXM  " & strurlLog & vbLf & ex.ToString
        Finally
            If res IsNot Nothing Then
                res.Close()
            End If
        End Try
        Return xml_tim
    End Function
End Class
