Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.Serialization
Imports ThoughtWorks.QRCode.Codec
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace Utilerias
''' <summary>
''' Shared helpers that read, inspect and rewrite CFDI XML files and related files on disk.
''' Forward-only XmlReader passes pull emitter, receiver, total, certificate and stamp attributes
''' out of a document to build QR payloads, and the 3.3 pass also writes the stamp's pipe-delimited
''' string to a text file. GenerarQC and GenerarQCV33 render a given string as a BMP QR image.
''' Version detection uses uppercase substring search over the raw text rather than parsing. The
''' file helpers write text, reload it through XmlDocument or return raw bytes, and several of them
''' overwrite or delete files as a side effect.
''' </summary>
Public Class AccesoDisco

    ''' <summary>
    ''' Returns a two-element string array, {emitter Rfc, NoCertificado}, read from the capitalised
    ''' attribute names. An element or attribute that is not found leaves an empty string, and a
    ''' later matching element overwrites an earlier one.
    ''' </summary>
    Public Shared Function ExtraeCer(myfile As String) As Array

        Dim Rfc As String = ""
        Dim serie As String = ""
        Dim xmlr As XmlReader = XmlReader.Create(myfile)

        While xmlr.Read()
            If xmlr.IsStartElement() Then
                Select Case xmlr.Name
                    Case "cfdi:Comprobante"
                        serie = xmlr("NoCertificado")
                    Case "cfdi:Emisor"
                        Rfc = xmlr("Rfc")
                End Select
            End If
        End While
        xmlr.Close()
        Dim datos As String() = {Rfc, serie}
        Return datos
    End Function

    Public Shared Function TipoCFDI(archivoXML As String) As String
        Dim registroArchivoXML As String
        Dim ubicacion As Integer

        Dim nom_aux As String = ""

        ' The argument is the XML text itself, not a path. Both the text and each search term are
        ' uppercased, so matching ignores case. For example, "Version=""3.3""" becomes
        ' VERSION="3.3", which matches the uppercased search term.
        registroArchivoXML = UCase(archivoXML)

        Dim buscaVersion As String = "version=""3.2"""
        ubicacion = InStr(1, UCase(registroArchivoXML), UCase(buscaVersion), CompareMethod.Binary)
        If ubicacion > 0 Then
            ' The 1.1 payroll check runs first, and the Len(nom_aux) = 0 test below keeps it from
            ' being overwritten. So a 3.2 document containing only nomina12:Nomina yields "1.2",
            ' and a 3.2 document with neither yields "".
            ubicacion = InStr(1, registroArchivoXML, UCase("nomina:Nomina"), CompareMethod.Binary)
            If ubicacion > 0 Then
                nom_aux = "1.1"
            End If
            ubicacion = InStr(1, registroArchivoXML, UCase("nomina12:Nomina"), CompareMethod.Binary)
            If ubicacion > 0 And Len(nom_aux) = 0 Then
                nom_aux = "1.2"
            End If
        Else
            ' Reached only when no 3.2 marker exists. The result is "3.3" or, if that marker is
            ' absent too, "".
            buscaVersion = "Version=""3.3"""
            ubicacion = InStr(1, registroArchivoXML, UCase(buscaVersion), CompareMethod.Binary)
            If ubicacion > 0 Then
                nom_aux = "3.3"
            End If
        End If

        Return nom_aux

    End Function

    Public Shared Sub GuardarArchivoTexto(rutaAbsoluta As String, contenidoArchivo As String)
        File.WriteAllText(rutaAbsoluta, contenidoArchivo)
    End Sub
    ''' <summary>
    ''' Writes the raw text, then reparses it and saves it back, so the stored file is whatever
    ''' XmlDocument serialises. A string that is not well-formed makes Load throw after the raw text
    ''' is already on disk. With XmlResolver set to Nothing, no external resources are resolved.
    ''' </summary>
    Public Shared Sub GuardarCFDI(rutaAbsoluta As String, contenidoArchivo As String)
        File.WriteAllText(rutaAbsoluta, contenidoArchivo)
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        doc.Load(rutaAbsoluta)
        doc.Save(rutaAbsoluta)
    End Sub

    'Funcion que lee el archivo xml y lo regresa a un string.
    Public Shared Function LeerArchivoXML(archivoXML As String) As String
        Dim completeString As String
        ' StreamReader detects the encoding from a byte order mark and otherwise decodes as UTF-8.
        ' Closing the underlying stream releases the file.
        Dim stream As Stream = File.Open(archivoXML, FileMode.Open)
        Dim read As New StreamReader(stream)
        completeString = read.ReadToEnd()
        stream.Close()
        Return completeString

    End Function

    ''' <summary>
    ''' Uses fixed symbol version 8, error correction level Q and 8 pixels per module. The returned
    ''' image is copied into a Bitmap before saving as BMP. Backslashes in the path are swapped for
    ''' the platform separator.
    ''' </summary>
    Public Shared Sub GenerarQC(stringencode As String, rutaArchivo As String)
        Dim code As QRCodeEncoder = New QRCodeEncoder()
        code.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        code.QRCodeScale = 8
        code.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.Q
        code.QRCodeVersion = 8
        code.QRCodeBackgroundColor = Drawing.Color.White
        code.QRCodeForegroundColor = Drawing.Color.Black
        Dim read As Image = code.Encode(stringencode, System.Text.Encoding.UTF8)
        Dim src As Rectangle = New Rectangle()
        Dim enterprise As Bitmap = New Bitmap(read)
        enterprise.Save(rutaArchivo.Replace("\"c, Path.DirectorySeparatorChar), ImageFormat.Bmp)

    End Sub

    ''' <summary>
    ''' Differs from GenerarQC by using error correction level M and version 0. It saves the encoded
    ''' image directly and disposes it afterwards.
    ''' </summary>
    Public Shared Sub GenerarQCV33(stringencode As String, rutaArchivo As String)


        Dim code As QRCodeEncoder = New QRCodeEncoder()
        code.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        code.QRCodeScale = 8
        code.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.M
        code.QRCodeVersion = 0
        code.QRCodeBackgroundColor = Drawing.Color.White
        code.QRCodeForegroundColor = Drawing.Color.Black
        Dim read As Image = code.Encode(stringencode, System.Text.Encoding.UTF8)

        read.Save(rutaArchivo.Replace("\"c, Path.DirectorySeparatorChar), ImageFormat.Bmp)
        read.Dispose()
        read = Nothing

    End Sub

    ''' <summary>
    ''' Loads the stylesheet from a path relative to the current working directory. The transform
    ''' output goes beside the XML, with the last three characters of the name replaced, e.g.
    ''' "factura.xml" becomes "factura.TXT". The return value is always "", so callers must read the
    ''' result from that file.
    ''' </summary>
    Public Shared Function GeneradorCadenasOrginal(ArchivoXML As String) As String
        Dim xslt As XslCompiledTransform = New XslCompiledTransform
        xslt.Load(".\XSLT\cadenaoriginal_TFD_1_0.xslt")
        xslt.Transform(ArchivoXML, ArchivoXML.Substring(0, (ArchivoXML.Length - 3)) + "TXT")
        Return ""

    End Function

    Public Shared Function GeneradorCadenasOrginalV33(ArchivoXML As String) As String
        Return ""

    End Function

    ''' <summary>
    ''' Reads the lowercase attribute names total and rfc. A document without
    ''' tfd:TimbreFiscalDigital leaves id empty.
    ''' </summary>
    Public Shared Function GeneraDatosQR(myfile As String) As String
        Dim Rfce As String = ""
        Dim Rfcr As String = ""
        Dim Total As String = ""
        Dim Uuid As String = ""
        Dim xmlr As XmlReader = XmlReader.Create(myfile)
        '|| *Receptor.rfc* | *Emisor. rfc* | *cfdi:Comprobante.total*
        'si no carga con el timbre es preliminar
        ' |* tfd:TimbreFiscalDigita.UUID *. |
        'cancelado cuando esta es RQ pre 
        While xmlr.Read
            If xmlr.IsStartElement Then
                Select Case xmlr.Name
                    Case "cfdi:Comprobante"
                        Total = xmlr("total")
                    Case "cfdi:Emisor"
                        Rfce = xmlr("rfc")
                    Case "cfdi:Receptor"
                        Rfcr = xmlr("rfc")
                    Case "tfd:TimbreFiscalDigital"
                        Uuid = xmlr("UUID")

                End Select
            End If
        End While
        xmlr.Close()
        Dim qrconten As String
        ' Val turns the total into a number, padded to ten integer and six decimal digits.
        ' "1234.5" gives 0000001234.500000, and a missing total gives 0000000000.000000.
        qrconten = $"?re={Rfce}&rr={Rfcr}&tt={Val(Total):0000000000.000000}&id={Uuid}"

        Return qrconten
    End Function

    Public Shared Function GeneraDatosQRV33(myfile As String) As String

        Dim linkformat As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
        Dim Rfce As String = ""
        Dim Rfcr As String = ""
        Dim Total As String = ""
        Dim Uuid As String = ""
        Dim Version As String = ""
        Dim fTimbrado As String = ""
        Dim Prov As String = ""
        Dim Leyenda As String = ""
        Dim sCFD As String = ""
        Dim noCertSat As String = ""
        Dim finalString As Object
        Dim xmlr As XmlReader = XmlReader.Create(myfile)
        Dim sellodigital As String = ""

        While xmlr.Read

            If xmlr.IsStartElement Then
                Select Case xmlr.Name
                    Case "cfdi:Comprobante"
                        Total = xmlr("Total")
                        ' Keeps only the last eight characters of the document's Sello for the fe
                        ' parameter.
                        sellodigital = Microsoft.VisualBasic.Right(xmlr("Sello"), 8)
                    Case "cfdi:Emisor"
                        Rfce = xmlr("Rfc")
                    Case "cfdi:Receptor"
                        Rfcr = xmlr("Rfc")
                    Case "tfd:TimbreFiscalDigital"
                        Uuid = xmlr("UUID")
                        Version = xmlr("Version")
                        fTimbrado = xmlr("FechaTimbrado")
                        Prov = xmlr("RfcProvCertif")
                        Leyenda = xmlr("Leyenda")
                        sCFD = xmlr("SelloCFD")
                        noCertSat = xmlr("NoCertificadoSAT")

                End Select
            End If
        End While
        xmlr.Close()
        ' fTimbrado is a String, and a format specifier applied to a String in an interpolation
        ' has no effect, so the date appears exactly as written in the attribute.
        finalString = $"||{Version}|{Uuid}|{fTimbrado:yyyy-MM-ddTHH:mm:ss}|{Prov}|{Leyenda}|{sCFD}|{noCertSat}||"
        ' Side effect: the pipe-delimited stamp string is written beside the XML, replacing the
        ' last three characters of the name with "txt".
        GuardarArchivoTexto(myfile.Substring(0, (myfile.Length - 3)) + "txt", finalString)
        Dim qrconten As String
        ' Total is also the raw attribute text, so the zero-padding format leaves it unchanged and
        ' tt carries the value as written.
        qrconten = $"{linkformat}?id={Uuid}&re={Rfce}&rr={Rfcr}&tt={Total:000000000000000000.000000}&fe={sellodigital}"

        Return qrconten
    End Function


    ''' <summary>
    ''' Accion 1 adds key codes to character codes and Accion 2 subtracts them. Any other value
    ''' returns "". Both branches must keep the same key cycling and wrap rule for decryption to
    ''' invert encryption.
    ''' </summary>
    Public Shared Function EncryptString(UserKey As String, Texto As String, Accion As Integer) As Object
        Dim CaracterChar As String = ""
        Dim Valor As Integer = 0
        Dim Valor2 As Integer = 0
        Dim i As Integer = 0
        Dim CaracterKey As Integer = -1
        Dim LongKey As Integer = 0
        Dim CryptText As String = ""

        LongKey = UserKey.Length - 1

        Dim AsciiKey(LongKey) As Integer
        Dim AsciiText() As Integer

        For i = 0 To LongKey
            AsciiKey(i) = Asc(UserKey.Substring(i, 1))
        Next
        ReDim AsciiText(Len(Texto) - 1)

        For i = 0 To Len(Texto) - 1
            AsciiText(i) = Asc(Texto.Substring(i, 1))
        Next

        If Accion = 1 Then  '# Encriptar Texto #########
            For i = 0 To (Len(Texto) - 1)
                ' The index wraps once CaracterKey + 1 reaches LongKey, which is the key length
                ' minus one. For key "abc" the indices used are 0, 1, 0, 1.
                CaracterKey = (IIf(CaracterKey + 1 >= LongKey, 0, CaracterKey + 1))
                Valor = AsciiText(i) + AsciiKey(CaracterKey)

                ' Sums above 255 wrap by 255, not 256. With a text code of 200 and a key code of
                ' 100, encryption gives 300 - 255 = 45, and decryption gives 45 - 100 + 255 = 200.
                If Valor > 255 Then Valor = (Valor - 255)
                CryptText = (CryptText & Chr(Valor))
            Next

        ElseIf Accion = 2 Then '# Desencriptar Texto #########
            For i = 0 To Len(Texto) - 1
                CaracterKey = (IIf(CaracterKey + 1 >= LongKey, 0, CaracterKey + 1))

                Valor = AsciiText(i) - AsciiKey(CaracterKey)

                If Valor < 0 Then Valor = (Valor + 255)
                CryptText = (CryptText & Chr(Valor))
            Next
        End If
        Return CryptText
    End Function

    ''' <summary>
    ''' Reads the whole file in one Read call into a MemoryStream. After the Write, the stream's
    ''' Position is at its end, so a caller must reset Position to 0 before reading.
    ''' </summary>
    Public Shared Function FileToMemory(ByVal Filename As String) As MemoryStream
        Dim fs As FileStream = New FileStream(Filename, FileMode.Open)
        Dim ms As MemoryStream = New MemoryStream()
        ' Create a byte array of file stream length
        Dim Fbytes(fs.Length - 1) As Byte
        'Read block of bytes from stream into the byte array
        fs.Read(Fbytes, 0, Fbytes.Length)
        'Close the File Stream
        fs.Close()
        ms.Write(Fbytes, 0, Fbytes.Length)
        Return ms
    End Function

    ''' <summary>
    ''' Writes the bytes to a temporary .txt file under path\CFDIS, which must already exist. It
    ''' then reads that file back as text, so a byte order mark is consumed in decoding, and
    ''' rewrites it under the final name with File.WriteAllText. The temporary file is deleted last.
    ''' </summary>
    Public Shared Sub ResuperaXmlBinario(xmlByte As Byte(), fileName As String, path As String)

        Dim bytes As Byte() = Nothing
        Dim pathtmp As String = path & "\CFDIS\" & fileName & ".txt"

        Dim pathFinal As String = path & "\CFDIS\" & fileName
        Dim fs As New System.IO.FileStream(pathtmp, IO.FileMode.Create, IO.FileAccess.Write)
        fs.Write(xmlByte, 0, xmlByte.Length)
        fs.Close()
        fs.Dispose()

        Dim nxml As String = LeerArchivoXML(pathtmp)
        GuardarArchivoTexto(pathFinal, nxml)
        FileSystem.Kill(pathtmp)
    End Sub

    Public Shared Sub QuitaElemento(archivoXML As String)

        Dim xmlDocument As New XmlDocument
        Dim xmlString As String = ""

        xmlDocument.XmlResolver = Nothing
        'Llenamos el XmlDocument con el string leido del registroArchivoXML
        xmlString = LeerArchivoXML(archivoXML)
        xmlDocument.LoadXml(xmlString)
        Dim rootElement As XmlElement = xmlDocument.DocumentElement
        ' Removes the root's xsi:schemaLocation attribute by qualified name, which does nothing if
        ' the attribute is absent. The result is saved in place through GuardarCFDI.
        rootElement.RemoveAttribute("xsi:schemaLocation")
        GuardarCFDI(archivoXML, xmlDocument.InnerXml)

    End Sub

    Public Shared Function CargaArchivoBase64Bajio(filename As String) As Byte()
        Try
            'carga archivo como texto
            Dim entrada As String = My.Computer.FileSystem.ReadAllText(filename)


            'si el texto tiene un tamano mayor a cero
            If (Len(Trim(entrada)) > 0) Then
                ' Revisar si el primer caracter es un BOM y si lo es se quita de la cadena
                Dim PrimerCaracter As Object


                ' Asc reads only the first character of the trimmed text. If it matches either
                ' value the code treats as a BOM marker, the first three characters are dropped.
                PrimerCaracter = Asc(Trim(entrada))
                If (PrimerCaracter = -15441 Or PrimerCaracter = 239) Then
                    ' Trimming applies only on this branch; otherwise the text is written back
                    ' untouched apart from re-encoding.
                    entrada = Mid(Trim(entrada), 4)
                End If
            End If


            ' guarda la cadena en el archivo

            System.IO.File.WriteAllText(filename, entrada)

            'Abre el FileStream para leer el archivo (sin BOM)
            Using FS As New FileStream(filename, FileMode.Open, FileAccess.Read)

                ' The file was just overwritten above, so the bytes returned are the rewritten
                ' content, not the original.
                Dim numBytes As Integer = Convert.ToInt32(FS.Length)
                Dim buffer As [Byte]() = New [Byte](numBytes - 1) {}

                ' cargar stream al arreglo
                FS.Read(buffer, 0, numBytes)
                'regresar el arreglo de bytes
                Return buffer
            End Using

        Catch ex As Exception
            'any error

            Throw
        End Try

    End Function


    ''' <summary>
    ''' Returns the file's bytes unchanged, with no BOM handling. An empty file yields a zero-length
    ''' array, and Throw rethrows any error with its stack intact.
    ''' </summary>
    Public Shared Function CargaArchivoBase64(filename As String) As Byte()
        Dim buffer As [Byte]()
        Try
            ' Abrir el FileStream para leer el archivo (sin BOM)
            Using FS As New FileStream(filename, FileMode.Open, FileAccess.Read)

                Dim numBytes As Integer = Convert.ToInt32(FS.Length)
                buffer = New [Byte](numBytes - 1) {}

                ' cargar stream al arreglo
                FS.Read(buffer, 0, numBytes)
            End Using

            ' regresar el arreglo de bytes

        Catch ex As Exception
            ' any error

            Throw
        End Try
        Return buffer

    End Function

    ''' <summary>
    ''' Reads the file with the system default encoding. It returns "3.3" when no version marker
    ''' matches at all, but "" for a 3.2 document without payroll.
    ''' </summary>
    Public Shared Function TipoCFDI_V2(archivoXML As String)

        Dim registroArchivoXML As String
        Dim ubicacion As Integer
        Dim nom_aux As String
        nom_aux = "3.3"
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Dim sr As New StreamReader(archivoXML, encoding, False)
        registroArchivoXML = sr.ReadToEnd
        registroArchivoXML = UCase(registroArchivoXML)

        Dim buscaVersion As String = "version=""3.2"""
        ubicacion = InStr(1, UCase(registroArchivoXML), UCase(buscaVersion), CompareMethod.Binary)
        If ubicacion > 0 Then
            nom_aux = ""
            ubicacion = InStr(1, registroArchivoXML, UCase("nomina:Nomina"), CompareMethod.Binary)
            If ubicacion > 0 Then
                nom_aux = "1.1"
            End If
            ubicacion = InStr(1, registroArchivoXML, UCase("nomina12:Nomina"), CompareMethod.Binary)
            If ubicacion > 0 And Len(nom_aux) = 0 Then
                nom_aux = "1.2"
            End If
        Else
            buscaVersion = "Version=""3.3"""
            ubicacion = InStr(1, registroArchivoXML, UCase(buscaVersion), CompareMethod.Binary)
            If ubicacion > 0 Then
                nom_aux = "3.3"
            Else
                ' Checked only when neither 3.2 nor 3.3 matched, so a document containing several
                ' markers reports the first in that order.
                buscaVersion = "Version=""4.0"""
                ubicacion = InStr(1, registroArchivoXML, UCase(buscaVersion), CompareMethod.Binary)
                If ubicacion > 0 Then
                    nom_aux = "4.0"
                End If
            End If
        End If
        sr.Close()
        Return nom_aux
    End Function
End Class
End Namespace
