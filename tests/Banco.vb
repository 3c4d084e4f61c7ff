' Test helpers: a fresh PostgreSQL database for each test, and a desktop thread that answers the
' windows the library opens (message boxes, the tablespace dialog) as a person would.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Banco
    ' The server's maintenance database; VALNOVIA_PG overrides it.
    ReadOnly Servidor As String = If(Environment.GetEnvironmentVariable("VALNOVIA_PG"), "Host=localhost;Username=valnovia;Password=valnovia;Database=valnovia")

    ' Makes the database pNome anew, runs pSql in it and returns a connection to it.
    Function NovoBanco(pNome As String, ParamArray pSql() As String) As ADODB.Connection
        Dim oAdm As New ADODB.Connection
        oAdm.Open(Servidor)
        oAdm.Execute("DROP DATABASE IF EXISTS " & pNome & " WITH (FORCE)")
        oAdm.Execute("CREATE DATABASE " & pNome)
        Dim oConn As New ADODB.Connection
        oConn.Open(New Npgsql.NpgsqlConnectionStringBuilder(Servidor) With {.Database = pNome}.ConnectionString)
        For Each sSql In pSql
            oConn.Execute(sSql)
        Next
        Return oConn
    End Function

    ' A database loaded from tests/data/base.sql: the product's tables at version '7770'.
    Function BancoBase(pNome As String) As ADODB.Connection
        Return NovoBanco(pNome, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "base.sql")))
    End Function

    ' A component initialised as the example does it, on class pClasse.
    Function Componente(pConn As ADODB.Connection, Optional pClasse As Short = 3) As ValnoVia.CRServicePack
        Dim oSP As New ValnoVia.CRServicePack
        oSP.CR_Versao = "7770"
        oSP.CR_ClasseBD = pClasse
        oSP.CR_Conexao = pConn
        oSP.CR_TableSpaceDados = ""
        oSP.CR_TableSpaceIndex = ""
        Assert.True(oSP.CR_Inicializa(), oSP.CR_MsgErro)
        Return oSP
    End Function

    Function Valor(pConn As ADODB.Connection, pSql As String) As Object
        Return pConn.Execute(pSql).Fields(0).Value
    End Function

    ' Runs pAcao on a desktop thread of its own; each modal window it opens is handed once to
    ' pResponde. Returns the texts of the message boxes shown, in order.
    Function Respondendo(pResponde As Action(Of Form), pAcao As Action) As List(Of String)
        Dim oTextos As New List(Of String)
        Dim oErro As Exception = Nothing
        Dim oThread As New Threading.Thread(
            Sub()
                Dim oVistos As New HashSet(Of Form)
                Dim oTimer As New Timer With {.Interval = 100}
                AddHandler oTimer.Tick,
                    Sub()
                        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                            If f.Modal AndAlso oVistos.Add(f) Then
                                If TextoDe(f) IsNot Nothing Then oTextos.Add(TextoDe(f))
                                pResponde(f)
                            End If
                        Next
                    End Sub
                oTimer.Start()
                Try
                    pAcao()
                Catch ex As Exception
                    oErro = ex
                End Try
                oTimer.Dispose()
            End Sub)
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
        oThread.Join()
        If oErro IsNot Nothing Then Throw New Exception(oErro.Message, oErro)
        Return oTextos
    End Function

    ' The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text); Nothing for others.
    Function TextoDe(f As Form) As String
        Dim oCampo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(oCampo Is Nothing, Nothing, CStr(oCampo.GetValue(f)))
    End Function

    ' Answers every message box with pBotao.
    Function Responde(pBotao As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = pBotao
    End Function
End Module
