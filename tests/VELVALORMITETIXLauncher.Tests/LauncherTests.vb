Imports VELVALOR.MITETIX.Launcher

Public Class LauncherTests

    Const Refusal As String = "Por favor, seleccione al menos una empresa y un año para visualizar información."

    ' Jobs 1, 2 and 4 in one run: config.ini, script v1.0 and Qlik's cnx.cfg; companies without coordinates
    ' found by Places text search, or else by Geocoding of their address (no place id then), through the
    ' Google stand-in named in config.ini; Qlik Sense Desktop started, loading through that connection.
    <Fact>
    Public Sub Jobs1_2_4_ScriptQlikConnectionGeocodingAndQlikSense()
        ResetDatabase({"1|Parque Fundidora|Av. Fundidora 501|Obrera|Monterrey", "2|Ferretería Norte|Hidalgo 2300|Obispado|Monterrey"}, {1, 2023, 2}, {2, 2024, 3})
        Dim home = RunLauncher(qlikInstalled:=True)
        Dim line = QlikLog(home)

        Assert.Equal("OLEDB CONNECT TO [Provider=SQLOLEDB.1;Persist Security Info=True;User ID=sa;Password=velvalor;Initial Catalog=VELVALOR;Data Source=127.0.0.1];",
                     File.ReadAllText(Path.Combine(home, "Qlik", "Sense", "Apps", "cnx.cfg")).Trim())
        Assert.Equal(3, CInt(Sql("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'empresas' AND LOWER(COLUMN_NAME) IN ('latitud', 'longitud', 'googleplaceid')")))
        Assert.Equal(5, CInt(Sql("SELECT COUNT(*) FROM qlik_kardex_anual")))

        Assert.Equal(25.678612, CDbl(Sql("SELECT latitud FROM empresas WHERE empresa = 1")), 6)
        Assert.Equal(-100.284834, CDbl(Sql("SELECT longitud FROM empresas WHERE empresa = 1")), 6)
        Assert.Equal("ChIJ6261526e32df5c9f429c832", Sql("SELECT googlePlaceId FROM empresas WHERE empresa = 1"))
        Assert.Equal(25.676523, CDbl(Sql("SELECT latitud FROM empresas WHERE empresa = 2")), 6)
        Assert.Equal(-100.342158, CDbl(Sql("SELECT longitud FROM empresas WHERE empresa = 2 AND googlePlaceId IS NULL")), 6)

        Assert.Contains("Conexión: 127.0.0.1 / VELVALOR (usuario sa)", line)
        Assert.Contains("5 registros de kardex cargados", line)
    End Sub

    ' Job 3 through frmMain: over 500 000 kardex rows the dialog asks; the ticked company and year go into
    ' script v2.0's filters of the data Qlik reads. Qlik is not installed here, so job 4 says so.
    <Fact>
    Public Sub Job3_LargeKardexAsksForCompanyAndYear()
        ResetDatabase({"1|Uno|a|b|c", "2|Dos|a|b|c"}, {1, 2023, 1}, {1, 2024, 1}, {2, 2023, 1}, {2, 2024, 1})
        For i = 1 To 17
            Sql("INSERT INTO kardex_anual SELECT * FROM kardex_anual")
        Next
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Bin, "home-" & Guid.NewGuid().ToString("N")))

        ' Started as users start it (its Main, in a domain based on its folder), with the dialog driven there.
        Dim domain = AppDomain.CreateDomain("launcher", Nothing, New AppDomainSetup With {.ApplicationBase = Bin.TrimEnd("/"c) & "/"})
        Dim driver = CType(domain.CreateInstanceAndUnwrap(GetType(DialogDriver).Assembly.FullName, GetType(DialogDriver).FullName, False, 0, Nothing, {"2 - Dos", "2023"}, Nothing, Nothing), DialogDriver)
        domain.ExecuteAssembly(Path.Combine(Bin, "VELVALORMITETIXLauncher.exe"))
        Assert.Equal({"No esta instalado el componente."}, driver.Messages)
        AppDomain.Unload(domain)
        Assert.Equal(131072, CInt(Sql("SELECT COUNT(*) FROM qlik_kardex_anual")))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM qlik_kardex_anual WHERE empresa <> 2 OR ayo_operacion <> 2023")))
        Assert.Equal(2, CInt(Sql("SELECT SUM(empresa) FROM qlik_empresas")))
        Assert.Equal(2023, CInt(Sql("SELECT MAX(ayo_operacion) FROM qlik_ayos")))
    End Sub

    ' Job 1 on a database without the kardex table: script v1.0 stops at its view, and the launcher says so.
    <Fact>
    Public Sub Job1_AScriptThatFailsIsShown()
        ResetDatabase({"1|Uno|a|b|c"})
        Sql("DROP TABLE kardex_anual")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Bin, "home-" & Guid.NewGuid().ToString("N")))

        Dim domain = AppDomain.CreateDomain("launcher", Nothing, New AppDomainSetup With {.ApplicationBase = Bin.TrimEnd("/"c) & "/"})
        Dim driver = CType(domain.CreateInstanceAndUnwrap(GetType(DialogDriver).Assembly.FullName, GetType(DialogDriver).FullName, False, 0, Nothing, New Object() {Nothing, Nothing}, Nothing, Nothing), DialogDriver)
        domain.ExecuteAssembly(Path.Combine(Bin, "VELVALORMITETIXLauncher.exe"))
        Assert.StartsWith("Existió un error al configurar la aplicación.", driver.Messages.First())
        AppDomain.Unload(domain)
    End Sub

    ' The dialog refuses Siguiente and closing until one company and one year are ticked.
    <Fact>
    Public Sub Dialog_RefusesWithoutCompanyAndYear()
        ResetDatabase({"1|Uno|a|b|c"}, {1, 2023, 2})
        Using driver As New DialogDriver(), dialog As New FrmEmpresaAño With {._dbCnxStr = CnxStr()}
            dialog.Show()
            Siguiente(dialog)
            Tick(dialog, "CheckedListBox1", "1 - Uno")
            dialog.Close()
            Assert.True(dialog.Visible)
            Assert.Equal({Refusal, Refusal}, driver.Messages)
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'qlik_kardex_anual'")))

            Tick(dialog, "CheckedListBox2", "2023")
            dialog.Close()
            Assert.False(dialog.Visible)
        End Using
    End Sub

End Class
