' Builds the SQL Server connection string for the data calls from the ADO section of an INI file
' resolved against the current working directory.
Imports System.Security.Cryptography
Public Class Configuration

    Protected Friend Shared ReadOnly Property ConnectionString() As String
        Get
            Const iniconfig As String = ".\APSIADO.INI"
            Dim server As String = cIniArray.IniGet(iniconfig, "ADO", "Server", "").Trim()
            Dim password As String = cIniArray.IniGet(iniconfig, "ADO", "PASS", "").Trim()
            Dim user As String = cIniArray.IniGet(iniconfig, "ADO", "USER", "").Trim()
            Dim database As String = cIniArray.IniGet(iniconfig, "ADO", "BD", "").Trim()
            Dim autowindows As String = cIniArray.IniGet(iniconfig, "ADO", "AutoWin", "").Trim()

            ' The target database always carries a suffix, so BD=NOMINA connects to NOMINA_CFDI.
            database = database & "_CFDI"

            ' Only the exact value .T. selects Windows authentication; any other value, including
            ' an empty one, falls through to user and password login.
            If autowindows = ".T." Then
                Return String.Format("Server={1};" & _
                                "Database={0};" & _
                                "Trusted_Connection=True;", database, server)
            Else
                Return String.Format("Data Source={3};" & _
                                "Initial Catalog={2};" & _
                                "User Id={1};" & _
                                "Password={0};", password, user, database, server)
            End If
        End Get

    End Property

End Class
