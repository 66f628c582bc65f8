' Checks for, retrieves and stores CFDI records by building T-SQL text, running it through
' MsSql.ExecuteQuery with the connection string from Configuration, and returning the rows as a
' Hashtable array. Numeric keys are embedded with ToString, and the nomina text has its single
' quotes doubled, so O'Brien is sent as O''Brien.
Imports quarimex.Core.Sql
Imports System.Data.SqlClient
Public Class Data

    Public NotInheritable Class FilesBinary
        Public Shared Function ObtieneBuscaReciboCFDI(ByVal empresa As Integer, _
                                                ByVal codigo As Integer, _
                                                ByVal nomina As String, _
                                                ByVal periodo As Integer, _
                                                ByVal ayo_operacion As Integer, _
                                                ByVal tiponom As Integer) As Hashtable()
            Dim sql As String = Nothing
            Dim result As Hashtable() = Nothing

            ' The TOP 1 subquery yields 'S' when a matching row exists and NULL otherwise, and
            ' ISNULL turns that NULL into 'N', so the query always returns one row with the column
            ' Existe. Only this lookup trims nomina and filters on tiponom.
            sql = " select isnull((SELECT  top 1 'S' " & _
                    "FROM dbo.CFDI " & _
                    "WHERE   empresa = " + empresa.ToString() + " AND codigo = " + codigo.ToString() & _
                    " AND ayo_operacion = " + ayo_operacion.ToString() & _
                    " AND nomina = '" + Replace(nomina.Trim(), "'", "''") + "' AND periodo = " + periodo.ToString() + " AND tiponom=" + tiponom.ToString() + ")" & _
                    ",'N') as Existe "

            ' result is handed to ExecuteQuery as the only place it can receive rows; if nothing
            ' fills it, Nothing is returned.
            MsSql.ExecuteQuery(sql, result, Configuration.ConnectionString)

            sql = Nothing

            Return result

        End Function
        ''' <summary>
        ''' Unlike the existence check, this lookup takes no tiponom and passes nomina untrimmed, so
        ''' trailing spaces reach the procedure.
        ''' </summary>
        Public Shared Function ObtieneRecuperaCFDI(ByVal empresa As Integer, _
                                                ByVal codigo As Integer, _
                                                ByVal nomina As String, _
                                                ByVal periodo As Integer, _
                                                ByVal ayo_operacion As Integer) As Hashtable()
            Dim sql As String = Nothing
            Dim result As Hashtable() = Nothing

            ' Every value, including the integers, is sent as a quoted string literal in the
            ' procedure's positional order.
            sql = String.Format("EXECUTE ObtieneRecuperaCFDI '{0}', '{1}', '{2}', '{3}', '{4}'", _
                                empresa, _
                                codigo, _
                                Replace(nomina, "'", "''"), _
                                periodo, _
                                ayo_operacion)

            MsSql.ExecuteQuery(sql, result, Configuration.ConnectionString)

            sql = Nothing

            Return result

        End Function

        ''' <summary>
        ''' fileXML is declared ByRef but is only read here. A Nothing array makes
        ''' BitConverter.ToString throw before any SQL runs.
        ''' </summary>
        Public Shared Function AddCFDI(ByVal empresa As Integer, _
                                            ByVal codigo As Integer, _
                                            ByVal tiponom As Integer, _
                                            ByVal nomina As String, _
                                            ByVal periodo As Integer, _
                                            ByVal ayo_operacion As Integer, _
                                      ByVal serial As Integer, _
                                       ByRef fileXML As Byte()) As Hashtable()
            Dim sql As String = Nothing
            Dim result As Hashtable() = Nothing

            ' The eight values are positional and must follow the AddCFDI procedure's parameter
            ' order. Here tiponom comes third, before nomina, and serial comes last before the
            ' file, which is sent as a binary literal (0x followed by its bytes in hex).
            sql = String.Format("EXECUTE AddCFDI '{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', 0x{7}", _
                                       empresa, _
                                       codigo, _
                                       tiponom, _
                                       Replace(nomina, "'", "''"), _
                                       periodo, _
                                       ayo_operacion, _
                                       serial, BitConverter.ToString(fileXML).Replace("-", ""))

            MsSql.ExecuteQuery(sql, result, Configuration.ConnectionString)

            sql = Nothing

            Return result

        End Function


    End Class


End Class
