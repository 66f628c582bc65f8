' Sends CFDI XML files from an XML folder under a base path to a remote stamping or cancellation
' web service, and writes the results into a sibling CFDIS folder. Each public shared function
' handles one file. It derives output names from the input file name, reads the XML, and picks a
' test or production endpoint from the environment string. It then posts the request and, on
' success, writes the returned XML and passes it to AccesoDisco helpers for the QR image and
' related outputs. Failures go to a .LOG file beside the output, and every function returns a
' two-element array of success and error counts for that file.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

''' <summary>
''' The class holds only shared members plus two nested classes for JSON replies, so no instance is
''' needed.
''' </summary>
Public Class Diversa2
    ''' <summary>
    ''' Posts the raw XML text as the request body, with credentials in headers, and treats the
    ''' whole response body as the stamped XML. Returns {1,0} on success and {0,1} when the request
    ''' raises WebException. Any other exception propagates to the caller and leaves the input file
    ''' in place.
    ''' </summary>
    Public Shared Function Timbrar(ByVal cPath As String, ByVal cFile As String, ByVal cidCliente As String, ByVal cToken As String, ByVal cAmbiente As String) As Array
        Dim cXml As String

        Dim cCodigo As String

        Dim cPathCfdis As String
        Dim cPathXML As String

        Dim nTotalOk As Integer = 0
        Dim nTotalErr As Integer = 0

        Dim URL, cFileSinPath As String
        ' cPath is expected without a trailing backslash, because both folders are built by
        ' appending to it.
        cPathCfdis = cPath & "\CFDIS\"
        cPathXML = cPath & "\XML\"

        ' Example: cPath "C:\N" and cFile "C:\N\XML\E01.XML" give "E01.XML" here and "E01" on the
        ' next line. The Replace of ".XML" is case-sensitive, so a lower-case extension stays in
        ' the base name.
        cFileSinPath = Convert.ToString(cFile.Replace(cPath & "\XML\", "")).Trim()
        Dim cFileXML_NOEXT As String = Convert.ToString(cFileSinPath.Replace(".XML", "")).Trim()

        'Leer Archivo XML elabado en Tryton
        cXml = Utilerias.AccesoDisco.LeerArchivoXML(cPathXML & cFileSinPath)

        ' This is an exact, case-sensitive match. Any other value, including "pruebas", selects
        ' the production endpoint.
        If cAmbiente = "PRUEBAS" Then
            URL = "https://demonomina.conectorfiscal.mx/api/v2/stamp/complete"
        Else
            URL = "https://nomina.conectorfiscal.mx/api/v2/stamp/complete"
        End If

        Try
            Dim client As WebClient = New WebClient()

            client.Headers.Add("x-auth-token", cToken.Trim)
            client.Headers.Add("x-client-id", cidCliente)
            client.Headers.Add("Content-Type", "text/plain")
            client.Headers.Add("charset", "utf-8")

            client.Encoding = Encoding.GetEncoding("UTF-8")
            ' The endpoint is passed through Direccion with an application setting before posting.
            ' UploadString throws WebException on a failing status, which sends control to the
            ' Catch.
            cCodigo = client.UploadString(Direccion(URL, My.MySettings.Default.Diverza), "POST", cXml)

            ' The output keeps the input file name, for example CFDIS\E01.XML.
            File.WriteAllText(cPathCfdis & cFileSinPath, cCodigo)
            ' The BMP name drops the last three characters of the file name and appends BMP, so
            ' "E01.XML" becomes "E01.BMP". This relies on a three-letter extension.
            Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(cPathCfdis & cFileSinPath), cPathCfdis & cFileSinPath.Substring(0, cFileSinPath.Length - 3) & "BMP")
            Utilerias.AccesoDisco.GeneradorCadenasOrginal(cPathCfdis & cFileSinPath)
            ' Logs left by earlier attempts are removed under both the base-name and full-name
            ' patterns, so a successful run leaves no old error file behind.
            If File.Exists(cPathCfdis & cFileXML_NOEXT & ".LOG") Then Kill(cPathCfdis & cFileXML_NOEXT & ".LOG")
            If File.Exists(cPathCfdis & cFileXML_NOEXT & ".XML.LOG") Then Kill(cPathCfdis & cFileXML_NOEXT & ".XML.LOG")

            nTotalOk = nTotalOk + 1
        Catch eeq As WebException
            Dim errorRespons As HttpWebResponse = eeq.Response
            ' The log holds the exception text plus the HTTP status description when a response
            ' came back. The response body itself is not read.
            File.WriteAllText(cPathCfdis & cFileXML_NOEXT & ".LOG", eeq.ToString + If(errorRespons Is Nothing, "", errorRespons.StatusDescription))
            nTotalErr = nTotalErr + 1
        End Try

        ' This runs after both a success and a caught WebException, so the input XML is deleted
        ' either way. Only an exception of another type skips it.
        Kill(cPathXML & cFileSinPath)
        Timbrar = {nTotalOk, nTotalErr}
    End Function


    ''' <summary>
    ''' Wraps the XML as Base64 inside a JSON request, posts it, then scans the JSON reply line by
    ''' line for a "content" entry that holds the stamped XML in Base64. A reply containing "Error"
    ''' is logged in full with the token masked; otherwise a QR image is built from the saved XML.
    ''' Any exception is logged and counted, and in that case the input file is kept because both
    ''' deletes sit inside the Try.
    ''' </summary>
    Public Shared Function Timbrar3_3(ByVal cPath As String, ByVal cFile As String, ByVal cidCliente As String, ByVal cToken As String, ByVal cAmbiente As String, ByVal Certificado As String, ByVal RFC As String) As Array
        Dim nTotalOk As Integer = 0
        Dim nTotalErr As Integer = 0

        ' Unlike Timbrar, the extension is stripped here, so every output is built from the base
        ' name: E01 gives CFDIS\E01.LOG, .TMP, .XML and .BMP.
        Dim cFileSinPath As String = cFile.Replace(cPath & "\XML\", "").Trim()
        cFileSinPath = Convert.ToString(cFileSinPath.Replace(".XML", "")).Trim()

        Dim cFileLog As String = cPath & "\CFDIS\" & cFileSinPath & ".LOG"
        Dim cFileTemp As String = cPath & "\CFDIS\" & cFileSinPath & ".TMP"
        Dim cFileXML As String = cPath & "\CFDIS\" & cFileSinPath & ".XML"
        Dim cFileQR As String = cPath & "\CFDIS\" & cFileSinPath & ".BMP"

        ' Clearing the previous log and temp file means any log present after the run belongs to
        ' this attempt.
        If File.Exists(cFileLog) Then Kill(cFileLog)
        If File.Exists(cFileTemp) Then Kill(cFileTemp)

        Dim cXmlCadena As String = Utilerias.AccesoDisco.LeerArchivoXML(cFile)
        ' The XML is UTF-8 encoded and then Base64 encoded, so it travels as one JSON string value
        ' with nothing to escape.
        Dim xmlBytes As Byte() = Encoding.UTF8.GetBytes(cXmlCadena)
        Dim cXmlBase64 As String = Convert.ToBase64String(xmlBytes)

        Dim URL As String
        If cAmbiente = "PRUEBAS" Then
            URL = "https://serviciosdemo.diverza.com/api/v1/documents/stamp"
        Else
            URL = "https://servicios.diverza.com/api/v1/documents/stamp"
        End If

        ' The JSON is built by concatenation from three parts: credentials (id and token), the
        ' issuer RFC, and the document. The document part carries the certificate number, output
        ' options, the CFDI 3.3 payroll type and the Base64 content.
        Dim cDataPost As String = "{ ""credentials"": {""id"": """ & cidCliente & """, ""token"": """ & cToken & """ }," & _
                """issuer"": {""rfc"": """ & RFC & """}," & _
                 """document"": {""certificate-number"": """ & Certificado & """, ""section"": ""all"",""format"": ""xml"",""template"": ""letter""," & _
                 """type"": ""application/vnd.diverza.cfdi_3.3_complemento_nomina+xml"",""content"":""" & cXmlBase64 & """ } }"

        Try
            Dim postData As String = cDataPost
            Dim cookieJar As New System.Net.CookieContainer()
            Dim byteData() As Byte
            Dim postReq As HttpWebRequest
            Dim postreqstream As IO.Stream
            Dim postresponse As HttpWebResponse
            Dim postreqreader As IO.StreamReader

            Dim utfEncoding As New UTF8Encoding

            byteData = utfEncoding.GetBytes(postData)

            ' HttpWebRequest needs ContentLength set before GetRequestStream, and the stream
            ' closed before GetResponse, to send the body.
            postReq = CType(WebRequest.Create(Direccion(URL, My.MySettings.Default.Diverza)), HttpWebRequest)
            postReq.Method = "POST"
            postReq.KeepAlive = True
            postReq.CookieContainer = cookieJar
            postReq.ContentType = "application/json"
            postReq.ContentLength = byteData.Length

            postreqstream = postReq.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()

            ' A non-success status throws WebException here, which the outer Catch handles. The
            ' body of an error reply is therefore not parsed in this method.
            postresponse = CType(postReq.GetResponse(), HttpWebResponse)
            cookieJar.Add(postresponse.Cookies)
            postreqreader = New IO.StreamReader(postresponse.GetResponseStream())

            Dim thepage As String = postreqreader.ReadToEnd
            postreqreader.Close()
            postresponse.Close()
            ' The reply is saved to the .TMP file and read back line by line, so the parsing below
            ' depends on the service putting "content" on a line of its own.
            File.WriteAllText(cFileTemp, thepage)
            Dim sr As StreamReader = File.OpenText(cFileTemp)
            Dim s As String = ""

            Dim pos As Integer
            Dim lineaSinCierre As String
            Dim cXMLBase64XML As String

            Dim XMLBase64() As Byte

            Dim nError As Integer
            Try
                While Not sr.EndOfStream
                    s = sr.ReadLine()
                    If s.Length > 0 Then
                        s = s.Trim
                        ' InStr is 1-based and returns 0 when the text is absent. nError sums
                        ' positions, so only whether it is above zero matters.
                        pos = InStr(s.Trim, """content"":", CompareMethod.Binary)
                        nError = nError + InStr(s.Trim, """Error""", CompareMethod.Binary)
                        If pos > 0 Then
                            ' This strips the closing characters: the last two (quote and brace)
                            ' when the line ends with a brace, otherwise one. Example: "content":
                            ' "QUJD" loses its final quote; once spaces are removed, taking
                            ' "content":"QUJD from position 12 yields QUJD.
                            If Mid(s.Trim, Len(s.Trim), 1) = "}" Then
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 2)
                            Else
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 1)
                            End If

                            ' Starting at pos drops anything before the key on the same line. The
                            ' length argument only needs to be large enough to reach the end.
                            cXMLBase64XML = Mid(lineaSinCierre, pos, Len(s.Trim))
                            cXMLBase64XML = Replace(cXMLBase64XML, " ", "")
                            cXMLBase64XML = Mid(cXMLBase64XML, 12, cXMLBase64XML.Length)
                            ' A malformed Base64 value throws FormatException here, which the
                            ' outer Catch logs as an error.
                            XMLBase64 = Convert.FromBase64String(cXMLBase64XML)
                            File.WriteAllText(cFileXML, Encoding.UTF8.GetString(XMLBase64))
                            ' Each "content" line overwrites cFileXML and adds one, so a reply
                            ' with two such lines yields a success count of 2.
                            nTotalOk = nTotalOk + 1
                        End If
                    End If
                End While
            Finally
                sr.Close()
            End Try
            ' The error check runs after the scan, so a reply with both content and "Error" counts
            ' once in each total.
            If nError > 0 Then
                ' The log keeps the raw reply and the request with the token masked. The request
                ' still carries the Base64 XML.
                File.WriteAllText(cFileLog, thepage & vbCrLf & vbCrLf & OcultarToken(cDataPost, cToken))
                nTotalErr = nTotalErr + 1
            Else
                ' Timbre fiscal
                Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(cFileXML), cFileQR)
            End If

            ' The temp file and the input are removed on both the error branch and the QR branch.
            Kill(cFileTemp)
            Kill(cFile)

        Catch ex As Exception
            ' Aqui va el error del try
            File.WriteAllText(cFileLog, ex.ToString & vbCrLf & vbCrLf & OcultarToken(cDataPost, cToken))
            nTotalErr = nTotalErr + 1
        End Try

        Timbrar3_3 = {nTotalOk, nTotalErr}
    End Function


    ''' <summary>
    ''' Same flow as Timbrar3_3 but for CFDI 4.0 payroll, with three differences. It selects TLS
    ''' 1.2, swaps in fixed test credentials in the test environment, and reads an error status as a
    ''' reply rather than letting it throw. A reply with "sat_error_message" is deserialized into
    ''' DiversaResult, and its message and details are logged.
    ''' </summary>
    Public Shared Function Timbrar40(ByVal cPath As String, ByVal cFile As String, ByVal cidCliente As String, ByVal cToken As String, ByVal cAmbiente As String, ByVal Certificado As String, ByVal RFC As String) As Array
        Dim nTotalOk As Integer = 0
        Dim nTotalErr As Integer = 0

        Dim cFileSinPath As String

        cFileSinPath = cFile.Replace(cPath & "\XML\", "").Trim()
        cFileSinPath = Convert.ToString(cFileSinPath.Replace(".XML", "")).Trim()

        Dim cFileLog As String = cPath & "\CFDIS\" & cFileSinPath & ".LOG"
        Dim cFileTemp As String = cPath & "\CFDIS\" & cFileSinPath & ".TMP"
        Dim cFileXML As String = cPath & "\CFDIS\" & cFileSinPath & ".XML"

        Dim cFileQR As String = cPath & "\CFDIS\" & cFileSinPath & ".BMP"
        If File.Exists(cFileLog) Then Kill(cFileLog)
        If File.Exists(cFileTemp) Then Kill(cFileTemp)

        Dim cXmlCadena As String = Utilerias.AccesoDisco.LeerArchivoXML(cFile)
        Dim xmlBytes As Byte() = Encoding.UTF8.GetBytes(cXmlCadena)
        Dim cXmlBase64 As String = Convert.ToBase64String(xmlBytes)

        ' Each assignment replaces the previous one, so only Tls12 stays in effect. The setting is
        ' process-wide and also applies to later requests made by other methods.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim URL As String
        'Aqui se puede poner el valor de BDD sin editar el PAC, cada BDD que se conecte tendrá un diferente PAC
        If cAmbiente = "PRUEBAS" Then
            URL = "https://serviciosdemo.diverza.com/api/v2/documents/stamp"
            ' For test runs the caller's id, certificate and token are overwritten. The RFC still
            ' comes from the caller.
            cidCliente = "ID_CLIENTE_PRUEBAS"
            Certificado = "30001000000400002495"
            ' OcultarToken later masks this replaced value, because it reads cToken.
            cToken = "TOKEN_PRUEBAS"
        Else
            URL = "https://servicios.diverza.com/api/v2/documents/stamp"

        End If

        ' Compared with the 3.3 body, this adds a receiver with one email entry, and the type
        ' names CFDI 4.0.
        Dim cDataPost As String = "{ ""credentials"": {""id"": """ & cidCliente & """, ""token"": """ & cToken & """ }," & _
                """issuer"": {""rfc"": """ & RFC & """},""receiver"": {""emails"":[{""email"": """",""format"": ""xml+pdf"",""template"": ""letter""}]}," & _
                 """document"": {""certificate-number"": """ & Certificado & """, ""section"": ""all"",""format"": ""xml"",""template"": ""letter""," & _
                 """type"": ""application/vnd.diverza.cfdi_4.0_complemento_nomina+xml"",""content"":""" & cXmlBase64 & """ } }"

        Try
            Dim postData As String = cDataPost
            Dim cookieJar As New System.Net.CookieContainer()
            Dim byteData() As Byte
            Dim postReq As HttpWebRequest
            Dim postreqstream As IO.Stream
            Dim postresponse As HttpWebResponse
            Dim postreqreader As IO.StreamReader

            Dim utfEncoding As New UTF8Encoding

            byteData = utfEncoding.GetBytes(postData)

            postReq = CType(WebRequest.Create(Direccion(URL, My.MySettings.Default.Diverza)), HttpWebRequest)
            postReq.Method = "POST"
            postReq.KeepAlive = True
            postReq.CookieContainer = cookieJar
            postReq.ContentType = "application/json"
            postReq.ContentLength = byteData.Length

            postreqstream = postReq.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()
            Try
                ' Catching here lets a 4xx or 5xx reply flow into the same parsing as a success,
                ' so service errors reach the "Error" and "sat_error_message" checks. If the
                ' exception carries no response, the next line raises NullReferenceException,
                ' which the outer Catch logs.
                postresponse = CType(postReq.GetResponse(), HttpWebResponse)
            Catch ex As WebException
                postresponse = CType(ex.Response, HttpWebResponse)
            End Try

            cookieJar.Add(postresponse.Cookies)
            postreqreader = New IO.StreamReader(postresponse.GetResponseStream())

            Dim thepage As String = postreqreader.ReadToEnd
            postreqreader.Close()
            postresponse.Close()
            File.WriteAllText(cFileTemp, thepage)
            Dim sr As StreamReader = File.OpenText(cFileTemp)
            Dim s As String = ""

            Dim pos As Integer
            Dim lineaSinCierre As String
            Dim cXMLBase64XML As String

            Dim XMLBase64() As Byte

            Dim nError As Integer
            Dim nError2 As Integer
            Try
                While Not sr.EndOfStream
                    s = sr.ReadLine()
                    If s.Length > 0 Then
                        s = s.Trim
                        pos = InStr(s.Trim, """content"":", CompareMethod.Binary)
                        nError = nError + InStr(s.Trim, """Error""", CompareMethod.Binary)
                        ' This second marker is counted separately, so a rejection reported under
                        ' this key without "Error" is logged from the parsed JSON.
                        nError2 = nError2 + InStr(s.Trim, """sat_error_message""", CompareMethod.Binary)
                        If pos > 0 Then
                            If Mid(s.Trim, Len(s.Trim), 1) = "}" Then
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 2)
                            Else
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 1)
                            End If

                            cXMLBase64XML = Mid(lineaSinCierre, pos, Len(s.Trim))
                            cXMLBase64XML = Replace(cXMLBase64XML, " ", "")
                            cXMLBase64XML = Mid(cXMLBase64XML, 12, cXMLBase64XML.Length)
                            XMLBase64 = Convert.FromBase64String(cXMLBase64XML)
                            File.WriteAllText(cFileXML, Encoding.UTF8.GetString(XMLBase64))
                            nTotalOk = nTotalOk + 1
                        End If
                    End If
                End While
            Finally
                sr.Close()
            End Try
            ' The order matters. An "Error" reply is logged raw and never deserialized; the parsed
            ' path runs only when sat_error_message appears without "Error".
            If nError > 0 Then
                File.WriteAllText(cFileLog, thepage & vbCrLf & vbCrLf & OcultarToken(cDataPost, cToken))
                nTotalErr = nTotalErr + 1
            ElseIf nError2 > 0 Then
                ' Only stage, message and error_details are read, and other keys are ignored.
                ' errores is declared Object, so the member access below is resolved at run time.
                ' error_details may be text or an object, which is written as its JSON text.
                Dim errores As Object = JsonConvert.DeserializeObject(Of DiversaResult)(thepage)
                Dim ErrTexto As String = errores.message & vbCrLf + Convert.ToString(errores.error_details)
                File.WriteAllText(cFileLog, ErrTexto & vbCrLf & vbCrLf & OcultarToken(cDataPost, cToken))
                nTotalErr = nTotalErr + 1
            Else
                ' Timbre fiscal
                Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(cFileXML), cFileQR)
            End If

            Kill(cFileTemp)
            Kill(cFile)
        Catch ex As Exception
            ' Aqui va el error del try
            File.WriteAllText(cFileLog, ex.Message & vbCrLf & vbCrLf & "Petición: " & vbCrLf & OcultarToken(cDataPost, cToken))
            nTotalErr = nTotalErr + 1
        End Try

        Timbrar40 = {nTotalOk, nTotalErr}
    End Function

    ''' <summary>
    ''' Sends the same request as Timbrar40 but leaves the TLS setting as it is, and handles errors
    ''' differently. An error status throws, and the outer Catch handles only WebException: it shows
    ''' the reply body in a message box and logs the message with the masked request. Other
    ''' exceptions, such as a Base64 FormatException, propagate to the caller.
    ''' </summary>
    Public Shared Function Timbrar402(ByVal cPath As String, ByVal cFile As String, ByVal cidCliente As String, ByVal cToken As String, ByVal cAmbiente As String, ByVal Certificado As String, ByVal RFC As String) As Array
        Dim nTotalOk As Integer = 0
        Dim nTotalErr As Integer = 0

        Dim cFileSinPath As String

        cFileSinPath = cFile.Replace(cPath & "\XML\", "").Trim()
        cFileSinPath = Convert.ToString(cFileSinPath.Replace(".XML", "")).Trim()

        Dim cFileLog As String = cPath & "\CFDIS\" & cFileSinPath & ".LOG"
        Dim cFileTemp As String = cPath & "\CFDIS\" & cFileSinPath & ".TMP"
        Dim cFileXML As String = cPath & "\CFDIS\" & cFileSinPath & ".XML"

        Dim cFileQR As String = cPath & "\CFDIS\" & cFileSinPath & ".BMP"
        If File.Exists(cFileLog) Then Kill(cFileLog)
        If File.Exists(cFileTemp) Then Kill(cFileTemp)

        Dim cXmlCadena As String = Utilerias.AccesoDisco.LeerArchivoXML(cFile)
        Dim xmlBytes As Byte() = Encoding.UTF8.GetBytes(cXmlCadena)
        Dim cXmlBase64 As String = Convert.ToBase64String(xmlBytes)

        Dim URL As String
        'Aqui se puede poner el valor de BDD sin editar el PAC, cada BDD que se conecte tendrá un diferente PAC
        If cAmbiente = "PRUEBAS" Then
            URL = "https://serviciosdemo.diverza.com/api/v2/documents/stamp"
            cidCliente = "ID_CLIENTE_PRUEBAS"
            Certificado = "30001000000400002495"
            cToken = "TOKEN_PRUEBAS"
        Else
            URL = "https://servicios.diverza.com/api/v2/documents/stamp"

        End If

        Dim cDataPost As String = "{ ""credentials"": {""id"": """ & cidCliente & """, ""token"": """ & cToken & """ }," & _
                """issuer"": {""rfc"": """ & RFC & """},""receiver"": {""emails"":[{""email"": """",""format"": ""xml+pdf"",""template"": ""letter""}]}," & _
                 """document"": {""certificate-number"": """ & Certificado & """, ""section"": ""all"",""format"": ""xml"",""template"": ""letter""," & _
                 """type"": ""application/vnd.diverza.cfdi_4.0_complemento_nomina+xml"",""content"":""" & cXmlBase64 & """ } }"

        Try
            Dim postData As String = cDataPost
            Dim cookieJar As New System.Net.CookieContainer()
            Dim byteData() As Byte
            Dim postReq As HttpWebRequest
            Dim postreqstream As IO.Stream
            Dim postresponse As HttpWebResponse
            Dim postreqreader As IO.StreamReader

            Dim utfEncoding As New UTF8Encoding

            byteData = utfEncoding.GetBytes(postData)

            postReq = CType(WebRequest.Create(Direccion(URL, My.MySettings.Default.Diverza)), HttpWebRequest)
            postReq.Method = "POST"
            postReq.KeepAlive = True
            postReq.CookieContainer = cookieJar
            postReq.ContentType = "application/json"
            postReq.ContentLength = byteData.Length

            postreqstream = postReq.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()

            ' There is no inner Catch here, so an error status goes straight to the outer
            ' WebException handler.
            postresponse = CType(postReq.GetResponse(), HttpWebResponse)
            cookieJar.Add(postresponse.Cookies)
            postreqreader = New IO.StreamReader(postresponse.GetResponseStream())

            Dim thepage As String = postreqreader.ReadToEnd
            postreqreader.Close()
            postresponse.Close()
            File.WriteAllText(cFileTemp, thepage)
            Dim sr As StreamReader = File.OpenText(cFileTemp)
            Dim s As String = ""

            Dim pos As Integer
            Dim lineaSinCierre As String
            Dim cXMLBase64XML As String

            Dim XMLBase64() As Byte

            Dim nError As Integer
            Try
                While Not sr.EndOfStream
                    s = sr.ReadLine()
                    If s.Length > 0 Then
                        s = s.Trim
                        pos = InStr(s.Trim, """content"":", CompareMethod.Binary)
                        nError = nError + InStr(s.Trim, """Error""", CompareMethod.Binary)

                        If pos > 0 Then
                            If Mid(s.Trim, Len(s.Trim), 1) = "}" Then
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 2)
                            Else
                                lineaSinCierre = Mid(s.Trim, 1, Len(s.Trim) - 1)
                            End If

                            cXMLBase64XML = Mid(lineaSinCierre, pos, Len(s.Trim))
                            cXMLBase64XML = Replace(cXMLBase64XML, " ", "")
                            cXMLBase64XML = Mid(cXMLBase64XML, 12, cXMLBase64XML.Length)
                            XMLBase64 = Convert.FromBase64String(cXMLBase64XML)
                            File.WriteAllText(cFileXML, Encoding.UTF8.GetString(XMLBase64))
                            nTotalOk = nTotalOk + 1
                        End If
                    End If
                End While
            Finally
                sr.Close()
            End Try
            ' Only the "Error" marker is checked, so a reply carrying only sat_error_message goes
            ' to the QR branch.
            If nError > 0 Then
                File.WriteAllText(cFileLog, thepage & vbCrLf & vbCrLf & OcultarToken(cDataPost, cToken))
                nTotalErr = nTotalErr + 1

            Else
                ' Timbre fiscal
                Utilerias.AccesoDisco.GenerarQCV33(Utilerias.AccesoDisco.GeneraDatosQRV33(cFileXML), cFileQR)
            End If

            Kill(cFileTemp)
            Kill(cFile)
        Catch ex2 As WebException
            Dim errorRespons As HttpWebResponse = ex2.Response
            If errorRespons IsNot Nothing Then
                Dim reader As New StreamReader(errorRespons.GetResponseStream())
                Dim responseText = reader.ReadToEnd()
                ' MsgBox blocks until the user closes it, so each failing file pauses the run.
                MsgBox(responseText)
            End If
            ' The log is written after the message box, and the response body shown there is not
            ' included in it.
            File.WriteAllText(cFileLog, ex2.Message & vbCrLf & vbCrLf & "Petición: " & vbCrLf & OcultarToken(cDataPost, cToken))
            nTotalErr = nTotalErr + 1
        End Try


        Timbrar402 = {nTotalOk, nTotalErr}
    End Function

    ''' <summary>
    ''' Same shape as Timbrar but with a cancel endpoint and only the token header. The reply body
    ''' is saved under the input file name in CFDIS and passed to the same QR and original-string
    ''' helpers.
    ''' </summary>
    Public Shared Function Cancelar(ByVal cPath As String, ByVal cFile As String, ByVal cToken As String, ByVal cAmbiente As String) As Array
        Dim cXml As String

        Dim cCodigo As String

        Dim cPathCfdis As String
        Dim cPathXML As String

        Dim nTotalOk As Integer = 0
        Dim nTotalErr As Integer = 0

        Dim URL, cFileSinPath As String
        cPathCfdis = cPath & "\CFDIS\"
        cPathXML = cPath & "\XML\"

        cFileSinPath = Convert.ToString(cFile.Replace(cPath & "\XML\", "")).Trim()
        Dim cFileXML_NOEXT As String = Convert.ToString(cFileSinPath.Replace(".XML", "")).Trim()

        'Leer Archivo XML elabado en Tryton
        cXml = Utilerias.AccesoDisco.LeerArchivoXML(cPathXML & cFileSinPath)

        If cAmbiente = "PRUEBAS" Then
            URL = "http://staging.diverza.com/stamp/cancel"
        Else
            URL = "https://rest.timbrefiscal.mx/stamp/cancel"
        End If

        Try
            Dim client As WebClient = New WebClient()
            client.Headers.Add("x-auth-token", cToken.Trim)
            ' No content type or encoding is set here, so WebClient defaults apply to the posted
            ' XML.
            cCodigo = client.UploadString(Direccion(URL, My.MySettings.Default.Diverza), "POST", cXml)
            File.WriteAllText(cPathCfdis & cFileSinPath, cCodigo)
            Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(cPathCfdis & cFileSinPath), cPathCfdis & cFileSinPath.Substring(0, cFileSinPath.Length - 3) & "BMP")
            Utilerias.AccesoDisco.GeneradorCadenasOrginal(cPathCfdis & cFileSinPath)
            If File.Exists(cPathCfdis & cFileXML_NOEXT & ".LOG") Then Kill(cPathCfdis & cFileXML_NOEXT & ".LOG")
            If File.Exists(cPathCfdis & cFileXML_NOEXT & ".XML.LOG") Then Kill(cPathCfdis & cFileXML_NOEXT & ".XML.LOG")

            nTotalOk = nTotalOk + 1
        Catch eeq As WebException
            Dim errorRespons As HttpWebResponse = eeq.Response
            ' Unlike Timbrar, the status description is not appended to the log.
            File.WriteAllText(cPathCfdis & cFileXML_NOEXT & ".LOG", eeq.ToString)
            nTotalErr = nTotalErr + 1
        End Try

        ' This runs after a success or a WebException alike, so the input file is deleted in both
        ' cases.
        Kill(cPathXML & cFileSinPath)

        Cancelar = {nTotalOk, nTotalErr}
    End Function

    ''' <summary>
    ''' Replaces every occurrence of the token with eight asterisks before a request body goes into
    ''' a log. Returns the text unchanged when either argument is null or empty, which also keeps
    ''' String.Replace from throwing on an empty search value.
    ''' </summary>
    Private Shared Function OcultarToken(ByVal cTexto As String, ByVal cToken As String) As String
        If String.IsNullOrEmpty(cTexto) OrElse String.IsNullOrEmpty(cToken) Then Return cTexto
        Return cTexto.Replace(cToken, "********")
    End Function

    ''' <summary>
    ''' This is the target of the deserialization in Timbrar40, and its property names match the
    ''' reply's JSON keys.
    ''' </summary>
    Public Class DiversaResult
        Public Property stage As String
        Public Property message As String
        Public Property error_details As Object
    End Class

    Public Class ErrDet
        Public Property sat_error_message As Array
    End Class

End Class
