Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

''' <summary>
''' Versión del CFDI y su cadena original, con las hojas de .\XSLT\ (relativas al directorio actual).
''' </summary>
Public Class Cadena_Original

    ''' <summary>Atributo Version (3.3, 4.0) o version (3.2) del comprobante.</summary>
    Public Shared Function TipoCFDI_V2(ByVal archivoXML As String) As String
        Using lector As XmlReader = XmlReader.Create(archivoXML)
            lector.MoveToContent()
            Return If(lector.GetAttribute("Version"), lector.GetAttribute("version"))
        End Using
    End Function

    Public Shared Function GeneradorCadenasCFDI33_V12(ByVal archivoXML As String, ByVal rutaXML As String) As String
        Return Generar(archivoXML, "cadenaoriginal_3_3.xslt")
    End Function

    Public Shared Function GeneradorCadenasCFDI4_0(ByVal archivoXML As String, ByVal rutaXML As String) As String
        Return Generar(archivoXML, "cadenaoriginal_4_0.xslt")
    End Function

    ''' <summary>La cadena original, o "" si el XML o la hoja no se pueden leer.</summary>
    Private Shared Function Generar(ByVal archivoXML As String, ByVal hoja As String) As String
        Try
            Dim xslt As New XslCompiledTransform()
            xslt.Load(Path.GetFullPath(Path.Combine("XSLT", hoja)))
            Using salida As New StringWriter()
                xslt.Transform(archivoXML, Nothing, salida)
                Return salida.ToString()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
