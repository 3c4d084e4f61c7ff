' J1: CR_Inicializa, its refusals and fSPVerificaVersao's choice of version; J4: CR_ExecSrvPack's
' refusals.
Public Class Inicializacao

    ''' <summary>
    ''' Sets up a component the way the example does, but ignores CR_Inicializa's result, unlike
    ''' Componente, so a test can read CR_MsgErro after a refusal; no tablespace names are given.
    ''' </summary>
    Private Function Inicializa(pVersao As String, pClasse As Short, pConn As ADODB.Connection) As ValnoVia.CRServicePack
        Dim oSP As New ValnoVia.CRServicePack
        oSP.CR_Versao = pVersao
        oSP.CR_ClasseBD = pClasse
        oSP.CR_Conexao = pConn
        oSP.CR_Inicializa()
        Return oSP
    End Function

    <Fact>
    Public Sub LeAVersaoEOUltimoServico()
        Dim oConn = NovoBanco("vt_inicio", "CREATE TABLE DB_VERSAO (dbvVersao VARCHAR(20))", "INSERT INTO DB_VERSAO VALUES ('7770SP37')")
        Dim oSP As New ValnoVia.CRServicePack
        oSP.CR_Versao = "7770"
        oSP.CR_ClasseBD = 3
        oSP.CR_Conexao = oConn
        Assert.True(oSP.CR_Inicializa())
        Assert.Equal(770S, oSP.CR_DBVersao)
        Assert.Equal(37S, oSP.CR_DBUltimoServico)
    End Sub

    <Fact>
    Public Sub RecusaOQueFalta()
        Dim oConn = NovoBanco("vt_recusa", "CREATE TABLE DB_VERSAO (dbvVersao VARCHAR(20))")
        ' Each refusal gets its own fresh component: a version of only spaces counts as missing,
        ' and so does class -1.
        Assert.Equal("Falta versão do produto!", Inicializa("  ", 3, oConn).CR_MsgErro)
        Assert.Equal("Falta classe do Banco de Dados!", Inicializa("7770", -1, oConn).CR_MsgErro)
        Assert.Equal("Falta conexão com o Banco de Dados!", Inicializa("7770", 3, Nothing).CR_MsgErro)
        ' The table now holds one row, '7600SP9', against the component's version 7770, and that
        ' alone must give the 'sem versão' refusal.
        oConn.Execute("INSERT INTO DB_VERSAO VALUES ('7600SP9')")
        Dim oSP = Inicializa("7770", 3, oConn)
        Assert.Equal("Banco de Dados sem versão!", oSP.CR_MsgErro)
        ' After a refused CR_Inicializa, CR_ExecSrvPack also returns False and replaces the
        ' message with its own.
        Assert.False(oSP.CR_ExecSrvPack(2))
        Assert.Equal("Componente não foi inicializado!", oSP.CR_MsgErro)
        ' With '7800SP1' added beside '7600SP9', the refusal turns to 'too old' and CR_DBVersao
        ' reads 7.
        oConn.Execute("INSERT INTO DB_VERSAO VALUES ('7800SP1')")
        oSP = Inicializa("7770", 3, oConn)
        Assert.Equal("Versão muito antiga. Não pode ser atualizada!", oSP.CR_MsgErro)
        Assert.Equal(7S, oSP.CR_DBVersao)
        ' With no DB_VERSAO table the message carries the server's error, which PostgreSQL writes
        ' with the unquoted name folded to lowercase.
        Dim oSemTabela = Inicializa("7770", 3, NovoBanco("vt_semtabela"))
        Assert.Contains("db_versao", oSemTabela.CR_MsgErro)
    End Sub

    ' The latest version is the highest SP number among the rows that share the first row's three
    ' characters, compared as numbers; a version without SP leaves no step run.
    <Fact>
    Public Sub EscolheAVersaoMaisRecente()
        Dim oConn = NovoBanco("vt_versoes", "CREATE TABLE DB_VERSAO (dbvVersao VARCHAR(20))",
                              "INSERT INTO DB_VERSAO VALUES ('7770SP9'), ('7770SP12'), ('7763SP40'), ('7700SP50')")
        ' Example: 12 beats 9 although '9' sorts after '12' as text, and '7763SP40' and '7700SP50'
        ' are passed over despite their higher SP numbers.
        Dim oSP = Inicializa("7770", 3, oConn)
        Assert.Equal(770S, oSP.CR_DBVersao)
        Assert.Equal(12S, oSP.CR_DBUltimoServico)
        oConn.Execute("DELETE FROM DB_VERSAO")
        oConn.Execute("INSERT INTO DB_VERSAO VALUES ('763')")
        oSP = Inicializa("7770", 3, oConn)
        Assert.Equal(763S, oSP.CR_DBVersao)
        Assert.Equal(0S, oSP.CR_DBUltimoServico)
    End Sub

    <Fact>
    Public Sub ExecSrvPackRecusaServicoJaFeitoENumeroSemCaso()
        Dim oConn = NovoBanco("vt_execrecusa", "CREATE TABLE DB_VERSAO (dbvVersao VARCHAR(20))", "INSERT INTO DB_VERSAO VALUES ('7770SP37')")
        Dim oSP = Inicializa("7770", 3, oConn)
        ' 37 equals CR_DBUltimoServico, so it counts as already run; 593 is refused as a number
        ' with no step.
        Assert.False(oSP.CR_ExecSrvPack(37))
        Assert.Equal("Esta atualização já foi executada!", oSP.CR_MsgErro)
        Assert.False(oSP.CR_ExecSrvPack(593))
        Assert.Equal("Número da Atualização inválido!", oSP.CR_MsgErro)
    End Sub
End Class
