' J5: the tablespace dialog on class 1; J6: the "Continua atualização?" prompt on a failed statement;
' J7: the progress window and fConverte's two points.
Public Class Janelas
    Const Versao = "CREATE TABLE DB_VERSAO (dbvVersao VARCHAR(20), dbvData DATE)"
    Const Linha = "INSERT INTO DB_VERSAO VALUES ('7770', NULL)"

    ' The dialog of step 546 on class 1 (which blank tablespace names call up), answered by pDialogo;
    ' message boxes get pBotao; the step's progress window must be closed when it returns. Returns
    ' the message-box texts. The dialog is answered after the timer's tick returns, so that the
    ' boxes its buttons open get answered by the next ticks.
    Private Function Dialogo(oSP As ValnoVia.CRServicePack, pBotao As DialogResult, pDialogo As Action(Of ValnoVia.SPTablespace)) As List(Of String)
        Return Respondendo(
            Sub(f)
                If TypeOf f Is ValnoVia.SPTablespace Then
                    f.BeginInvoke(Sub() pDialogo(f))
                Else
                    f.DialogResult = pBotao
                End If
            End Sub,
            Sub()
                Assert.False(oSP.CR_ExecSrvPack(546))
                Assert.Equal(0, Application.OpenForms.Count)
            End Sub)
    End Function

    ' Continua keeps the names trimmed and the statements splice them in; the CREATE fails on
    ' PostgreSQL (no such tablespaces) and No returns it.
    <Fact>
    Public Sub TablespaceContinuaComOsNomes()
        Dim oSP = Componente(NovoBanco("vt_jan_continua", Versao, Linha), 1)
        Dim oTextos = Dialogo(oSP, DialogResult.No,
            Sub(d)
                d.txTblSpcData.Text = " TSD "
                d.txTblSpcIdx.Text = " TSI "
                d.cmdContinua.PerformClick()
            End Sub)
        Assert.Equal(oSP.CR_MsgErro & "!Continua atualização?", oTextos.Single())
        Assert.Contains("CREATE  TABLE WFH_APROVADOR", oSP.CR_MsgErro)
        Assert.Contains("USING INDEX TABLESPACE TSI) TABLESPACE TSD" & vbNewLine, oSP.CR_MsgErro & vbNewLine)
    End Sub

    ' A blank name (either one) shows a box and leaves the dialog open; Cancela stops the step.
    <Fact>
    Public Sub TablespaceEmBrancoECancela()
        Dim oSP = Componente(NovoBanco("vt_jan_cancela", Versao, Linha), 1)
        Dim aAberta As New List(Of Boolean)
        Dim oTextos = Dialogo(oSP, DialogResult.OK,
            Sub(d)
                For Each aNomes In {({"", "TSI"}), ({"TSD", " "})}
                    d.txTblSpcData.Text = aNomes(0)
                    d.txTblSpcIdx.Text = aNomes(1)
                    d.cmdContinua.PerformClick()
                    aAberta.Add(Not d.IsDisposed)
                    If d.IsDisposed Then Return
                Next
                d.cmdCancela.PerformClick()
                aAberta.Add(Not d.IsDisposed)
                If Not d.IsDisposed Then d.Close()
            End Sub)
        Assert.Equal({"Falta nome da Tablespace!", "Falta nome da Tablespace!"}, oTextos)
        Assert.Equal({True, True, False}, aAberta)
        Assert.Equal("Tablespaces não informadas!", oSP.CR_MsgErro)
    End Sub

    ' Step 2 on a database without SIS_USUARIO, SIS_PERFIL, SIS_ADMIN: three ALTERs fail.
    ' Yes goes on to the next statement up to the version row; No stops at the first failure.
    <Fact>
    Public Sub PerguntaContinuaOuPara()
        Dim oConn = NovoBanco("vt_jan_sim", Versao, Linha)
        Dim oSP = Componente(oConn)
        Dim oTextos = Respondendo(Responde(DialogResult.Yes), Sub() Assert.True(oSP.CR_ExecSrvPack(2), oSP.CR_MsgErro))
        Assert.Equal(3, oTextos.Count)
        Assert.Contains("ALTER TABLE SIS_PERFIL", oTextos(1))
        Assert.Equal(1, CInt(Valor(oConn, "SELECT COUNT(*) FROM DB_VERSAO WHERE dbvVersao = '7700SP2'")))
        oConn = NovoBanco("vt_jan_nao", Versao, Linha)
        oSP = Componente(oConn)
        oTextos = Respondendo(Responde(DialogResult.No), Sub() Assert.False(oSP.CR_ExecSrvPack(2)))
        Assert.Equal(oSP.CR_MsgErro & "!Continua atualização?", oTextos.Single())
        Assert.Contains("ALTER TABLE SIS_USUARIO", oSP.CR_MsgErro)
        Assert.Equal(0, CInt(Valor(oConn, "SELECT COUNT(*) FROM DB_VERSAO WHERE dbvVersao = '7700SP2'")))

        ' 767: a statement that fails after the rows were read still asks, and No returns it. 791
        ' on a database without PESSOA_FUNC asks nothing.
        oConn = BancoBase("vt_jan_767")
        oConn.Execute("ALTER TABLE PESSOA_PESS ADD pesESEndTpLogradouro VARCHAR(20), ADD pesESEndCodMunicipio VARCHAR(20)")
        oSP = Componente(oConn)
        oTextos = Respondendo(Responde(DialogResult.No), Sub() Assert.False(oSP.CR_ExecSrvPack(767)))
        Assert.Equal(oSP.CR_MsgErro & "!Continua atualização?", oTextos.Single())
        Assert.Contains("pfiESNascCodMunicipio", oSP.CR_MsgErro)
        oConn = BancoBase("vt_jan_791")
        oConn.Execute("DROP TABLE PESSOA_FUNC")
        oSP = Componente(oConn)
        Assert.Empty(Respondendo(Responde(DialogResult.Yes), Sub() Assert.True(oSP.CR_ExecSrvPack(791), oSP.CR_MsgErro)))
    End Sub

    ' Answers No to the boxes whose text has pTrecho, Yes to the others.
    Private Function NaoEm(pTrecho As String) As Action(Of Form)
        Return Sub(f) f.DialogResult = If(If(TextoDe(f), "").Contains(pTrecho), DialogResult.No, DialogResult.Yes)
    End Function

    ' No in a step that another one runs first (799 in 32) stops it, and it is not recorded.
    <Fact>
    Public Sub NaoNoPassoAnteriorParaOPasso()
        Dim oConn = NovoBanco("vt_jan_pre32", Versao, Linha)
        Dim oSP = Componente(oConn)
        Respondendo(Responde(DialogResult.No), Sub() Assert.False(oSP.CR_ExecSrvPack(32)))
        Assert.Contains("FICHAFINANC_HEADER", oSP.CR_MsgErro)
        Assert.Equal(0, CInt(Valor(oConn, "SELECT COUNT(*) FROM DB_VERSAO WHERE dbvVersao = '7770SP32'")))
    End Sub

    ' Step 513: No at a row that cannot be copied to T_LOTACAO_MDO keeps LOTACAO_MDO whole. Step 681:
    ' No at the CREATE of SIS_USUARIO_PERFIL (a relation already has its key's name) leaves the rows
    ' only in T_SIS_USUARIO_PERFIL, and the next run brings them back.
    <Fact>
    Public Sub NaoNaCopiaGuardaAsLinhas()
        Dim oConn = BancoBase("vt_jan_513")
        oConn.Execute("INSERT INTO LOTACAO_MDO VALUES ('001','L1','01'), ('001','L1','02')")
        Dim oSP = Componente(oConn)
        Respondendo(NaoEm("T_LOTACAO_MDO"), Sub() Assert.False(oSP.CR_ExecSrvPack(513)))
        Assert.Contains("INSERT INTO T_LOTACAO_MDO", oSP.CR_MsgErro)
        Assert.Equal(2L, CLng(Valor(oConn, "SELECT COUNT(*) FROM LOTACAO_MDO")))

        oConn = BancoBase("vt_jan_681")
        oConn.Execute("INSERT INTO SIS_USUARIO_PERFIL VALUES ('U1','P1')")
        oConn.Execute("CREATE TABLE PK_SIS_USUARIO_PERFIL (x INTEGER)")
        oSP = Componente(oConn)
        Respondendo(NaoEm("TABLE SIS_USUARIO_PERFIL"), Sub() Assert.False(oSP.CR_ExecSrvPack(681)))
        Assert.False(CRRotinas.fSeJaExisteTabela("SIS_USUARIO_PERFIL"))
        oConn.Execute("DROP TABLE PK_SIS_USUARIO_PERFIL")
        Respondendo(Responde(DialogResult.Yes), Sub() Assert.True(oSP.CR_ExecSrvPack(681), oSP.CR_MsgErro))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM SIS_USUARIO_PERFIL")))
    End Sub

    ' The step's progress window is open while it runs and closed after it; fConverte reports
    ' pCont*pPerc, then (pCont+1)*pPerc.
    <Fact>
    Public Sub JanelaDeProgresso()
        Dim oSP = Componente(NovoBanco("vt_jan_progresso", Versao, Linha))
        Dim oAbertas As New List(Of String), oPontos As New List(Of String), iDepois = -1
        Respondendo(
            Sub(f)
                oAbertas.AddRange(From j In Application.OpenForms.Cast(Of Form)() Where Not j.Modal Select j.Text)
                f.DialogResult = DialogResult.Yes
            End Sub,
            Sub()
                oSP.CR_ExecSrvPack(2)
                iDepois = Application.OpenForms.Count
                ValnoVia.CRRotinas.oProg.CR_SetProgresso("", 0)
                Dim oJanela = Application.OpenForms(0)
                Dim oBarra = oJanela.Controls.OfType(Of ProgressBar)().Single()
                AddHandler oBarra.Invalidated, Sub() oPontos.Add(oJanela.Controls.OfType(Of Label)().Last().Text & " " & oBarra.Value)
                Assert.True(oSP.fConverte(2, 10))
                ValnoVia.CRRotinas.oProg.CR_Termina()
            End Sub)
        Assert.Equal({"Atualização #2"}, oAbertas.Distinct())
        Assert.Equal(0, iDepois)
        Assert.Equal({"Convertendo Dados iniciais 20", "Convertendo Tab. Referência 30"}, oPontos.Distinct().Where(Function(s) s.StartsWith("Conv")))

        ' Steps that stop at a missing menu table (748, 861) close their window as well.
        For Each iPasso As Short In {748, 861}
            oSP = Componente(BancoBase("vt_jan_" & iPasso))
            Respondendo(Responde(DialogResult.Yes),
                Sub()
                    Assert.False(oSP.CR_ExecSrvPack(iPasso))
                    Assert.Equal(0, Application.OpenForms.Count)
                End Sub)
            Assert.Equal("Tabela WEB_MENU_PORTAL não existe! ", oSP.CR_MsgErro)
        Next
    End Sub
End Class
