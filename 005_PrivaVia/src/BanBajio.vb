Imports System.IO
Imports System.Net
Imports PrivaVia.Utilerias

''' <summary>
''' Stamps one file through BanBajío's stamping service, the address in the BanBajio setting, for
''' either environment. The CFDI goes as the body of a POST with the user and password in the
''' usuario and password headers; the answer is the stamped CFDI, or an error status whose body
''' says why. Returns {stamped, failed}, each 0 or 1, like the other PAC clients.
''' </summary>
Public Class BanBajio
    Public Shared Function Timbrar(usuario As String, contrasena As String, archivo As String, ruta As String, ambiente As String) As Array
        Dim rutaCFDIS As String = ruta & "\CFDIS\"
        Dim nombre As String = archivo.Replace(ruta & "\XML\", "").Trim
        Dim resultado As Integer() = {0, 0}
        If Not Directory.Exists(rutaCFDIS) Then My.Computer.FileSystem.CreateDirectory(rutaCFDIS)
        Try
            Dim cliente As New WebClient()
            cliente.Encoding = Text.Encoding.UTF8
            cliente.Headers.Add("Content-Type", "text/xml")
            cliente.Headers.Add("usuario", usuario)
            cliente.Headers.Add("password", contrasena)
            Dim timbrado As String = cliente.UploadString(My.MySettings.Default.BanBajio, "POST", AccesoDisco.LeerArchivoXML(archivo))
            ' The QR data is read from the saved file, which also leaves the TFD cadena as NAME.txt.
            AccesoDisco.GuardarCFDI(rutaCFDIS & nombre, timbrado)
            AccesoDisco.GenerarQCV33(AccesoDisco.GeneraDatosQRV33(rutaCFDIS & nombre), rutaCFDIS & nombre.Substring(0, nombre.Length - 3) & "BMP")
            resultado(0) = 1
        Catch ex As Exception
            Dim mensaje As String = ex.Message
            Dim web As WebException = TryCast(ex, WebException)
            If web IsNot Nothing AndAlso web.Response IsNot Nothing Then mensaje = New StreamReader(web.Response.GetResponseStream()).ReadToEnd()
            AccesoDisco.GuardarArchivoTexto(rutaCFDIS & nombre.Substring(0, nombre.Length - 3) & "LOG", "Error en el archivo: " & nombre & " " & mensaje)
            resultado(1) = 1
        End Try
        ' Deleted after both outcomes, as the other clients do.
        File.Delete(archivo)
        Return resultado
    End Function
End Class
