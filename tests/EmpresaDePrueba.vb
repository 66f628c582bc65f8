Imports System.Collections.Generic
Imports System.Data.SqlClient

''' <summary>
''' Una empresa en NOMINA_CFDI (por el stand-in de SQL Server): su renglón de dbo.empresas y sus datos de PAC en
''' dbo.Parametros_Empresas. Las contraseñas se guardan cifradas con el AccesoDisco.EncryptString del programa.
''' </summary>
Friend Module EmpresaDePrueba
    ''' <param name="parametros">Las columnas de dbo.Parametros_Empresas, fuera de Empresa, con sus valores.</param>
    Friend Sub AltaEmpresa(numero As Integer, registroPatronal As Object, parametros As Dictionary(Of String, Object))
        Using cn As New SqlConnection("Data Source=127.0.0.1;Initial Catalog=NOMINA_CFDI;User Id=sa;Password=Apsi2013;")
            cn.Open()
            Dim columnas As New List(Of String)(parametros.Keys)
            For Each sql As String In {"DELETE FROM dbo.Parametros_Empresas WHERE Empresa = @e", "DELETE FROM dbo.empresas WHERE empresa = @e",
                    "INSERT INTO dbo.empresas (empresa, nombre, rfc_empresa, registro_patronal) VALUES (@e, 'EMPRESA DE PRUEBA', 'EKU9003173C9', @rp)",
                    "INSERT INTO dbo.Parametros_Empresas (Empresa, " & String.Join(", ", columnas) & ") VALUES (@e, @" & String.Join(", @", columnas) & ")"}
                Using cmd As New SqlCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@e", numero)
                    If sql.Contains("@rp") Then cmd.Parameters.AddWithValue("@rp", If(registroPatronal, DBNull.Value))
                    If sql.StartsWith("INSERT INTO dbo.Parametros") Then
                        For Each columna As String In columnas
                            cmd.Parameters.AddWithValue("@" & columna, parametros(columna))
                        Next
                    End If
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Un texto como lo guarda la empresa: cifrado (Accion 1) con la llave con que el programa lo descifra.</summary>
    Friend Function Cifrado(llave As String, texto As String) As String
        Return CStr(PrivaVia.Utilerias.AccesoDisco.EncryptString(llave, texto, 1))
    End Function
End Module
