''' <summary>
''' Seals a folder of CFDI XML files with a certificate and private key. Load fills the shared path
''' and password fields from three command-line arguments, or from fixed values when there are none.
''' Shown then runs the sealing routine and closes the form, so a run needs no clicks. The routine
''' checks that the certificate, key, XSLT files and openssl.exe exist and reads the certificate
''' once through ExtraerCertificado. For each XML file it writes the certificate data, builds the
''' original string with Cadena_Original, signs it and writes the Sello attribute through
''' ModificaXML, then writes a marker text file when it finishes.
''' </summary>
Public Class Form1
    Dim _Empresa As Integer = 0
    Dim _xml As String = ""
    Dim _rutaXML As String = ""
    Dim _rutaSatCer As String = ""
    Dim _rutaSatKey As String = ""
    Dim _contraKey As String = ""

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form in the primary screen's working area; the Double from "/" is rounded to
        ' Integer when it is assigned.
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2

        ' The first argument is the folder holding cfdis.cer and cfdis.key, the second is the
        ' folder of XML files and the third is the key password. Both buttons are hidden because
        ' Shown starts sealing on its own.
        If My.Application.CommandLineArgs.Count = 3 Then
            ' Usar entradas desde la linea de comandos
            _rutaSatCer = My.Application.CommandLineArgs.Item(0) & "\cfdis.cer"
            _rutaSatKey = My.Application.CommandLineArgs.Item(0) & "\cfdis.key"
            _rutaXML = My.Application.CommandLineArgs.Item(1)
            _contraKey = My.Application.CommandLineArgs.Item(2)
            buttonSalir.Visible = False
            buttonSellar.Visible = False
        ElseIf My.Application.CommandLineArgs.Count < 3 And My.Application.CommandLineArgs.Count > 0 Then
            _rutaSatKey = My.Application.CommandLineArgs.Item(0)
            MessageBox.Show("Favor de revisar la configuración que se necesita para la generacion de recibos, no se timbraron los CFDs", "Error de configuración")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Me.Close()
        ElseIf My.Application.CommandLineArgs.Count = 0 Then
            ' Usar parametros del diseñador
            ' Valores para prueba
            _rutaSatCer = "C:\VelvalorSistemas\CFDIS\5965453257\CERTIFICADO\cfdis.cer"
            _rutaSatKey = "C:\VelvalorSistemas\CFDIS\5965453257\CERTIFICADO\cfdis.key"
            _rutaXML = "C:\VelvalorSistemas\CFDIS\5965453257\2019\SEM01\XML"
            _contraKey = "12345678a"


        End If

        ' Shows the certificate folder by removing "\cfdis.key" from the key path; if the path has
        ' no such ending, it is shown as it stands.
        cRutaArchivosSAT.Text = _rutaSatKey.Replace("\cfdis.key", "")
        cRutaRecibos.Text = _rutaXML

    End Sub

    Private Sub buttonSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSalir.Click
        Me.Close()
    End Sub

    Private Sub buttonSellar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSellar.Click

        ' Each failed check shows a message, writes the marker file and returns before any XML is
        ' changed. The marker path is the key path without "CERTIFICADO\cfdis.key": for example,
        ' "C:\A\CERTIFICADO\cfdis.key" gives "C:\A\" with the file name added. Any other key path
        ' gets the name appended unchanged.
        If Not IO.File.Exists(_rutaSatCer) Then
            MessageBox.Show("El certificado no existe favor de revisar, no se sellaron los CFDs. Ruta:" & _rutaSatCer, "No existe el certificado")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Return
        End If

        If Not IO.File.Exists(_rutaSatKey) Then
            MessageBox.Show("El archivo llave no existe favor de revisar, no se sellaron los CFDs", "No existe el archivo llave")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")

            Return
        End If

        ' These relative paths resolve against the process's current directory.
        If Not IO.File.Exists(".\XSLT\CadOri_3_2.xslt") Then
            MessageBox.Show("No se encontro el componente ""CadOri_3_2.xslt"" para la generacion de la cadena original", "Error de configuración")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Return
        End If

        If Not IO.File.Exists(".\XSLT\cadenaoriginal_3_3.xslt") Then
            MessageBox.Show("No se encontro el componente ""cadenaoriginal_3_3.xslt"" para la generacion de la cadena original", "Error de configuración")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Return
        End If


        If Not IO.File.Exists(".\OpenSSL\openssl.exe") Then
            MessageBox.Show("No se encontro el componente ""openssl"" para el sellado", "Error de configuración")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Return
        End If

        ' Throws if the XML folder does not exist; on Windows the "*.XML" pattern matches without
        ' regard to case.
        Dim MisArchivos() As String = System.IO.Directory.GetFiles(_rutaXML, "*.XML")

        If MisArchivos.Length < 1 Then
            MessageBox.Show("No se encontraron archivos para sellar en el directorio " & _rutaXML, "No se sello ningun archivo")
            System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
            Return
        End If


        Dim cadenaSellada As String = ""
        Dim cadenaOriginal As String = ""
        Dim certificado() As String = {}
        Dim selloCorrecto As Boolean = False
        Dim sellosCreados As Integer = 0
        Dim sellosErroneos As Integer = 0
        Dim cRutaArchivoXML As String = ""
        Dim cVersionXML As String = ""
        ' The bar counts files started, so it stops short of the maximum when the loop exits
        ' early.
        progressBarTotal.Maximum = MisArchivos.Length
        progressBarTotal.Value = 0

        ' ModificaXML reads the result by index: 0 is the serial number, 1 is the certificate text
        ' and 2 is the RFC that is compared with the Emisor's Rfc.
        certificado = ExtraerCertificado.Extraer_certificado(_rutaSatCer)

        Dim archivoLeido As String
        For Each archivoLeido In MisArchivos

            ' Reset for each file, so the summary after the loop describes only the last file
            ' handled.
            cadenaOriginal = ""
            cRutaArchivoXML = Convert.ToString(archivoLeido)
            progressBarTotal.Value = progressBarTotal.Value + 1
            If cRutaArchivoXML.Length > 0 Then
                groupBoxAvance.Text = "Avance: Procesando archivo: " + cRutaArchivoXML.Replace(_rutaXML + "\", "")
                ' Rewrites the file on disk, replacing listed characters with numeric character
                ' references before it is parsed.
                ModificaXML.QuitarCaracteresRaros(cRutaArchivoXML)

                ' "3.3" and "4.0" have their own branches; any other value falls to the last
                ' branch.
                cVersionXML = CStr(Cadena_Original.TipoCFDI_V2(cRutaArchivoXML))
                If cVersionXML = "3.3" Then
                    ' Saves NoCertificado and Certificado before the original string is built from
                    ' the saved file. A false result means the RFCs differ, and that stops the
                    ' whole batch.
                    selloCorrecto = ModificaXML.ModificaCFDI_3_3(cRutaArchivoXML, certificado)
                    If selloCorrecto Then
                        cadenaOriginal = Cadena_Original.GeneradorCadenasCFDI33_V12(cRutaArchivoXML, _rutaXML)
                        If cadenaOriginal.Length > 0 Then
                            ' Only &amp; is turned back into & before signing; other entities pass
                            ' through unchanged.
                            cadenaOriginal = cadenaOriginal.Replace("&amp;", "&")
                            ' An empty signature stops the batch; the summary then reports a key
                            ' password problem.
                            cadenaSellada = ExtraerCertificado.Sellar256(_rutaSatKey, _contraKey, cadenaOriginal)
                            If cadenaSellada.Length > 0 Then
                                selloCorrecto = ModificaXML.ModificaCFDI_3_3_PonerSello(cRutaArchivoXML, cadenaSellada)
                                If selloCorrecto Then
                                    sellosCreados = sellosCreados + 1
                                Else
                                    sellosErroneos = sellosErroneos + 1
                                End If
                            Else
                                sellosErroneos = sellosErroneos + 1
                                Exit For
                            End If
                        Else
                            ' An empty original string counts as an error, but the loop continues
                            ' with the next file.
                            sellosErroneos = sellosErroneos + 1
                        End If
                    Else
                        sellosErroneos = sellosErroneos + 1
                        Exit For
                    End If
                ElseIf cVersionXML = "4.0" Then
                    ' Reuses the 3.3 routines, which write the same capitalised Rfc,
                    ' NoCertificado, Certificado and Sello attributes.
                    selloCorrecto = ModificaXML.ModificaCFDI_3_3(cRutaArchivoXML, certificado)
                    If selloCorrecto Then
                        cadenaOriginal = Cadena_Original.GeneradorCadenasCFDI4_0(cRutaArchivoXML, _rutaXML)
                        If cadenaOriginal.Length > 0 Then
                            cadenaOriginal = cadenaOriginal.Replace("&amp;", "&")
                            cadenaSellada = ExtraerCertificado.Sellar256(_rutaSatKey, _contraKey, cadenaOriginal)
                            If cadenaSellada.Length > 0 Then
                                selloCorrecto = ModificaXML.ModificaCFDI_3_3_PonerSello(cRutaArchivoXML, cadenaSellada)
                                ' Runs whether or not the seal was written. An XML parser reads
                                ' &apos; back as an apostrophe, so attribute values keep their
                                ' meaning.
                                ModificaXML.QuitarApostrofe(cRutaArchivoXML)
                                If selloCorrecto Then
                                    sellosCreados = sellosCreados + 1
                                Else
                                    sellosErroneos = sellosErroneos + 1
                                End If
                            Else
                                sellosErroneos = sellosErroneos + 1
                                Exit For
                            End If
                        Else
                            sellosErroneos = sellosErroneos + 1
                        End If
                    Else
                        sellosErroneos = sellosErroneos + 1
                        Exit For
                    End If
                Else
                    ' cadenaOriginal is still empty at this point after the reset at the top of
                    ' the loop, so a file with any other version is counted as an error and the
                    ' loop moves on.
                    If cadenaOriginal.Length > 0 Then
                        cadenaOriginal = cadenaOriginal.Replace("&amp;", "&")
                        cadenaSellada = ExtraerCertificado.Sellar2(_rutaSatKey, _contraKey, cadenaOriginal)
                        If cadenaSellada.Length > 0 Then
                            selloCorrecto = ModificaXML.Modifica2(cRutaArchivoXML, certificado, cadenaSellada)
                            If selloCorrecto Then
                                sellosCreados = sellosCreados + 1
                            Else
                                sellosErroneos = sellosErroneos + 1
                                Exit For
                            End If
                        Else
                            sellosErroneos = sellosErroneos + 1
                            Exit For
                        End If
                    Else
                        sellosErroneos = sellosErroneos + 1
                    End If
                End If
            End If
        Next

        ' selloCorrecto holds the outcome of the last file processed, or of the file that stopped
        ' the loop, not of the whole batch. An original string left without its seal means the key
        ' could not sign it.
        If (selloCorrecto And cadenaOriginal.Length = 0) Or (cadenaOriginal.Length > 0 And cadenaSellada.Length > 0) Then
            ' cadenaSellada is not reset for each file, so a signature from an earlier file can
            ' still make the condition above true.
            If sellosCreados > 0 Then
                MessageBox.Show("Se termino de sellar los archivos. Le falta mandarlos al PAC a que los timbre" + Chr(13) + Chr(10) + "ARCHIVOS SELLADOS " + sellosCreados.ToString + Chr(13) + Chr(10) + "ARCHIVOS ERRONEOS " + sellosErroneos.ToString, "Sellar recibos")
            Else
                MessageBox.Show("Error al sellar los recibos." + Chr(13) + Chr(10) + "ARCHIVOS ERRONEOS " + sellosErroneos.ToString, "Error al sellar los recibos")
            End If
        ElseIf cadenaSellada.Length = 0 And cadenaOriginal.Length > 0 Then
            MessageBox.Show("Error al sellar los recibos. La contraseña de la llave es incorrecta, favor de verificar la configuración.", "Error al sellar los recibos")
        Else
            ' For example, if the last file fails the RFC check, selloCorrecto is False and
            ' cadenaOriginal is empty, so this message appears even when earlier files were
            ' sealed.
            MessageBox.Show("Error en el certificado seleccionado no corresponde a la empresa.", "Error en el certificado")
        End If

        ' The marker file is also written after a completed run, not only when a check fails.
        System.IO.File.WriteAllText(_rutaSatKey.Replace("CERTIFICADO\cfdis.key", "") + "SelloVelvalor.txt", "Sellando CFDs Velvalor")
        ' Has no visible effect in three-argument mode, where the button stays hidden.
        buttonSalir.Enabled = True

    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Sealing starts as soon as the form first appears, with the values Load set. Its message
        ' boxes block until dismissed, and the form then closes.
        buttonSellar_Click(sender, e)
        Me.Close()
    End Sub

    Private Sub groupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles groupBox3.Enter

    End Sub
End Class
