' Lists the companies and operation years found in the database and lets the user check some of
' each. It shows the row count and an estimated load time for the checked pairs. On Next it runs
' an embedded SQL script batch by batch, with the checked selection spliced into placeholders. On
' load, LlenarGrid fills both lists and a "company:year" count cache, which TotalRegistros reads
' whenever checks change. _dbCnxStr must be set before the form loads, and the form will not close
' until at least one company and one year are checked.
Imports System.Data.SqlClient
Imports Telerik.WinControls

Public Class FrmEmpresaAño
    ''' <summary>
    ''' Connection string for every query; it must be assigned before Load, because LlenarGrid opens
    ''' a connection with it straight away.
    ''' </summary>
    Public _dbCnxStr As String

    Dim _assembly As System.Reflection.Assembly
    ''' <summary>
    ''' Maps a key "empresa:ayo" to that pair's row count, e.g. "3:2021" to 1500; LlenarGrid
    ''' rebuilds it and TotalRegistros reads it.
    ''' </summary>
    Dim _numeroRegistros As New Collection

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim version As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        ' Math.Abs keeps a negative component, such as -1 for an undefined one, from showing a
        ' minus sign in the label.
        lblVersion.Text = "Ver: 1.0." & Math.Abs(version.Build) & "." & Math.Abs(version.MinorRevision)

        LlenarGrid()
    End Sub

    ''' <summary>
    ''' Runs three queries on one connection, closing each reader before the next command is
    ''' created, because a connection normally allows only one open reader. On error the lists may
    ''' stay partly filled; the connection is closed in Finally either way.
    ''' </summary>
    Private Sub LlenarGrid()
        Dim cnx As New SqlConnection(_dbCnxStr)

        Try
            If cnx.State = ConnectionState.Closed Then cnx.Open()


            'EXTRAER EMPRESAS
            Dim sQuery = "SELECT e.empresa, e.nombre_empresa FROM empresas e ORDER BY e.empresa"

            Dim objCmd = New SqlCommand(sQuery, cnx)
            Dim oReader As SqlDataReader = objCmd.ExecuteReader()


            CheckedListBox1.Items.Clear()
            If oReader.HasRows Then
                Do While oReader.Read()
                    Dim empresa = CInt(oReader("empresa"))
                    Dim nombre_empresa = oReader("nombre_empresa").ToString()

                    ' Text is "code - name"; other methods recover the code by splitting on "-"
                    ' and taking the first piece, so the code must stay first.
                    CheckedListBox1.Items.Add(empresa & " - " & nombre_empresa)
                Loop
            End If
            oReader.Close()

            'EXTRAER AYO
            sQuery = "SELECT ka.ayo_operacion " & _
                     "FROM kardex_anual ka " & _
                     "GROUP BY ka.ayo_operacion " & _
                     "ORDER BY ka.ayo_operacion DESC"

            objCmd = New SqlCommand(sQuery, cnx)
            oReader = objCmd.ExecuteReader()

            CheckedListBox2.Items.Clear()
            If oReader.HasRows Then
                Do While oReader.Read()
                    Dim ayo_operacion = CInt(oReader("ayo_operacion"))

                    ' Years are added as integers and later read back as strings to build cache
                    ' keys and IN lists.
                    CheckedListBox2.Items.Add(ayo_operacion)
                Loop
            End If
            oReader.Close()

            'REGISTROS EMPRESAS/AÑO
            sQuery = "SELECT ka.empresa, ka.ayo_operacion, count(*) as registros " & _
                      "FROM kardex_anual ka " & _
                      "GROUP BY ka.empresa, ka.ayo_operacion " & _
                      "ORDER BY ka.empresa, ka.ayo_operacion DESC"

            objCmd = New SqlCommand(sQuery, cnx)
            oReader = objCmd.ExecuteReader()

            _numeroRegistros = New Collection
            If oReader.HasRows Then
                Do While oReader.Read()
                    ' Key matches the one TotalRegistros builds, e.g. company 3 and year 2021 give
                    ' "3:2021". GROUP BY yields one row per pair, so Add never meets a duplicate
                    ' key.
                    Dim empresa = oReader("empresa") & ":" & oReader("ayo_operacion")
                    Dim cantidad_registros = CInt(oReader("registros"))

                    _numeroRegistros.Add(cantidad_registros, empresa)
                Loop
            End If
            oReader.Close()
        Catch ex As Exception
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            RadMessageBox.Show("Existió un error al cargar la información. " & vbCrLf & ex.Message, " ", MessageBoxButtons.OK, RadMessageIcon.Error)
        Finally
            cnx.Close()
        End Try
    End Sub

    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        TotalRegistros()
    End Sub

    Private Sub CheckedListBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CheckedListBox2.SelectedIndexChanged
        TotalRegistros()
    End Sub

    Private Sub CheckedListBox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck, CheckedListBox2.ItemCheck
        ' ItemCheck fires before the new state is applied, so the total is computed afterwards.
        Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf TotalRegistros))
    End Sub

    ''' <summary>
    ''' Also runs for the Me.Close calls in ExecuteDBScript; those pass, because a valid selection
    ''' was required to get there.
    ''' </summary>
    Private Sub FrmEmpresaAño_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not ValidarSeleccion() Then
            'MENSAJE DE ERROR 
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            RadMessageBox.Show("Por favor, seleccione al menos una empresa y un año para visualizar información.", " ", MessageBoxButtons.OK, RadMessageIcon.Error)

            e.Cancel = True
        End If
    End Sub

    Private Sub btnSiguiente_Click(sender As System.Object, e As System.EventArgs) Handles btnSiguiente.Click
        If ValidarSeleccion() Then
            ExecuteDBScript()
        Else
            'MENSAJE DE ERROR 
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            RadMessageBox.Show("Por favor, seleccione al menos una empresa y un año para visualizar información.", " ", MessageBoxButtons.OK, RadMessageIcon.Error)
        End If
    End Sub

    Private Function ValidarSeleccion() As Boolean
        If CheckedListBox1.CheckedItems.Count > 0 AndAlso CheckedListBox2.CheckedItems.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads the embedded script and appends its lines into a buffer until a line that is "GO" or
    ''' starts with "GO;". It then substitutes the placeholders and executes that buffer as one
    ''' batch. Text after the last separator is accumulated but never executed.
    ''' </summary>
    Private Function ExecuteDBScript() As Boolean
        _assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim reader As New System.IO.StreamReader(_assembly.GetManifestResourceStream("VELVALOR.MITETIX.Launcher.04_Database.Script.v2.0.sql"))
        Dim info As String = reader.ReadToEnd()
        reader.Close()

        Dim sql_scripts As String() = info.Split(Environment.NewLine)

        Dim cnx As New SqlConnection(_dbCnxStr)

        Try
            If cnx.State = ConnectionState.Closed Then cnx.Open()


            Dim sql As New System.Text.StringBuilder
            For Each p_sql In sql_scripts

                If p_sql.Trim.ToUpper.StartsWith("GO;") Or p_sql.Trim.ToUpper = "GO" Then
                    'OBTENER EMPRESAS SELECCIONADAS
                    Dim empresas = New System.Text.StringBuilder
                    ' Rebuilt for every batch from the current checks, which cannot change while
                    ' this loop runs on the UI thread.
                    For Each item As String In CheckedListBox1.CheckedItems
                        If empresas.Length > 0 Then empresas.Append(", ")
                        empresas.Append(item.Split("-")(0).Trim)
                    Next

                    'OBTENER AÑOS SELECCIONADOS
                    Dim year = New System.Text.StringBuilder
                    For Each item As String In CheckedListBox2.CheckedItems
                        If year.Length > 0 Then year.Append(", ")
                        year.Append(item)
                    Next

                    ' For companies 3 and 7 and year 2021, <*1*> becomes "WHERE ka.empresa IN (3,
                    ' 7) AND ka.ayo_operacion IN (2021)". <*2*> and <*3*> get the same lists as
                    ' AND fragments without the table alias.
                    Dim paramString1 As String = "WHERE ka.empresa IN (" & empresas.ToString & ") AND ka.ayo_operacion IN (" & year.ToString & ")"
                    Dim paramString2 As String = " AND empresa IN (" & empresas.ToString & ") AND ayo_operacion IN (" & year.ToString & ") "
                    Dim paramString3 As String = " AND empresa IN (" & empresas.ToString & ") AND ayo_operacion IN (" & year.ToString & ") "


                    'EJECUTAR QUERY
                    Dim objCmd = New SqlCommand(sql.ToString.Replace("<*1*>", paramString1).Replace("<*2*>", paramString2).Replace("<*3*>", paramString3), cnx)
                    objCmd.ExecuteNonQuery()

                    ' Starts a fresh buffer so the next batch does not repeat this one.
                    sql = New System.Text.StringBuilder
                Else
                    'ARMAR QUERY
                    sql.Append(p_sql)
                End If
            Next

            ' Reached only when every batch succeeded.
            Me.Close()

        Catch ex As Exception
            RadMessageBox.SetThemeName("TelerikMetroBlue")
            RadMessageBox.Show("Existió un error al configurar la aplicación. " & vbCrLf & ex.Message, " ", MessageBoxButtons.OK, RadMessageIcon.Error)

            ' The form closes even after a failed batch, leaving earlier batches already applied.
            Me.Close()
        Finally
            cnx.Close()
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Sums the cached count for every checked company × year pair; a pair absent from the cache
    ''' adds zero. With nothing checked in either list the total is 0 and the no-data message shows.
    ''' </summary>
    Private Sub TotalRegistros()
        Dim empresasSeleccionadas As New List(Of String)
        For Each item As String In CheckedListBox1.CheckedItems
            empresasSeleccionadas.Add(item.Split("-")(0).Trim)
        Next

        Dim yearsSeleccionados As New List(Of String)
        For Each item As String In CheckedListBox2.CheckedItems
            yearsSeleccionados.Add(item)
        Next


        Dim registros As Integer = 0

        For Each empresa In empresasSeleccionadas
            For Each year As String In yearsSeleccionados
                If _numeroRegistros.Contains(empresa & ":" & year) Then
                    registros += _numeroRegistros(empresa & ":" & year)
                End If
            Next
        Next

        If registros = 0 Then
            lblMsg.Text = "No existen información de las empresas y años seleccionados."

        Else
            lblMsg.Text = "# de registros: " & String.Format("{0:#,##0}", registros) & ". (Tiempo estimado para carga de datos: "
            ' Assumes 1.5 minutes per million rows, rounded by CInt. For example, 2,500,000 rows
            ' gives 3.75, shown as 4 minutes, while 300,000 rows gives 0.45, which rounds to 0 and
            ' shows "< 1 minuto".
            Dim est_tiempo_int = CInt(1.5 * (registros / 1000000))
            If est_tiempo_int < 1 Then
                lblMsg.Text &= "< 1 minuto)"
            Else
                lblMsg.Text &= est_tiempo_int & " minutos)"
            End If

        End If

    End Sub

End Class
