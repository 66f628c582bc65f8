' Sends XML documents from a working folder to a remote stamping or cancelling web service and
' files the results. Each of the three functions handles one file: it reads it from cPath\XML\,
' chooses a test or production URL from cAmbiente, and POSTs the XML with a token header. The
' response is written to cPath\CFDIS\ under the same name, and a BMP and other output files are
' then built from it through Utilerias.AccesoDisco. A web failure instead writes a .LOG file. Each
' call returns a two-element Integer array of success and failure counts.
Imports System.Net

Public Class Diversa

    ' Funcion para Timbrar CFDI 3.2
    Public Shared Function Timbrar(ByVal cPath As String, ByVal cFile As String, ByVal cToken As String, ByVal cAmbiente As String) As Array

        Dim Resultado As String
        Dim ContadorLog As Integer = 0
        Dim Contador As Integer = 0
        Dim CarpetaSalida As String = cPath & "\CFDIS\"
        Dim CarpetaEntrada As String = cPath & "\XML\"
        ' Strips the input folder prefix to get the bare file name, so cPath "C:\D" and cFile
        ' "C:\D\XML\F1.XML" give "F1.XML"; Replace is case-sensitive, so a differently cased or
        ' located path is left whole.
        Dim ArchivoOrigen As String = Convert.ToString(cFile.Replace(cPath & "\XML\", "")).Trim()
        ' Only an upper-case ".XML" is removed, so "F1.XML" gives "F1" but "f1.xml" stays
        ' unchanged and its log becomes "f1.xml.LOG".
        Dim Archivo_Log As String = Convert.ToString(ArchivoOrigen.Replace(".XML", "")).Trim()

        'Leer XML 
        Dim XmlCompleto As String = Utilerias.AccesoDisco.LeerArchivoXML(CarpetaEntrada & ArchivoOrigen)

        'Decidir el tipo de ambiente
        Dim urlAmbiente As String
        ' Exact, case-sensitive match: any other value, including empty, selects the production
        ' URL.
        If cAmbiente = "PRUEBAS" Then
            urlAmbiente = "http://staging.diverza.com/stamp/complete"
        Else
            urlAmbiente = "https://rest.timbrefiscal.mx/stamp/complete"
        End If


        Try
            Dim timbre As WebClient = New WebClient
            timbre.Headers.Add("x-auth-token", cToken.Trim())
            ' The trimmed token travels in the x-auth-token header; an HTTP error status or a
            ' connection failure surfaces as the WebException handled below.
            Resultado = timbre.UploadString(Direccion(urlAmbiente, My.MySettings.Default.Diverza), "POST", XmlCompleto)
            ' Overwrites any earlier output of the same name; this must happen before the next two
            ' calls, which read the file just written.
            System.IO.File.WriteAllText(CarpetaSalida & ArchivoOrigen, Resultado)
            ' The BMP name drops the last three characters and appends "BMP", so "F1.XML" becomes
            ' "F1.BMP"; a name shorter than three characters throws here.
            Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(CarpetaSalida & ArchivoOrigen), CarpetaSalida & ArchivoOrigen.Substring(0, ArchivoOrigen.Length - 3) & "BMP")
            Utilerias.AccesoDisco.GeneradorCadenasOrginal(CarpetaSalida & ArchivoOrigen)
            ' Removes logs from earlier failed attempts on the same file, so after a success only
            ' the result files remain.
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".LOG")
            End If
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".XML.LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".XML.LOG")
            End If
            Contador += 1

        Catch xweb As System.Net.WebException
            Dim httpResponse As HttpWebResponse = CType(xweb.Response, HttpWebResponse)
            ' Overwrites the log with the full exception text. Only WebException is caught; disk
            ' or parsing errors from the steps above leave the function and skip the deletion
            ' below.
            System.IO.File.WriteAllText(CarpetaSalida & Archivo_Log & ".LOG", xweb.ToString())
            ContadorLog += 1
        End Try
        ' The input is deleted after success or a web failure alike, so a retry needs the XML
        ' placed in the input folder again; Kill raises an error if the file is already gone.
        Kill(CarpetaEntrada & ArchivoOrigen)
        'Enviamos la lista de resultados
        Return New Integer() {Contador, ContadorLog}

    End Function

    ' Funcion para Timbrar CFDI 3.3
    Public Shared Function Timbrar3_3(ByVal cPath As String, ByVal cFile As String, ByVal cToken As String, ByVal cAmbiente As String) As Array

        ' Same steps and endpoints as Timbrar, line for line, so a change made to one usually has
        ' to be repeated in the other two functions.
        Dim Resultado As String
        Dim ContadorLog As Integer = 0
        Dim Contador As Integer = 0
        Dim CarpetaSalida As String = cPath & "\CFDIS\"
        Dim CarpetaEntrada As String = cPath & "\XML\"
        Dim ArchivoOrigen As String = Convert.ToString(cFile.Replace(cPath & "\XML\", "")).Trim()
        Dim Archivo_Log As String = Convert.ToString(ArchivoOrigen.Replace(".XML", "")).Trim()

        'Leer XML 
        Dim XmlCompleto As String = Utilerias.AccesoDisco.LeerArchivoXML(CarpetaEntrada & ArchivoOrigen)

        'Decidir el tipo de ambiente
        Dim urlAmbiente As String
        If cAmbiente = "PRUEBAS" Then
            urlAmbiente = "http://staging.diverza.com/stamp/complete"
        Else
            urlAmbiente = "https://rest.timbrefiscal.mx/stamp/complete"
        End If


        Try
            Dim timbre As WebClient = New WebClient
            timbre.Headers.Add("x-auth-token", cToken.Trim())
            Resultado = timbre.UploadString(Direccion(urlAmbiente, My.MySettings.Default.Diverza), "POST", XmlCompleto)
            System.IO.File.WriteAllText(CarpetaSalida & ArchivoOrigen, Resultado)
            Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(CarpetaSalida & ArchivoOrigen), CarpetaSalida & ArchivoOrigen.Substring(0, ArchivoOrigen.Length - 3) & "BMP")
            Utilerias.AccesoDisco.GeneradorCadenasOrginal(CarpetaSalida & ArchivoOrigen)
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".LOG")
            End If
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".XML.LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".XML.LOG")
            End If
            Contador += 1

        Catch xweb As System.Net.WebException
            Dim httpResponse As HttpWebResponse = CType(xweb.Response, HttpWebResponse)
            System.IO.File.WriteAllText(CarpetaSalida & Archivo_Log & ".LOG", xweb.ToString())
            ContadorLog += 1
        End Try
        Kill(CarpetaEntrada & ArchivoOrigen)
        'Enviamos la lista de resultados
        Return New Integer() {Contador, ContadorLog}

    End Function

    'Funcion para cancelar
    Public Shared Function Cancelar(ByVal cPath As String, ByVal cFile As String, ByVal cToken As String, ByVal cAmbiente As String) As Array

        ' Same flow as the stamping functions, but posts to the cancel endpoints; the response
        ' still goes through the same QR and output generation.
        Dim Resultado As String
        Dim ContadorLog As Integer = 0
        Dim Contador As Integer = 0
        Dim CarpetaSalida As String = cPath & "\CFDIS\"
        Dim CarpetaEntrada As String = cPath & "\XML\"
        Dim ArchivoOrigen As String = Convert.ToString(cFile.Replace(cPath & "\XML\", "")).Trim()
        Dim Archivo_Log As String = Convert.ToString(ArchivoOrigen.Replace(".XML", "")).Trim()

        'Leer XML 
        Dim XmlCompleto As String = Utilerias.AccesoDisco.LeerArchivoXML(CarpetaEntrada & ArchivoOrigen)

        'Decidir el tipo de ambiente
        Dim urlAmbiente As String

        If cAmbiente = "PRUEBAS" Then
            urlAmbiente = "http://staging.diverza.com/stamp/cancel"
        Else
            urlAmbiente = "https://rest.timbrefiscal.mx/stamp/cancel"
        End If


        Try
            Dim timbre As WebClient = New WebClient
            timbre.Headers.Add("x-auth-token", cToken.Trim())
            Resultado = timbre.UploadString(Direccion(urlAmbiente, My.MySettings.Default.Diverza), "POST", XmlCompleto)
            System.IO.File.WriteAllText(CarpetaSalida & ArchivoOrigen, Resultado)
            Utilerias.AccesoDisco.GenerarQC(Utilerias.AccesoDisco.GeneraDatosQR(CarpetaSalida & ArchivoOrigen), CarpetaSalida & ArchivoOrigen.Substring(0, ArchivoOrigen.Length - 3) & "BMP")
            Utilerias.AccesoDisco.GeneradorCadenasOrginal(CarpetaSalida & ArchivoOrigen)
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".LOG")
            End If
            If System.IO.File.Exists(CarpetaSalida & Archivo_Log & ".XML.LOG") Then
                Kill(CarpetaSalida & Archivo_Log & ".XML.LOG")
            End If
            Contador += 1

        Catch xweb As System.Net.WebException
            Dim httpResponse As HttpWebResponse = CType(xweb.Response, HttpWebResponse)
            System.IO.File.WriteAllText(CarpetaSalida & Archivo_Log & ".LOG", xweb.ToString())
            ContadorLog += 1
        End Try
        Kill(CarpetaEntrada & ArchivoOrigen)
        ' Returns {1, 0} after success or {0, 1} after a web failure, so callers can add the
        ' arrays across many files to get totals.
        Return New Integer() {Contador, ContadorLog}

    End Function

End Class
