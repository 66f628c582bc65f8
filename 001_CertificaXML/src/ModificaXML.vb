Imports System.Xml
Imports System.IO
Imports System.Text

''' <summary>
''' Static helpers that rewrite one receipt XML file in place. Every method saves back to the same
''' path it read.
''' </summary>
Public Class ModificaXML


    ''' <summary>
    ''' Version 3.2 signing, with lowercase attribute names. cer(0) is the certificate number,
    ''' cer(1) the certificate text and cer(2) the issuer RFC. The file is saved even when the RFC
    ''' does not match, and False is returned in that case.
    ''' </summary>
    Public Shared Function Modifica2(ByVal value As String, ByVal cer() As String, _
                           ByVal sello As String) As Boolean
        '
        '   Meter el certificado y el sello al XML del comprobante
        Dim doc As New XmlDocument
        doc.Load(value)

        Dim tfdNode As XmlNode
        Dim ModificaCorrecto As Boolean = False

        '   obtener el nodo del Emisor del xml
        tfdNode = doc.DocumentElement("cfdi:Emisor")
        ' The root needs a cfdi:Emisor child with an rfc attribute, or this line throws because
        ' the lookup yields Nothing. Both sides are trimmed, but the comparison is case-sensitive.
        If tfdNode.Attributes.GetNamedItem("rfc").Value.Trim = cer(2).Trim Then
            ' The seal and certificate attributes sit on the root element, not on Emisor. They
            ' must already exist, because GetNamedItem does not create them.
            tfdNode = doc.DocumentElement
            '   se modifican sus atributos del sello
            tfdNode.Attributes.GetNamedItem("sello").Value = sello
            '   el número de serie del certificado
            tfdNode.Attributes.GetNamedItem("noCertificado").Value = cer(0)
            '   El certificado en el XML
            tfdNode.Attributes.GetNamedItem("certificado").Value = cer(1)
            ModificaCorrecto = True
        Else
            MessageBox.Show("RFC del certificado: " & cer(2).Trim & "RCF del XML: " & tfdNode.Attributes.GetNamedItem("rfc").Value.Trim)
            ModificaCorrecto = False

        End If

        '   guardar el XML con el sello anexado
        doc.Save(value)

        Return ModificaCorrecto

    End Function

    ''' <summary>
    ''' Versions 3.3 and 4.0 use capitalized attribute names. Only the certificate is stored here.
    ''' The seal goes in later, because the original string is built from the file this call saves.
    ''' </summary>
    Public Shared Function ModificaCFDI_3_3(ByVal value As String, ByVal cer() As String) As Boolean
        '   Meter el certificado al XML del comprobante
        Dim doc As New XmlDocument
        doc.Load(value)

        Dim tfdNode As XmlNode
        Dim ModificaCorrecto As Boolean = False

        '   obtener el nodo del Emisor del xml
        tfdNode = doc.DocumentElement("cfdi:Emisor")
        If tfdNode.Attributes.GetNamedItem("Rfc").Value.Trim = cer(2).Trim Then
            tfdNode = doc.DocumentElement
            '   el número de serie del certificado
            tfdNode.Attributes.GetNamedItem("NoCertificado").Value = cer(0)
            '   El certificado en el XML
            tfdNode.Attributes.GetNamedItem("Certificado").Value = cer(1)
            ModificaCorrecto = True
        Else
            MessageBox.Show("RFC del certificado: " & cer(2).Trim & "RCF del XML: " & tfdNode.Attributes.GetNamedItem("Rfc").Value.Trim)
            ModificaCorrecto = False
        End If

        '   guardar el XML con el certificado anexado
        doc.Save(value)

        Return ModificaCorrecto

    End Function

    ''' <summary>
    ''' There is no RFC check here, so the caller depends on ModificaCFDI_3_3 having done it.
    ''' Returns True unless the load, the lookup or the save throws.
    ''' </summary>
    Public Shared Function ModificaCFDI_3_3_PonerSello(ByVal value As String, _
                      ByVal sello As String) As Boolean
        '   Meter el sello al XML del comprobante
        Dim doc As New XmlDocument
        doc.Load(value)

        Dim tfdNode As XmlNode
        Dim ModificaCorrecto As Boolean = False

        '   obtener el nodo del Emisor del xml
        tfdNode = doc.DocumentElement("cfdi:Emisor")
        tfdNode = doc.DocumentElement
        '   se modifican sus atributos del sello
        tfdNode.Attributes.GetNamedItem("Sello").Value = sello
        ModificaCorrecto = True
        '   guardar el XML con el sello anexado
        doc.Save(value)

        Return ModificaCorrecto

    End Function

    ''' <summary>
    ''' Reads with the system ANSI code page and writes through StreamWriter, whose default is
    ''' UTF-8, so the file changes encoding. Every replacement is plain ASCII, so later replacements
    ''' never touch earlier output. A second run changes nothing but the trailing line break.
    ''' </summary>
    Public Shared Sub QuitarCaracteresRaros(ByVal archivoXML As String)

        Dim permission As System.Security.Permissions.FileIOPermission = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, archivoXML)
        permission.Assert()

        Dim defaultEncoding As System.Text.Encoding = Encoding.Default

        ' Abrir el archivo
        Dim rd As String
        Dim lector As New StreamReader(archivoXML, defaultEncoding, False)
        rd = lector.ReadToEnd()

        ' Quitar carcteres raros
        rd = rd.Replace("É", "&#144;")
        rd = rd.Replace("¦", "&#166;")
        rd = rd.Replace("ª", "&#170;")
        rd = rd.Replace("¬", "&#172;")
        rd = rd.Replace("°", "&#176;")
        rd = rd.Replace("±", "&#177;")
        rd = rd.Replace("´", "&#180;")
        rd = rd.Replace("·", "&#183;")
        rd = rd.Replace("º", "&#186;")
        rd = rd.Replace("¾", "&#190;")
        rd = rd.Replace("¿", "&#191;")
        rd = rd.Replace("À", "&#192;")
        rd = rd.Replace("Á", "&#193;")
        rd = rd.Replace("É", "&#201;")
        rd = rd.Replace("Ê", "&#202;")
        rd = rd.Replace("Ë", "&#203;")
        rd = rd.Replace("Í", "&#205;")
        rd = rd.Replace("Ð", "&#208;")
        rd = rd.Replace("Ñ", "&#209;")
        rd = rd.Replace("Ó", "&#211;")
        rd = rd.Replace("Ú", "&#218;")
        rd = rd.Replace("Ý", "&#221;")
        rd = rd.Replace("ß", "&#223;")
        rd = rd.Replace("á", "&#225;")
        rd = rd.Replace("ç", "&#231;")
        rd = rd.Replace("é", "&#233;")
        rd = rd.Replace("í", "&#237;")
        rd = rd.Replace("ó", "&#243;")
        rd = rd.Replace("°", "&#248;")
        rd = rd.Replace("ú", "&#250;")
        rd = rd.Replace("þ", "&#254;")

        ' Cerrar el archivo
        lector.Close()

        ' Mudificar el archivo en disco
        Dim out As New StreamWriter(archivoXML)
        Dim line As String = rd
        ' WriteLine appends a line break, so every run adds one more at the end of the file.
        out.WriteLine(line)
        out.Close()

    End Sub

    ''' <summary>
    ''' Fills only attributes that are present, empty and followed by a space. Shows the text before
    ''' and after in message boxes and always returns True.
    ''' </summary>
    Public Shared Function Modifica3(ByVal value As String, ByVal cer() As String, _
                            ByVal sello As String) As Boolean
        ' Esta rtutina llena los atributos vacios del sello y del certificado

        Dim ModificaCorrecto As Boolean = False
        Dim defaultEncoding As System.Text.Encoding = System.Text.Encoding.UTF8
        ' Abrir el archivo
        Dim rd As String
        Dim lector As New StreamReader(value, defaultEncoding, False)
        rd = lector.ReadToEnd()

        MessageBox.Show(rd)

        rd = rd.Replace(" sello=""""" & " ", " sello=""" & sello & """")
        rd = rd.Replace(" noCertificado=""""" & " ", " noCertificado=""" & cer(0) & """")
        rd = rd.Replace(" certificado=""""" & " ", " certificado=""" & cer(1) & """")

        ' Mudificar el archivo en disco
        lector.Close()
        Dim out As New StreamWriter(value)
        Dim line As String = rd
        out.WriteLine(line)
        out.Close()
        MessageBox.Show(rd)
        ModificaCorrecto = True
        Return ModificaCorrecto
    End Function

    ''' <summary>
    ''' Every apostrophe becomes &amp;apos;, including any used to delimit an attribute, so
    ''' attributes must be quoted with double quotes. Parsed values stay the same.
    ''' </summary>
    Public Shared Sub QuitarApostrofe(ByVal archivoXML As String)

        Dim permission As System.Security.Permissions.FileIOPermission = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, archivoXML)
        permission.Assert()

        Dim defaultEncoding As System.Text.Encoding = System.Text.Encoding.UTF8

        ' Abrir el archivo
        Dim rd As String
        Dim lector As New StreamReader(archivoXML, defaultEncoding, False)
        rd = lector.ReadToEnd()

        ' Quitar apostrofes
        rd = rd.Replace("'", "&apos;")

        ' Cerrar el archivo
        lector.Close()

        ' Mudificar el archivo en disco
        Dim out As New StreamWriter(archivoXML)
        Dim line As String = rd
        out.WriteLine(line)
        out.Close()

    End Sub

End Class
