' Stand-in for the maker's library CRLibFAD80 (not available): the data-access class
' CRFncAccessoDados behind CRRotinas.oFAD. CRServicePack.CR_Inicializa gives it the database class
' and the connection string; CR_fGetParamGEF reads a global parameter through its own connection
' (Npgsql: PostgreSQL is the one database the stand-ins reach).
Namespace CRLibFAD80

    Public Class CRFncAccessoDados

        Public Property CR_ClasseBD As Short
        Public Property CR_StrConexao As String = ""

        ''' <summary>
        ''' Puts the content of global parameter pNroParam (PARAMETRO_GLOBAL.parGloConteudoParam,
        ''' the table CRRotinas.fRetornapParamGlobal reads) into pValor and returns True. When the
        ''' parameter is missing, pValor is left as it was and the result is False; a null content
        ''' gives "". The only call, Pack1.SvcPack562-564, passes 0, "", 0 for the first three arguments (no
        ''' narrower scope than the global one) and reads parameter 6, the customer code it compares
        ''' with "CST0080".
        ''' </summary>
        Public Function CR_fGetParamGEF(ByVal pArg1 As Integer, ByVal pArg2 As String, ByVal pArg3 As Integer, ByVal pNroParam As Integer, ByRef pValor As String) As Boolean
            Dim oValor As Object

            Using oConexao As New Npgsql.NpgsqlConnection(CR_StrConexao)
                oConexao.Open()
                Using oComando As New Npgsql.NpgsqlCommand("SELECT parGloConteudoParam FROM PARAMETRO_GLOBAL WHERE parGloNroSequencial = @nro", oConexao)
                    oComando.Parameters.AddWithValue("nro", pNroParam)
                    Using oLeitor As Npgsql.NpgsqlDataReader = oComando.ExecuteReader()
                        If Not oLeitor.Read() Then Return False
                        oValor = oLeitor.GetValue(0)
                    End Using
                End Using
            End Using
            pValor = If(IsDBNull(oValor), "", CStr(oValor))
            Return True
        End Function

    End Class

End Namespace
