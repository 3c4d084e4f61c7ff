' J2 and J3: the chain of steps 01 to 39, and every numbered step in order, on the base database.
Public Class Sequencia

    ' The prompts that README.md lists as statements that fail on PostgreSQL: step and text.
    Private Function PromptsDoReadme() As List(Of String())
        Dim sReadme = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "README.md"))
        Return (From l In sReadme Let m = Text.RegularExpressions.Regex.Match(l, "^- (\d+) \| `([^`]+)`")
                Where m.Success Select New String() {m.Groups(1).Value, m.Groups(2).Value}).ToList()
    End Function

    <Fact>
    Public Sub CadeiaUmRodaOsPassos01a39()
        Dim oConn = BancoBase("vt_cadeia")
        Dim oSP = Componente(oConn)
        Dim bOk As Boolean
        Respondendo(Responde(DialogResult.Yes), Sub() bOk = oSP.CR_ExecSrvPack(1))
        Assert.True(bOk, oSP.CR_MsgErro)
        Assert.Equal(39L, CLng(Valor(oConn, "SELECT COUNT(*) FROM DB_VERSAO WHERE dbvVersao LIKE '77%SP%'")))
        Assert.True(CRRotinas.fSeJaExisteTabela("SIS_CONTROLE_SERVICO"))
        Assert.True(oSP.CR_Inicializa())
        Assert.Equal(39S, oSP.CR_DBUltimoServico)
    End Sub

    ' Runs 1, then every number that has a Case, in order; each must return True, and each prompt
    ' must be one that README.md lists for that step.
    <Fact>
    Public Sub TodosOsPassosRodamNoPostgreSQL()
        Dim oConn = BancoBase("vt_sequencia")
        Dim oSP = Componente(oConn)
        Dim oLista = PromptsDoReadme()
        Dim nPasso As Short
        Dim oFalhas As New List(Of String)
        Dim oRodados As New List(Of Short)
        Respondendo(
            Sub(f)
                Dim sTexto = TextoDe(f)
                If Not oLista.Any(Function(p) p(0) = CStr(nPasso) AndAlso sTexto.Contains(p(1))) Then oFalhas.Add(nPasso & ": " & sTexto)
                f.DialogResult = DialogResult.Yes
            End Sub,
            Sub()
                For nPasso = 1 To 900
                    If oSP.CR_ExecSrvPack(nPasso) Then
                        oRodados.Add(nPasso)
                    ElseIf oSP.CR_MsgErro <> "Número da Atualização inválido!" Then
                        oFalhas.Add(nPasso & " returned False: " & oSP.CR_MsgErro)
                    End If
                Next
            End Sub)
        Assert.Empty(oFalhas)
        Assert.Equal(419, oRodados.Count)
        Assert.Equal(5L, CLng(Valor(oConn, "SELECT COUNT(*) FROM SIS_CONTROLE_SERVICO WHERE NroServico IN (828, 829, 830, 831, 832)")))
        Assert.True(CRRotinas.fSeJaExisteTabela("WEB_MENU_PORTAL_CONFIG"))
    End Sub
End Class
