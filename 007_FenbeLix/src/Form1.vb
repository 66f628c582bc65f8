' Runs a single cancellation when the form loads. It takes a company number, an output folder and
' a '|'-separated UUID string from the command line, loads that company's settings and calls
' cancelarAsincrono. Results land in the output folder under the text before the first '|': a .cnl
' file for status 200, and a .log file for any other status or any exception. The _exitosos and
' _fallidos counters carry the outcome back to Form1_Load.
Imports System.IO

Public Class Form1

    Dim _Empresa As Integer = 0
    Dim _exitosos As Integer = 0
    Dim _fallidos As Integer = 0
    Dim _rutaCancelado As String = ""
    Dim _mailRespuesta As String = ""


    Dim _PAC As String = ""
    Dim _usuarioPAC As String = ""
    Dim _contraPAC As String = ""
    Dim _UUID As String = ""

    Dim _RFCPatron As String = ""
    Dim _licenciaSDK As String = ""
    Dim _ambienteTimbtado As String = ""
    Dim _archivoCER As String = ""
    Dim _archivoKEY As String = ""
    Dim _ClaveCertificado As String = ""


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


    End Sub


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Posicion de la ventana en la computadora
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2

        ' With fewer than three arguments the fixed values below are used; a non-numeric first
        ' argument makes CInt throw outside any Try.
        If My.Application.CommandLineArgs.Count >= 3 Then
            _Empresa = CInt(My.Application.CommandLineArgs(0))
            _rutaCancelado = My.Application.CommandLineArgs(1).ToString
            _UUID = My.Application.CommandLineArgs(2).ToString
            _mailRespuesta = ""
        Else
            _Empresa = 1

            _rutaCancelado = "c:\Paso\Cancel"
            _UUID = "5D061389-0DA9-44D5-BAFE-D73F0E8962D133333|03|"
        End If

        Cancelar()

        If _fallidos >= 1 Then
            MsgBox("Hubo un problema al enviar la solicitud, por favor consulta el archivo: " & _rutaCancelado & "\" & Mid(_UUID, 1, (InStr(1, _UUID, "|") - 1)) & ".log")
        End If
        ' Written whatever the counters show, but not reached if Cancelar throws from outside its
        ' Try.
        File.WriteAllText(_rutaCancelado & "\cancel.txt", "")
        Me.Close()
    End Sub


    Private Sub Cancelar()
        ' Requires a '|' in _UUID: for "ABC|x|" InStr gives 4 and Mid keeps "ABC", so the log is
        ' <folder>\ABC.log; without a '|' Mid gets length -1 and throws, uncaught here.
        Dim log As String = _rutaCancelado & "\" & Mid(_UUID, 1, (InStr(1, _UUID, "|") - 1)) & ".log"

        Try
            Dim DatosDramerel As Hashtable() = Data.DatosDramerel.GetConnexionData(_Empresa)
            ' IsArray is False for Nothing, so a null result and an empty array both reach the
            ' Else branch; only the first row is read.
            If (IsArray(DatosDramerel) AndAlso DatosDramerel.Length > 0) Then
                Dim Datos As Hashtable = DatosDramerel(0)

                'Aqui cargar los conceptos
                _PAC = Convert.ToString(Datos("NombrePAC"))
                _usuarioPAC = Convert.ToString(Datos("UsuarioProveedor"))
                _contraPAC = Utilerias.AccesoDisco.EncryptString("<ENCRYPTION_KEY>", Datos("ClaveProveedor"), 2)
                _contraPAC = _contraPAC.Trim

                _RFCPatron = Convert.ToString(Datos("rfc_empresa"))
                _licenciaSDK = Convert.ToString(Datos("ClaveLicenciaSDK"))
                ' Only the exact text "S" selects PRUEBAS; anything else, including a missing
                ' value, selects PRODUCCION.
                _ambienteTimbtado = IIf(Convert.ToString(Datos("TimbradoDePrueba")) = "S", "PRUEBAS", "PRODUCCION")
                _archivoCER = Convert.ToString(Datos("ArchivoCertificado"))
                ' Swaps the last three characters of the trimmed certificate path for "key", so
                ' "C:\sat\a.cer" becomes "C:\sat\a.key"; a path under three characters makes Mid
                ' throw into the Catch.
                _archivoKEY = Mid(Trim(Convert.ToString(Datos("ArchivoCertificado"))), 1, Len(Trim(Convert.ToString(Datos("ArchivoCertificado")))) - 3) & "key"

                _ClaveCertificado = Utilerias.AccesoDisco.EncryptString("<ENCRYPTION_KEY>", Datos("ClaveCertificado"), 2)

                Datos = Nothing
                ' Any other provider leaves both counters at zero, so no message is shown and
                ' cancel.txt is still written.
                If _PAC = "SIISARH SF" Then
                    SolucionFactible()

                End If


            Else
                MsgBox("No hay configuracion para la empresa seleccionada")
                Me.Close()
            End If

        Catch ex As Exception
            File.WriteAllText(log, ex.ToString)
            _fallidos += 1
        End Try

    End Sub



    Private Sub SolucionFactible()
        ' These reads sit outside the Try, so their failures are logged by Cancelar's Catch to the
        ' same .log path.
        Dim MemCer As MemoryStream = Utilerias.AccesoDisco.FileToMemory(_archivoCER)
        Dim cer As Byte() = MemCer.ToArray
        Dim MemKey As MemoryStream = Utilerias.AccesoDisco.FileToMemory(_archivoKEY)

        Dim key As Byte() = MemKey.ToArray

        Dim cuid = Mid(_UUID, 1, (InStr(1, _UUID, "|") - 1))

        Dim log As String = _rutaCancelado & "\" & cuid & ".log"
        Dim acuse As String = _rutaCancelado & "\" & cuid & ".cnl"

        Try
            Dim cancelado As Object

            If (_ambienteTimbtado = "PRUEBAS") Then
                Dim servicio As New SolucionFactibleTest.CancelacionPortTypeClient("CancelacionHttpSoap11Endpoint")

                Try
                    ' A failed call uses Abort rather than Close because Close can itself throw on
                    ' a faulted channel; the rethrow lets the outer Catch log the error.
                    cancelado = servicio.cancelarAsincrono(_usuarioPAC, _contraPAC, _UUID, _RFCPatron, _mailRespuesta, cer, key, _ClaveCertificado, Nothing)
                    servicio.Close()
                Catch
                    servicio.Abort()
                    Throw
                End Try
                ' Late-bound conversion from Object; Trim turns the Integer status into text
                ' before it is compared with "200".
                Dim x As SolucionFactibleTest.CancelacionAsincronoResponse = cancelado

                If Trim(x.status) = "200" Then
                    File.WriteAllText(acuse, x.status & vbNewLine & vbNewLine & x.mensaje)
                    _exitosos += 1
                Else
                    File.WriteAllText(log, x.status & vbNewLine & vbNewLine & x.mensaje)
                    _fallidos += 1

                End If


            Else
                Dim servicio As New SolucionFactibleProd.CancelacionPortTypeClient("CancelacionHttpsSoap11Endpoint1")
                Try
                    cancelado = servicio.cancelarAsincrono(_usuarioPAC, _contraPAC, _UUID, _RFCPatron, _mailRespuesta, cer, key, _ClaveCertificado, Nothing)
                    servicio.Close()
                Catch
                    servicio.Abort()
                    Throw
                End Try
                Dim x As SolucionFactibleProd.CancelacionAsincronoResponse = cancelado

                If Trim(x.status) = "200" Then
                    File.WriteAllText(acuse, x.status & vbNewLine & vbNewLine & x.mensaje)
                    _exitosos += 1
                Else
                    File.WriteAllText(log, x.status & vbNewLine & vbNewLine & x.mensaje)
                    _fallidos += 1

                End If

            End If

        Catch ex As Exception
            File.WriteAllText(log, ex.ToString)
            _fallidos += 1
        End Try
    End Sub


End Class
