Imports System.Data.SqlClient
Imports System.IO

Partial Public Class Form1

    Dim _ms As IO.MemoryStream
    Dim _Fs As FileStream
    Dim _By() As Byte = Nothing
    ''' <summary>
    ''' Root folder taken from the first argument field; every path is built by appending "CFDIS\"
    ''' or a file name directly, so it must end with a backslash.
    ''' </summary>
    Dim _Path As String = ""
    Dim _nameXml As String
    Dim _namePdf As String
    Dim _nameQr As String
    Dim _parameter As String
    Dim _sqlString As String = ""
    ''' <summary>
    ''' Set once in Form1_Load and sent as SQL parameters for every file processed in the run.
    ''' </summary>
    Dim _tiponom As String = ""
    Dim _fecha As String = ""
    Dim _usuario As String = ""
    ''' <summary>
    ''' Only the first three characters after the fourth pipe are kept, so "PNG|x" yields "PNG".
    ''' </summary>
    Dim _FileExt As String = ""

    Public Sub Main(ByVal empresa As String)

    End Sub

#Region "PRUEBA FUNCION RESGUARDOS"

    ''' <summary>
    ''' Peels one pipe-terminated field off the front of the argument at a time. Each of the first
    ''' four fields must be followed by a pipe: with none, InStr returns 0 and Substring gets a
    ''' length of -1, which throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim term As Integer = 0
        Dim valDivisor As Integer = 0
        If My.Application.CommandLineArgs.Count > 0 Then
            ' Quote marks are removed because a path containing spaces is passed quoted.
            _parameter = My.Application.CommandLineArgs(0).Replace("""", "").Trim()

            ' InStr is 1-based, so the pipe position also equals the field length plus one. For
            ' "C:\D\|ORD|20130101|admin|PNG" it returns 6, and Substring(0, 5) gives "C:\D\".
            valDivisor = InStr(1, _parameter, "|")
            _Path = _parameter.Substring(term, valDivisor - 1)

            Dim length = _parameter.Length

            ' Drops the field and its pipe. Continuing the example, Substring(6, 28 - 6) leaves
            ' "ORD|20130101|admin|PNG".
            _parameter = _parameter.Substring(valDivisor, length - valDivisor)
            valDivisor = InStr(1, _parameter, "|")
            _tiponom = _parameter.Substring(term, valDivisor - 1)

            length = _parameter.Length

            _parameter = _parameter.Substring(valDivisor, length - valDivisor)
            valDivisor = InStr(1, _parameter, "|")
            _fecha = _parameter.Substring(term, valDivisor - 1)

            length = _parameter.Length

            _parameter = _parameter.Substring(valDivisor, length - valDivisor)
            valDivisor = InStr(1, _parameter, "|")
            _usuario = _parameter.Substring(term, valDivisor - 1)

            length = _parameter.Length

            _parameter = _parameter.Substring(valDivisor, length - valDivisor)

            _FileExt = _parameter.Substring(0, 3)


            ' Centers the form on the primary screen's working area, which excludes the taskbar.
            Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
            Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2

        Else
            ' Without an argument there is no path or key data, so the form closes before Shown
            ' can start the backup.
            MsgBox("No se puede ejecutar.")
            Me.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Processes every *.XML in the CFDIS subfolder. A file is stored only when its PDF twin
    ''' exists. Missing files are listed in the error text, and the first exception ends the whole
    ''' loop.
    ''' </summary>
    Private Sub SaveAllFiles()
        ' Searches only the top folder, not subfolders.
        Dim filepathstringExt() As String = IO.Directory.GetFiles(_Path + "CFDIS\", "*.XML")

        Dim existeNomina As String = ""
        Dim terminoArchivo As Integer = 0
        Dim serial As String = ""
        Dim terminoSerial As Boolean = False

        Dim ayo As String
        Dim nomina As String
        Dim periodo As Integer
        Dim sqlString As String

        Dim sempresa As String

        Dim errores As String = ""
        Dim fileNameXML As Boolean = True
        Dim fileNamePDF As Boolean = True
        Dim E2 As Boolean = True

        ' The maximum counts all XML files, but the bar advances only for files actually saved, so
        ' it may not reach the end.
        ProgressBar1.Maximum = filepathstringExt.Length

        ' An old error file is deleted first, so its presence at the end reflects only this run.
        If File.Exists(_Path + "ERRORESRESGUARDOAPSI.TXT") Then
            Kill(_Path + "ERRORESRESGUARDOAPSI.TXT")
        End If

        Try

            For Each archivo As String In filepathstringExt

                Dim NumDigito As String


                ' The ".XML" removal is case-sensitive, so a file ending in ".xml" keeps its
                ' extension in fileName.
                Dim fileName As String = Path.GetFileName(archivo.Replace(_Path + "CFDIS\", ""))
                fileName = fileName.Replace(".XML", "")
                Dim longitud As Integer = fileName.Length
                terminoSerial = False
                serial = ""

                ' A dash at index 2 means a one-character company code. For
                ' "E2-XEXX010101HDFXXX09-833-ORD232013", sempresa is "2" and the serial starts at
                ' index 22. Otherwise the company code is two characters and the serial starts one
                ' position later.
                If fileName.Substring(2, 1) = "-" Then
                    sempresa = fileName.Substring(1, 1)
                    terminoArchivo = 22
                Else
                    sempresa = fileName.Substring(1, 2)
                    terminoArchivo = 23
                End If

                ' Collects characters up to the next dash, giving "833" in the example. A serial
                ' with no dash after it runs the index to longitud, where Substring throws.
                For i As Integer = terminoArchivo To longitud
                    If fileName.Substring(i, 1) = "-" Then
                        terminoSerial = True
                        Exit For
                    End If
                    If terminoSerial = False Then
                        serial = serial + fileName.Substring(i, 1)
                    End If
                Next

                Label1.Text = "Procesando archivo: " + fileName
                ' Forces the label to repaint, since the loop runs on the UI thread and messages
                ' are not pumped.
                Refresh()

                If File.Exists(_Path + "CFDIS\" + fileName + ".XML") Then

                    fileNameXML = True
                Else
                    fileNameXML = False
                    errores = errores + "No se encontro el archivo: " + _Path + "CFDIS\" + fileName + ".XML" & vbCrLf
                End If
                If File.Exists(_Path + "CFDIS\" + fileName + ".PDF") Then
                    fileNamePDF = True
                Else
                    fileNamePDF = False
                    errores = errores + "No se encontro el archivo: " + _Path + "CFDIS\" + fileName + ".PDF" & vbCrLf
                End If


                ' E2 is never changed, so this reduces to both files being present.
                If fileNameXML And fileNamePDF And E2 Then

                    ' The key sits at the end of the name. In the 35-character example, index 32
                    ' is "0", so the else branch reads year "2013" at 31, nomina "ORD" at 26 and
                    ' period 23 at 29. A dash at longitud-3 marks a trailing
                    ' dash-plus-two-character suffix, which shifts every offset left by three.
                    NumDigito = fileName.Substring(longitud - 3, 1)

                    If NumDigito = "-" Then
                        ayo = fileName.Substring(longitud - 7, 4)
                        nomina = fileName.Substring(longitud - 12, 3)
                        periodo = Convert.ToInt32(fileName.Substring(longitud - 9, 2))
                    Else
                        ayo = fileName.Substring(longitud - 4, 4)
                        nomina = fileName.Substring(longitud - 9, 3)
                        periodo = Convert.ToInt32(fileName.Substring(longitud - 6, 2))
                    End If

                    ' sempresa, serial and ayo must be numeric, or Convert.ToInt32 throws and the
                    ' catch ends the run.
                    Dim x() As Hashtable = Data.FilesBinary.ObtieneBuscaReciboCFDI(Convert.ToInt32(sempresa), Convert.ToInt32(serial), nomina, periodo, Convert.ToInt32(ayo), _tiponom)
                    If IsArray(x) AndAlso x.Length > 0 Then
                        existeNomina = x(0).Item("Existe")
                    End If

                    ' An existing record gets only its two file columns replaced. Otherwise a full
                    ' row is inserted with serial fixed at 1.
                    If existeNomina = "S" Then
                        sqlString = " UPDATE dbo.CFDI " & _
                                                 "SET fileXml=@fileXml," & _
                                                    "filePdf=@filePdf " & _
                                 "WHERE" & _
                                     " empresa = " + sempresa & _
                                     " AND codigo=" + serial & _
                                     " AND ayo_operacion=" + ayo & _
                                     " AND nomina= @nomina" & _
                                     " AND periodo=" + periodo.ToString & _
                                     " AND tiponom=@tiponom"

                    Else

                        sqlString = "INSERT INTO dbo.CFDI( " & _
                                       "empresa , " & _
                                       "codigo , " & _
                                       "tiponom , " & _
                                       "nomina , " & _
                                       "periodo , " & _
                                       "ayo_operacion , " & _
                                       "serial , " & _
                                       "fileXml , " & _
                                       "nameXml , " & _
                                       "filePdf , " & _
                                       "namePdf , " & _
                                       "fecha , " & _
                                       "usuario) " & _
                           "VALUES(" + sempresa + "," & serial & ",@tiponom,@nomina," & _
                                       periodo.ToString & "," & _
                                       ayo & ",1,@fileXml," & _
                                       "@nameXml," & _
                                       "@filePdf," & _
                                       "@namePdf," & _
                                       "@fecha," & _
                                       "@usuario)"


                    End If

                    ' One connection is opened and closed per file. An exception here aborts the
                    ' remaining files.
                    SaveFiles(sqlString, fileName, nomina)

                    ProgressBar1.Value += 1

                End If
                Label1.Text = ""
            Next
            ' The marker file is written on both success and failure, so it only shows that a run
            ' finished.
            File.WriteAllText(_Path + "RESGUARDOAPSI.TXT", "Resguardo")

        Catch ex As Exception
            MsgBox("Ocurrio un error y no se pudo completar la acción.")
            File.WriteAllText(_Path + "RESGUARDOAPSI.TXT", "Resguardo")
            ' Replaces any accumulated missing-file lines with the exception message.
            errores = ex.Message
        End Try

        If errores.Length > 0 Then
            File.WriteAllText(_Path + "ERRORESRESGUARDOAPSI.TXT", errores)
        End If

        ' Decides the final message by whether the error file exists on disk, not by the errores
        ' variable.
        If File.Exists(_Path + "ERRORESRESGUARDOAPSI.TXT") Then
            MsgBox("Se detectaron errores por favor de revizar, Archivo: " + _Path + "ERRORESRESGUARDOAPSI.TXT")
        Else
            MsgBox("El proceso se completo correctamente.")
        End If

    End Sub

    ''' <summary>
    ''' Returns the whole file as a byte array sized from the stream length. Files of 2 GB or more
    ''' overflow Convert.ToInt32.
    ''' </summary>
    Private Function CargaArchivo(ByVal filename As String) As Byte()
        Try
            ' This Using variable is local and hides the form's _Fs field of the same name.
            Using _Fs As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
                Dim lon As Int32 = Convert.ToInt32(_Fs.Length)
                Dim _buffer(lon - 1) As Byte
                _Fs.Read(_buffer, 0, lon)
                Return _buffer
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Binds the file contents and the run-wide values as parameters for the statement built by
    ''' SaveAllFiles. The UPDATE text uses only some of these parameters, and SQL Server ignores the
    ''' others.
    ''' </summary>
    Private Sub SaveFiles(ByVal sqlString As String, ByVal fileName As String, ByVal nomina As String)

        Dim sqlconexion As New SqlConnection(Configuration.ConnectionString)

        Dim _imageXml() As Byte = Nothing
        Dim _imagePdf() As Byte = Nothing
        Dim _imageQr() As Byte = Nothing
        Dim nNameXml As String
        Dim nNamePdf As String
        Dim nNameQr As String

        Dim sqlcomm As SqlCommand
        nNameXml = fileName & ".XML"
        nNamePdf = fileName & ".PDF"
        nNameQr = fileName & "." & _FileExt

        sqlcomm = New SqlCommand(sqlString, sqlconexion)

        _imageXml = CargaArchivo(_Path + "CFDIS\" + nNameXml)
        ' AddWithValue infers varbinary from the Byte() value.
        sqlcomm.Parameters.AddWithValue("@fileXml", _imageXml)

        _imagePdf = CargaArchivo(_Path + "CFDIS\" + nNamePdf)
        sqlcomm.Parameters.AddWithValue("@filePdf", _imagePdf)

        sqlcomm.Parameters.AddWithValue("@nameXml", nNameXml)
        sqlcomm.Parameters.AddWithValue("@namePdf", nNamePdf)
        sqlcomm.Parameters.AddWithValue("@nomina", nomina)
        sqlcomm.Parameters.AddWithValue("@tiponom", _tiponom)
        sqlcomm.Parameters.AddWithValue("@fecha", _fecha)
        sqlcomm.Parameters.AddWithValue("@usuario", _usuario)

        ' The connection is opened only after both files are read, so a read failure never leaves
        ' it open.
        sqlconexion.Open()
        sqlcomm.ExecuteNonQuery()
        sqlconexion.Close()
    End Sub


    ''' <summary>
    ''' Fetches one fixed record through Data.FilesBinary.ObtieneRecuperaCFDI and writes its XML,
    ''' PDF and second file into _Path, using the names stored with the record.
    ''' </summary>
    Public Sub RestoreFiles()

        Dim nombreArchivoSalida As String
        Dim Nombre As String

        Dim x() As Hashtable = Data.FilesBinary.ObtieneRecuperaCFDI(1, 1, "ORD", 1, 2013)
        _Path = "C:\Programas\VBasic\RecuperarCFDIS\WindowsApplication1\bin\Debug\Documentos"
        If IsArray(x) AndAlso x.Length > 0 Then

            Dim datos() As Byte = CType(x(0)("fileXml"), Byte())

            Nombre = x(0)("nameXml")

            ' The XML bytes are first written to a ".txt" temporary file. They are then read back
            ' as text so they can be rewritten through EscribeXml, and the temporary file is
            ' deleted afterwards.
            nombreArchivoSalida = _Path + "\" + Nombre + ".txt"
            Nombre = _Path + "\" + Nombre

            _Fs = New FileStream(nombreArchivoSalida, FileMode.Create, FileAccess.Write)
            _Fs.Write(datos, 0, datos.Length)
            _Fs.Close()
            _Fs.Dispose()
            Dim fileXML As String = LeerArchivoXML(nombreArchivoSalida)
            EscribeXml(Nombre, fileXML)
            Kill(nombreArchivoSalida)

            ' PDF and fileQr bytes are written unchanged under their stored names.
            datos = x(0)("filePdf")
            Nombre = x(0)("namePdf")
            Nombre = _Path + "\" + Nombre
            _Fs = New FileStream(Nombre, FileMode.Create, FileAccess.Write)
            _Fs.Write(datos, 0, datos.Length)
            _Fs.Close()
            _Fs.Dispose()

            datos = x(0)("fileQr")
            Nombre = x(0)("nameQr")
            Nombre = _Path + "\" + Nombre
            _Fs = New FileStream(Nombre, FileMode.Create, FileAccess.Write)
            _Fs.Write(datos, 0, datos.Length)
            _Fs.Close()
            _Fs.Dispose()

        End If

    End Sub


    ''' <summary>
    ''' Reads a whole file as a string. StreamReader detects a byte order mark and otherwise decodes
    ''' as UTF-8.
    ''' </summary>
    Public Shared Function LeerArchivoXML(ByVal archivoXML As String) As String

        Dim lectorXML As System.IO.StreamReader
        Dim contenidoXML As String

        Dim archivoLeer As System.IO.Stream = IO.File.Open(archivoXML, IO.FileMode.Open)
        lectorXML = New IO.StreamReader(archivoLeer)

        contenidoXML = lectorXML.ReadToEnd()
        archivoLeer.Close()

        Return contenidoXML

    End Function

    ''' <summary>
    ''' Writes the text, then reloads it as XML and saves it back, so the file on disk is
    ''' re-serialized by XmlDocument.
    ''' </summary>
    Public Shared Sub EscribeXml(ByVal fileXML As String, ByVal fileXmlContenido As String)

        System.IO.File.WriteAllText(fileXML, fileXmlContenido)

        Dim Xml As New System.Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the
        ' document.
        Xml.XmlResolver = Nothing

        ' Malformed XML throws XmlException here, after the raw text has already been written.
        Xml.Load(fileXML)
        Xml.Save(fileXML)

    End Sub


#End Region

#Region "FUNCIONES NO USADAS"
    ''' <summary>
    ''' Writes the first fetched record's XML to fixed paths under .\Documentos, using the same
    ''' temporary-file round trip as RestoreFiles.
    ''' </summary>
    Private Sub Doc_Recuperar(ByVal Nombre As String)

        Dim nombreArchivoSalida As String
        Dim archivoRecuperar As String

        Dim x() As Hashtable = Data.FilesBinary.ObtieneRecuperaCFDI(1, 1, "ORD", 1, 2013)
        If IsArray(x) AndAlso x.Length > 0 Then

            nombreArchivoSalida = ".\Documentos\DocumentoPrueba.txt"
            archivoRecuperar = ".\Documentos\DocumentoPrueba2.xml"

            Dim datos() As Byte = CType(x(0)("fileXml"), Byte())



            _Fs = New FileStream(nombreArchivoSalida, FileMode.Create, FileAccess.Write)
            _Fs.Write(datos, 0, datos.Length)
            _Fs.Close()
            _Fs.Dispose()
            Dim fileXML As String = LeerArchivoXML(nombreArchivoSalida)
            EscribeXml(archivoRecuperar, fileXML)
        End If

        MsgBox("Fin")

    End Sub
    ''' <summary>
    ''' Reads one fixed XML file into _By and passes it to Data.FilesBinary.AddCFDI with fixed key
    ''' values.
    ''' </summary>
    Private Sub Doc_Almacenar(ByVal Origen As String, ByVal Nombre As String)

        Dim sqlconexion As New SqlConnection("Servidor = dbserver.example\sql2008r2; Database = dbDraralio_CFDIS; User Id = sa, contraseña = YOUR_PASSWORD;")
        sqlconexion.Open()

        ' Apri el archivo en un flujo 
        _Fs = New FileStream("C:\VelvalorSistemas\CFDIS\A000000000\2013\QNA23\XML\E2-XEXX010101HDFXXX09-833-ORD232013.XML", FileMode.Open, FileAccess.Read)

        ReDim _By(_Fs.Length)
        _Fs.Read(_By, 0, _Fs.Length)

        ' Ingresa los nombres de las tablas y los valores en la tabla
        Data.FilesBinary.AddCFDI(1, 100010, 3, "ORD", 66, 2013, 1, _By)

        _Fs.Close()
        _Fs.Dispose()
    End Sub


    ''' <summary>
    ''' Builds an INSERT into CFDIS with fixed key values and loads one fixed XML file into _By.
    ''' </summary>
    Private Sub Save()
        Dim sqlconexion As New SqlConnection("Server=dbserver.example\sql2008r2;Database=dbDraralio_CFDIS;User Id=sa;Password=YOUR_PASSWORD;")
        sqlconexion.Open()
        Dim sqlcomm As New SqlCommand("INSERT INTO CFDIS (empresa , codigo ,tiponom ,nomina ,periodo ,ayo_operacion ,serial ,fileXml ) VALUES(1,1,1,'ORD',66,2013,1,@image)", sqlconexion)
        Dim sqlpara As New SqlParameter("@image", SqlDbType.VarBinary)

        ' Apri el archivo en un flujo 
        _Fs = New FileStream("C:\VelvalorSistemas\CFDIS\A000000000\2013\QNA23\XML\E2-XEXX010101HDFXXX09-833-ORD232013.XML", FileMode.Open, FileAccess.Read)
        ReDim _By(_Fs.Length)
        _Fs.Read(_By, 0, _Fs.Length)


        sqlpara.Value = _By.ToArray
        sqlcomm.ExecuteNonQuery()

        sqlconexion.Close()
        ' Cierra todas las operaciones.
        _Fs.Close()
        _Fs.Dispose()

    End Sub

    Private Sub SaveFile()
        Dim sqlString As String = ""
        Dim sqlconexion As New SqlConnection("Server=dbserver.example\sql2008r2;Database=dbDraralio_CFDIS;User Id=sa;Password=YOUR_PASSWORD;")

        Dim archivo As New FileInfo("C:\Programas\VBasic\RecuperarCFDIS\WindowsApplication1\bin\Debug\Originales\Documento.pdf")
        Dim archivoFS As FileStream = archivo.OpenRead
        Dim tam As Long = archivoFS.Length
        Dim imagenBinaria(tam) As Byte
        Dim Comando As SqlCommand
        archivoFS.Read(imagenBinaria, 0, tam)
        archivoFS.Close()

        sqlString = "exec dbo.Actualizar_ReciboCFDI 1,1,1,'ORD',1,2013,1,@fileXml," & _
                                           "@filePdf," & _
                                           "@fileQr," & _
                                           "'20130101'," & _
                                           "'administrador'," & _
                                           "@nameXml," & _
                                           "@namePdf," & _
                                           "@nameQr"



        Comando = New SqlCommand(sqlString, sqlconexion)

        Comando.Parameters.AddWithValue("@fileXml", imagenBinaria)
        Comando.Parameters.AddWithValue("@filePdf", "")
        Comando.Parameters.AddWithValue("@fileQr", "")
        Comando.Parameters.AddWithValue("@nameXml", "Documento.xml")
        Comando.Parameters.AddWithValue("@namePdf", "")
        Comando.Parameters.AddWithValue("@nameQr", "")

        sqlconexion.Open()
        Comando.ExecuteNonQuery()

        sqlconexion.Close()

    End Sub
#End Region


    ''' <summary>
    ''' Runs the whole backup synchronously, then closes the form, which ends the application.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SaveAllFiles()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts the backup automatically once the form is first displayed, with no user click needed.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Button1_Click(sender, e)
    End Sub
End Class
