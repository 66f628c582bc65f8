' Reads one company's stamping configuration from the database: provider credentials, the
' upper-cased provider name, certificate data, the test-stamping flag and the CFDI folder. On
' failure it writes a detailed entry to the Windows event log and rethrows the original exception
' to the caller.
Imports Dramerel.eFact
Imports Dramerel.eFact.Bases
Imports System.Windows.Forms
Imports System.ServiceModel
Imports System.Drawing

Public Class Data
    Public NotInheritable Class DatosDramerel
#Region "Metodos"
        ''' <summary>
        ''' aht is passed to ExecuteQuery and returned as it stands, one Hashtable per row; the LEFT
        ''' JOIN keeps a parameters row even when no matching empresas row exists.
        ''' </summary>
        Public Shared Function GetConnexionData(empresa As Integer) As Hashtable()
            Dim achClass As String = "Data"
            Dim achSQLStatement As String = Nothing
            Dim aht() As Hashtable = Nothing

            Try
                achSQLStatement = String.Format("SELECT  UsuarioProveedor, ClaveProveedor, UPPER(NombrePAC) AS NombrePAC, EmisorPAC, registro_patronal, rfc_empresa,ClaveLicenciaSDK,TimbradoDePrueba,ArchivoCertificado,ClaveCertificado,RutaCFDIS FROM dbo.Parametros_Empresas AS a LEFT JOIN empresas AS b ON a.Empresa = b.empresa WHERE   a.empresa ='{0}'",
                                               empresa)
                joaquinh.Core.Sql.MsSql.CommandTimeout = 0

                joaquinh.Core.Sql.MsSql.ExecuteQuery(achSQLStatement, aht, saveXML.Configuration.ConnectionString)
                ' The statement is cleared only after a successful query, so when ExecuteQuery
                ' throws, the catch block still has the SQL text to log.
                achSQLStatement = Nothing
                Return aht
            Catch ex As Exception

                Dim sbldMensaje As New System.Text.StringBuilder
                Dim Elog As New System.Diagnostics.EventLog
                ' The product name also serves as the event log source below.
                Dim achAppName As String = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName

                sbldMensaje.AppendFormat("Product name:{0}{1}{2}.{3}.{4}{0}{0}", vbNewLine, vbTab, achAppName, achClass _
                    , "GetConnexionData")
                sbldMensaje.AppendFormat("Application name:{0}{1}{2}{0}{0}", vbNewLine, vbTab, Reflection.Assembly.GetExecutingAssembly().Location)
                sbldMensaje.AppendFormat("Version:{0}{1}{2}.{3}.{4}{0}{0}", vbNewLine, vbTab, _
                                         FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart, _
                                         FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart, _
                                         FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileBuildPart)
                sbldMensaje.AppendFormat("Source:{0}{1}{2}{0}{0}", vbNewLine, vbTab, ex.Source)
                sbldMensaje.AppendFormat("Error number:{0}{1}0x{2}{0}{0}", vbNewLine, vbTab, Hex(Err.Number))
                sbldMensaje.AppendFormat("Line number:{0}{1}{2}{0}{0}", vbNewLine, vbTab, Erl)
                sbldMensaje.AppendFormat("Message:{0}{1}{2}{0}{0}", vbNewLine, vbTab, ex.Message)
                sbldMensaje.AppendFormat("SQLStatement:{0}{1}{2}{0}{0}", vbNewLine, vbTab, achSQLStatement)
                sbldMensaje.AppendFormat("StackTrace:{0}{1}{0}{0}", vbNewLine, ex.StackTrace)

                Elog.Source = achAppName
                ' Writing the entry is wrapped so that a logging failure, such as a source that
                ' cannot be registered, does not hide the query's exception.
                Try
                    Elog.WriteEntry(sbldMensaje.ToString(), System.Diagnostics.EventLogEntryType.Error)
                Catch
                End Try

                achSQLStatement = Nothing : aht = Nothing
                ' A bare Throw rethrows the caught exception with its original stack trace.
                Throw
            End Try
        End Function

#End Region
    End Class


End Class
