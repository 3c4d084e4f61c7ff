' J3: single update steps on the base database: the rows they copy or keep, the columns they add
' or widen, and the control rows they write.
Public Class Passos

    ' Runs step pPasso answering Yes to every prompt; returns the prompts' texts.
    Private Shared Function Roda(pConn As ADODB.Connection, pPasso As Short, Optional pCultura As String = "") As List(Of String)
        ' Componente asserts that CR_Inicializa succeeded on class 3 with blank tablespace names,
        ' so a failing setup stops the test before the step runs.
        Dim oSP = Componente(pConn)
        ' Respondendo runs the step on its own STA thread while a timer answers each modal box
        ' Yes; callers check the returned texts to prove that a step asked nothing, or asked.
        Return Respondendo(Responde(DialogResult.Yes),
            Sub()
                ' The culture is set inside the action because the step runs on Respondendo's
                ' thread; setting it on the test's thread would leave the step's culture
                ' untouched.
                If pCultura <> "" Then Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(pCultura)
                ' CR_MsgErro is the assertion's message, so a failed step shows the component's
                ' own error.
                Assert.True(oSP.CR_ExecSrvPack(pPasso), oSP.CR_MsgErro)
            End Sub)
    End Function

    ' Row-by-row copies write a Null as NULL and quote an apostrophe, so no row is lost.
    <Fact>
    Public Sub CopiasGuardamNulosEApostrofos()
        Dim oConn = BancoBase("vt_passo_569")
        oConn.Execute("CREATE TABLE CPA_OCORRENCIA (Codigo SMALLINT, Descricao VARCHAR(40), Duracao SMALLINT, Opcional SMALLINT, CodRubrica SMALLINT, CausaExcecao SMALLINT)")
        ' The row has Nulls in every column after Descricao; the check below expects it kept, with
        ' Duracao still Null and the Sindicato column holding 'XXX'.
        oConn.Execute("INSERT INTO CPA_OCORRENCIA VALUES (1, 'Falta', NULL, NULL, NULL, NULL)")
        Roda(oConn, 569)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM CPA_OCORRENCIA WHERE Codigo = 1 AND Sindicato = 'XXX' AND Duracao IS NULL")))

        oConn = BancoBase("vt_passo_530")
        ' Each of the two rows has its Null in a different column, pjpCompetFinal for person 1 and
        ' pjpPreponderante for person 2, so each assertion below checks one of them in
        ' PROJETO_PESSOA_ATIV_LOTAC.
        oConn.Execute("CREATE TABLE PROJETO_PESSOA_ATIV (pjpCodPessoa INTEGER NOT NULL, pjpCodProjeto VARCHAR(17) NOT NULL, pjpCodAtividade VARCHAR(17) NOT NULL, pjpCompetInicial INTEGER NOT NULL, pjpCompetFinal INTEGER, pjpParticipacao NUMERIC(18,6), pjpPreponderante SMALLINT, pjpIdValido SMALLINT, pjpReserva VARCHAR(50))")
        oConn.Execute("INSERT INTO PROJETO_PESSOA_ATIV VALUES (1, 'P', 'A', 202001, NULL, 50, 1, NULL, NULL)")
        oConn.Execute("INSERT INTO PROJETO_PESSOA_ATIV VALUES (2, 'P', 'A', 202001, 202012, 50, NULL, NULL, NULL)")
        Roda(oConn, 530)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM PROJETO_PESSOA_ATIV_LOTAC WHERE pjpCodPessoa = 1 AND pjpCompetFinal IS NULL")))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM PROJETO_PESSOA_ATIV_LOTAC WHERE pjpCodPessoa = 2 AND pjpPreponderante IS NULL")))

        oConn = BancoBase("vt_passo_769")
        oConn.Execute("CREATE TABLE WEB_APROVACAO_STATUS (Rotina SMALLINT NOT NULL, Nivel SMALLINT NOT NULL, CodPessoaRequis INTEGER NOT NULL, CodPessoaRequisitado INTEGER NOT NULL, DataEnvio TIMESTAMP, CodPessoaAprov INTEGER, DataAprov TIMESTAMP, Notificacao SMALLINT, NroReq INTEGER NOT NULL, CONSTRAINT PK_WAPROVST PRIMARY KEY (Rotina, Nivel, CodPessoaRequis, CodPessoaRequisitado, NroReq))")
        ' The status row starts with NroReq 0; the check below looks for it with NroReq 3, the
        ' NroSequencial of the course row of the same person 7.
        oConn.Execute("INSERT INTO WEB_APROVACAO_STATUS VALUES (4, 1, 7, 7, NULL, NULL, NULL, NULL, 0)")
        ' CRL_CURSO gets curDocAnexo first, and the course row inserted next leaves CargaHoraria
        ' and Situacao Null.
        oConn.Execute("ALTER TABLE CRL_CURSO ADD curDocAnexo VARCHAR(250)")
        oConn.Execute("INSERT INTO CRL_CURSO (CodPessoa, NroSequencial, Denominacao, CargaHoraria, Situacao, Status) VALUES (7, 3, 'Curso', NULL, NULL, 0)")
        ' Only prompts naming WEB_CRL_CURSO or WEB_APROVACAO_STATUS fail the test; prompts from
        ' the step's other statements are answered Yes and allowed.
        Assert.Empty(Roda(oConn, 769).Where(Function(t) t.Contains("WEB_CRL_CURSO") OrElse t.Contains("WEB_APROVACAO_STATUS")))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM WEB_CRL_CURSO WHERE CodPessoa = 7 AND NroSequencial = 3 AND Situacao IS NULL")))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM WEB_APROVACAO_STATUS WHERE Rotina = 4 AND NroReq = 3 AND CodPessoaAprov IS NULL AND Notificacao IS NULL")))

        oConn = BancoBase("vt_passo_781")
        oConn.Execute("CREATE TABLE ADC_PARAM (CodEmpresa VARCHAR(3) NOT NULL, Edicao VARCHAR(10) NOT NULL, NomeAvaliacao VARCHAR(70), TipoAvaliacao SMALLINT, Abrangencia SMALLINT, PermiteIndividual SMALLINT, UsaConsensual SMALLINT, PesoTotal DOUBLE PRECISION, TipoPeso SMALLINT, DataIniInclusao TIMESTAMP, DataFimInclusao TIMESTAMP, DataIniRevisao TIMESTAMP, DataFimRevisao TIMESTAMP, DataIniTabulacao TIMESTAMP, DataFimTabulacao TIMESTAMP, PermiteAlterarResposta SMALLINT, PermiteCadastroPDI SMALLINT, PermiteAvaliacaoExtra SMALLINT, TextoAbertura01 VARCHAR(250), TextoAbertura02 VARCHAR(250), TextoFim01 VARCHAR(250), TextoFim02 VARCHAR(250), Q1 SMALLINT, Q2 SMALLINT, Q3 SMALLINT, Q4 SMALLINT, Finalizada SMALLINT, UsaFichaMetas SMALLINT, QtdMinMetas SMALLINT, QtdMaxMetas SMALLINT, CodGrupoTendencias INTEGER, TempoMinAdmissao SMALLINT, CONSTRAINT PK_ADCPARAM PRIMARY KEY (CodEmpresa, Edicao))")
        ' Only five columns are filled, so most of the row is Null; the step must still produce an
        ' ADC_TIPO_FICHAS row with TipoFicha 1 and with Q1 and PesoTotal Null.
        oConn.Execute("INSERT INTO ADC_PARAM (CodEmpresa, Edicao, NomeAvaliacao, TipoAvaliacao, UsaFichaMetas) VALUES ('001', '2020', 'Aval', 1, 0)")
        Assert.Empty(Roda(oConn, 781).Where(Function(t) t.Contains("ADC_TIPO_FICHAS")))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM ADC_TIPO_FICHAS WHERE CodEmpresa = '001' AND TipoFicha = 1 AND Q1 IS NULL AND PesoTotal IS NULL")))

        ' Step 1's chain converts PROJETO_PESSOA: a reserve text with an apostrophe is kept, and a
        ' person without a contract start date is skipped, not given the previous competence.
        oConn = BancoBase("vt_passo_1")
        ' Person 1's start date 2019-03-15 becomes competence 201903 (year times 100 plus month),
        ' checked below; person 2's Null date must leave no PROJETO_PESSOA row.
        oConn.Execute("INSERT INTO PESSOA_FUNC VALUES (1, DATE '2019-03-15', NULL)")
        oConn.Execute("INSERT INTO PESSOA_FUNC VALUES (2, NULL, NULL)")
        ' The doubled apostrophe is SQL quoting, so the stored reserve text is D'Avila, the value
        ' read back below.
        oConn.Execute("INSERT INTO PROJETO_PESSOA VALUES (1, 'PRJ1', 50, 'D''Avila')")
        oConn.Execute("INSERT INTO PROJETO_PESSOA VALUES (2, 'PRJ1', 10, 'x')")
        Roda(oConn, 1)
        Assert.Equal("D'Avila", CStr(Valor(oConn, "SELECT pjpReserva FROM PROJETO_PESSOA WHERE pjpCodPessoa = 1")))
        Assert.Equal(201903L, CLng(Valor(oConn, "SELECT pjpCompetInicial FROM PROJETO_PESSOA WHERE pjpCodPessoa = 1")))
        Assert.Equal(0L, CLng(Valor(oConn, "SELECT COUNT(*) FROM PROJETO_PESSOA WHERE pjpCodPessoa = 2")))
    End Sub

    ' Step 821 moves an evaluation row that holds a result and whose key has a "0" after the
    ' edition to the key without it; with no row at that key yet, the result is kept.
    <Fact>
    Public Sub FichaDuplicadaGuardaOResultado()
        Dim oConn = BancoBase("vt_passo_821")
        ' ADC_FICHA_TAB and ADC_PARAM_DET are created here with one matching row each, keyed by
        ' ChvIdentificacao, item C1/I1 and person 7; Nota 8 marks the row the check finds again.
        oConn.Execute("CREATE TABLE ADC_FICHA_TAB (Edicao VARCHAR(10), ChvIdentificacao VARCHAR(30), CodCompetencia VARCHAR(8), CodItemCompet VARCHAR(8), CodAvaliado INTEGER, CodAvaliador INTEGER, TipoAvaliador SMALLINT, CodConceitoSel INTEGER, Nota NUMERIC(18,6), CodConceitoSelConsensual INTEGER, NotaConsensual NUMERIC(18,6), CodGPConceitoSel VARCHAR(8), CodGPConceitoSelConsensual VARCHAR(8), PercentAting NUMERIC(18,6), PercentAtingConsensual NUMERIC(18,6), Justificativa VARCHAR(250))")
        oConn.Execute("CREATE TABLE ADC_PARAM_DET (ChvIdentificacao VARCHAR(30), CodCompetencia VARCHAR(8), CodItemCompet VARCHAR(8), CodPessoaAvaliado INTEGER, TipoAvaliacao SMALLINT)")
        oConn.Execute("INSERT INTO ADC_FICHA_TAB VALUES ('2020', '1234567890ABCD', 'C1', 'I1', 7, 9, 1, -1, 8, -1, -1, '', '', 0, 0, NULL)")
        oConn.Execute("INSERT INTO ADC_PARAM_DET VALUES ('1234567890ABCD', 'C1', 'I1', 7, 2)")
        oConn.Execute("CREATE TABLE ADC_COMPETENCIA_ITEM (CodCompetencia VARCHAR(30), CodItem VARCHAR(8))")
        oConn.Execute("INSERT INTO ADC_COMPETENCIA_ITEM VALUES ('C1', 'I1')")
        ' The base database has no SIS_CONTROLE_SERVICO, as the tests create it themselves; its
        ' key admits one row per version and step.
        oConn.Execute("CREATE TABLE SIS_CONTROLE_SERVICO (Versao VARCHAR(4) NOT NULL, NroServico SMALLINT NOT NULL, DataExecucao DATE, PRIMARY KEY (Versao, NroServico))")
        Roda(oConn, 821)
        ' Example: '1234567890ABCD' loses the '0' after its ninth character and comes back as
        ' '123456789ABCD'.
        Assert.Equal("123456789ABCD", CStr(Valor(oConn, "SELECT ChvIdentificacao FROM ADC_FICHA_TAB WHERE Nota = 8")))
    End Sub

    ' Step 820 keeps the old table when a row could not be copied (two rows with one key).
    <Fact>
    Public Sub CopiaQueFalhaGuardaATabela()
        Dim oConn = BancoBase("vt_passo_820")
        ' The two rows differ only in their last column.
        oConn.Execute("INSERT INTO ELEARNING_SESSAO_CONTEUDO_TEXTO VALUES ('001', 1, 'C1', 1, 'a')")
        oConn.Execute("INSERT INTO ELEARNING_SESSAO_CONTEUDO_TEXTO VALUES ('001', 1, 'C1', 1, 'b')")
        ' Assert.NotEmpty requires the failing copy to prompt; Roda answers Yes and the step still
        ' returns True, yet both rows must stay in the old table.
        Assert.NotEmpty(Roda(oConn, 820))
        Assert.Equal(2L, CLng(Valor(oConn, "SELECT COUNT(*) FROM ELEARNING_SESSAO_CONTEUDO_TEXTO")))
    End Sub

    ' Step 818 writes a total with cents under a culture whose decimal separator is a comma.
    <Fact>
    Public Sub TotalComCentavosEmPtBR()
        Dim oConn = BancoBase("vt_passo_818")
        oConn.Execute("CREATE TABLE CPJ_PROCESSO (Numero VARCHAR(20))")
        oConn.Execute("CREATE TABLE CPJ_FASE_DEPJUDICIAL (Processo VARCHAR(20), Valor NUMERIC(18,6), Pago SMALLINT)")
        oConn.Execute("INSERT INTO CPJ_PROCESSO VALUES ('P1')")
        ' Under pt-BR the decimal separator is a comma; the value read back must still be exactly
        ' 10.25, cents included.
        oConn.Execute("INSERT INTO CPJ_FASE_DEPJUDICIAL VALUES ('P1', 10.25, 1)")
        Roda(oConn, 818, "pt-BR")
        Assert.Equal(10.25D, CDec(Valor(oConn, "SELECT ValorDepRecursais FROM CPJ_PROCESSO WHERE Numero = 'P1'")))
    End Sub

    ' Running a step again keeps the rows of a table that already has the step's layout.
    <Fact>
    Public Sub ReexecucaoGuardaAsLinhas()
        Dim oConn = BancoBase("vt_passo_739")
        ' Step 1's chain runs first to give ESO_S1020_TAB_LOTACAO the layout that 739 and 749 then
        ' find on their runs.
        Roda(oConn, 1)
        ' The row is inserted between runs, so it survives only if the later steps keep what they
        ' find.
        oConn.Execute("INSERT INTO ESO_S1020_TAB_LOTACAO (DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codLotacao, idChvLotacao, Operacao) VALUES (DATE '2024-01-01', '10:00:00', '001', 1, 'L1', 'K1', 'I')")
        Roda(oConn, 739)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM ESO_S1020_TAB_LOTACAO")))
        Roda(oConn, 749)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM ESO_S1020_TAB_LOTACAO")))
        ' Step 28, already applied by step 1's chain, keeps the risk agent codes entered since.
        oConn.Execute("INSERT INTO SAU_CAD_RISCO (srsCodAgenteInsPerPen, srsCodAgenteAposEsp) VALUES ('01.01.001', '02.01.001')")
        Roda(oConn, 28)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM SAU_CAD_RISCO WHERE srsCodAgenteInsPerPen = '01.01.001' AND srsCodAgenteAposEsp = '02.01.001'")))

        ' Step 641 runs once to build ESO_CAD_TRABALHADOR, then again after a row has been added
        ' to it.
        oConn = BancoBase("vt_passo_641")
        Roda(oConn, 641)
        oConn.Execute("INSERT INTO ESO_CAD_TRABALHADOR (DataGeracao, HoraGeracao, CodEmpresa, NroFilial, chvIdentificacao) VALUES (DATE '2024-01-01', '10:00:00', '001', 1, 'K1')")
        Roda(oConn, 641)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM ESO_CAD_TRABALHADOR")))
    End Sub

    ' Steps that add or widen a column do so without a prompt, and record themselves, also after
    ' an earlier run that stopped halfway (638) or with nothing to fill (802).
    <Fact>
    Public Sub ColunasEControleDoServico()
        ' The tests create the control table themselves, with a key admitting one row per version
        ' and step, in the databases of steps that record there.
        Const Controle = "CREATE TABLE SIS_CONTROLE_SERVICO (Versao VARCHAR(4) NOT NULL, NroServico SMALLINT NOT NULL, DataExecucao DATE, PRIMARY KEY (Versao, NroServico))"
        Dim oConn = BancoBase("vt_passo_720")
        ' The column is narrowed to 50 first so step 720 has something to widen; the check reads
        ' 100 from information_schema, where PostgreSQL keeps unquoted names in lowercase.
        oConn.Execute("ALTER TABLE TREINAM_NR ALTER COLUMN tnrDenominacao TYPE VARCHAR(50)")
        Assert.Empty(Roda(oConn, 720))
        Assert.Equal(100, CInt(Valor(oConn, "SELECT character_maximum_length FROM information_schema.columns WHERE table_name = 'treinam_nr' AND column_name = 'tnrdenominacao'")))

        oConn = BancoBase("vt_passo_682")
        ' An empty list means the step opened no prompt.
        Assert.Empty(Roda(oConn, 682))
        Assert.True(CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodPessoaSubstituto"))

        oConn = BancoBase("vt_passo_814")
        oConn.Execute(Controle)
        Assert.Empty(Roda(oConn, 814))
        Assert.True(CRRotinas.fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP_PESS", "sreESReqEPIManutencao"))

        oConn = BancoBase("vt_passo_638")
        oConn.Execute(Controle)
        ' sleExmMedCplMenor18 is added by hand beforehand; the step must still add
        ' seiExmMedCplMenor18 and write exactly one control row.
        oConn.Execute("ALTER TABLE SAU_LOT_CARGO_EXAME ADD sleExmMedCplMenor18 SMALLINT")
        Roda(oConn, 638)
        Assert.True(CRRotinas.fSeJaExisteColuna("SAU_EXAME_INDIV", "seiExmMedCplMenor18"))
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM SIS_CONTROLE_SERVICO WHERE NroServico = 638")))

        oConn = BancoBase("vt_passo_802")
        oConn.Execute(Controle)
        ' With depESPlanPrivSaude already in place, exactly one control row must still appear for
        ' 802.
        oConn.Execute("ALTER TABLE DEPENDENTE ADD depESPlanPrivSaude SMALLINT")
        Roda(oConn, 802)
        Assert.Equal(1L, CLng(Valor(oConn, "SELECT COUNT(*) FROM SIS_CONTROLE_SERVICO WHERE NroServico = 802")))
    End Sub
End Class
