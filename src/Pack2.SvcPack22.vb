' Brings a database schema up to a service-pack level by running a fixed sequence of DDL and data
' statements. Each statement is guarded by an existence check, so a rerun skips steps already
' applied. The function emulates GoSub: each step fills mCmdSQL and mProcesso, pushes a return
' number onto PilhaRetorno and jumps to Executa, which runs the statement, advances the progress
' bar and pops the number in RetornaGoSub to resume at the matching RetornoN label. ALTER
' statements depend on mInc, mAP and mFP, which CRRotinas.InicializaVariaveis fills first. The
' result is an empty string on success, or the text that stopped the run.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' fTpDado type codes.
    Private Const mTpString As Short = 10
    Private Const mTpDate As Short = 8
    Private Const mTpInteger As Short = 4
    Private Const mTpSmallInt As Short = 3
    Private Const mTpDecimal As Short = 7
    ' fTpDado pVirg: 0 CREATE column, 3 middle ADD column, 4 last ADD column.
    Private Const CR_nColunaCreate As Short = 0
    Private Const CR_nColunaAdd As Short = 3
    Private Const CR_nUltimaColunaAdd As Short = 4

    ''' <summary>
    ''' Returns "" when every step ran or was skipped. Otherwise it returns why the run stopped:
    ''' tablespaces not supplied, the first non-empty result of fSvcPack669, fSvcPack691 or
    ''' fSvcPack597, or the error message after the user chose not to continue.
    ''' </summary>
    Public Function fSvcPack22() As String

        ' Holds the label number a step resumes at. Each step pushes once and Executa pops once,
        ' so the stack carries one pending number between a push and its pop in RetornaGoSub.
        Dim PilhaRetorno As New Stack(Of Integer)
        ' Any runtime error, including a failing statement inside Executa, lands in Trata_Erro
        ' with mProcesso and mCmdSQL still describing the step that failed.
        On Error GoTo Trata_Erro

        Dim mTabela As String = ""
        Dim mProcesso As String = ""
        ' iCol counts statements actually executed. Progresso is the percent added per statement,
        ' so skipped steps do not move the bar.
        Dim iCol As Short, Progresso As Double
        ' Ini and Fim hold character positions while Executa parses a CREATE statement. Ini also
        ' receives the result of CR_SetProgresso afterwards.
        Dim Ini As Short, Fim As Short
        Dim mMsg As String = ""
        Dim mCmdSQL As String = "", mAP As String = ""
        Dim mInc As String = "", mAlt As String = "", mFP As String = ""

        ' The progress window is set up before any work starts, with interruption switched off, so
        ' the user cannot stop the run partway through the steps.
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #22"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement adds 10 percent. The third statement shows 30, and from the
        ' tenth statement on the bar stays at 100 because of the cap in Executa.
        Progresso = 10 : iCol = 0

        ' Shows 10 percent before any statement runs (CShort(10 * 1) = 10).
        CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(Progresso * 1))
        DoEvents6()

        ' On Oracle every CREATE below appends both tablespace names, so both must be known first.
        ' The form is shown modally, and gfTSStatus then tells whether the user supplied them.
        If mClasseBD = CRRotinas.enumClasseBD.mBDOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not CRRotinas.gfTSStatus Then
                fSvcPack22 = "Tablespaces não informadas!"
                ' Leaving through Sair still calls CR_Termina, so the progress window is closed on
                ' this early exit too.
                GoTo Sair
            End If
        End If

        ' Must run before the first ALTER is built. Every ALTER is assembled as "ALTER TABLE name"
        ' & mInc & mAP, then the column fragments, then mFP.
        CRRotinas.InicializaVariaveis(mAlt, mInc, mAP, mFP)


        ' Return numbers are label names, not execution order. This drop uses 27 although it runs
        ' first.
        If CRRotinas.fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            mProcesso = "Excluindo ESO_AFAST_TEMPORARIO"
            mCmdSQL = "DROP TABLE ESO_AFAST_TEMPORARIO"
            PilhaRetorno.Push(27)
            GoTo Executa
        End If
Retorno27:
        ' fSvcPack669 runs after the drop. fSvcPack691 runs only if fSvcPack669 returned "". Any
        ' non-empty result ends the whole update and becomes the return value.
        fSvcPack22 = fSvcPack669()
        If fSvcPack22 = "" Then fSvcPack22 = fSvcPack691()
        If fSvcPack22 <> "" Then GoTo Sair


        ' Only the column named in the guard is tested. The ALTER adds all of its columns in one
        ' statement, so that single column stands for the whole group.
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiEscaninho") Then
            mProcesso = "Alterando PESSOA_FISICA"
            mCmdSQL = "ALTER TABLE PESSOA_FISICA" & mInc & mAP
            ' With one column, that column is also the last, so it takes CR_nUltimaColunaAdd. A
            ' size of 20 is passed with the string type code.
            mCmdSQL = mCmdSQL & "pfiEscaninho " & CRRotinas.fTpDado(mTpString, 20, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(1)
            GoTo Executa
        End If
Retorno1:

        If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_COLABORADORES") Then
            mProcesso = "Criando SAU_CIPA_COLABORADORES"
            ' mTableComplemento sits between CREATE and TABLE. Each column text is appended
            ' straight after the previous fTpDado result, so the CR_nColunaCreate fragment must
            ' supply the separator between columns and before the Constraint clause.
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_COLABORADORES ("
            mCmdSQL = mCmdSQL & "cclCodEmpresa " & CRRotinas.fTpDado(mTpString, 3, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "cclCodCIPA " & CRRotinas.fTpDado(mTpString, 10, True, CR_nColunaCreate)
            ' The third fTpDado argument is True on every primary-key column in these CREATEs, and
            ' on some non-key columns as well, such as plpCompetLP.
            mCmdSQL = mCmdSQL & "cclCodPessoa " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_CICOLAB "
            mCmdSQL = mCmdSQL & "Primary Key(cclCodEmpresa, cclCodCIPA, cclCodPessoa )"
            ' On Oracle the text reads "...Primary Key(...) USING INDEX TABLESPACE <index>)
            ' TABLESPACE <data>". The index clause belongs to the key constraint inside the column
            ' list, and the data tablespace follows the closing parenthesis. Other databases just
            ' close the list.
            If mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If
            ' Executa pops this 2 and jumps to Retorno2, which is also where control lands when
            ' the table already exists.
            PilhaRetorno.Push(2)
            GoTo Executa
        End If
Retorno2:

        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffPerAquisitivoLP") Then
            mProcesso = "Alterando PESSOA_FIS_FUNC"
            mCmdSQL = "ALTER TABLE PESSOA_FIS_FUNC" & mInc & mAP
            mCmdSQL = mCmdSQL & "pffPerAquisitivoLP " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(3)
            GoTo Executa
        End If
Retorno3:

        ' The guard tests the last of the three columns added. The first two take CR_nColunaAdd
        ' and the last takes CR_nUltimaColunaAdd.
        If Not CRRotinas.fSeJaExisteColuna("PROGRAMACAO_FERIAS", "prfAdtoCompetIniDesc") Then
            mProcesso = "Alterando PROGRAMACAO_FERIAS"
            mCmdSQL = "ALTER TABLE PROGRAMACAO_FERIAS" & mInc & mAP
            mCmdSQL = mCmdSQL & "prfAdtoSalario " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "prfAdtoNroParcelasDesc " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "prfAdtoCompetIniDesc " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(4)
            GoTo Executa
        End If
Retorno4:

        ' The key (plpCodPessoa, plpInicPerAquisitivo) allows one row per person and
        ' acquisition-period start.
        If Not CRRotinas.fSeJaExisteTabela("PROGRAMACAO_LIC_PREMIO") Then
            mProcesso = "Criando PROGRAMACAO_LIC_PREMIO"
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PROGRAMACAO_LIC_PREMIO ("
            mCmdSQL = mCmdSQL & "plpCodPessoa " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpInicPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpFimPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpInicUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpFimUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpAbonoPecuniario " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpTipoLicenca " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpCompetPagamento " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpNroDias " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpCodEmpresa " & CRRotinas.fTpDado(mTpString, 3, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpNroFilial " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpNroMatrExterno " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpCompetLP " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpStatus " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpSituacao " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpObservacao " & CRRotinas.fTpDado(mTpString, 255, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "plpInicPerAqsFerias " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_LICP "
            mCmdSQL = mCmdSQL & "Primary Key(plpCodPessoa,plpInicPerAquisitivo)"
            If mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If
            PilhaRetorno.Push(5)
            GoTo Executa
        End If
Retorno5:
        ' Same column set as PROGRAMACAO_LIC_PREMIO, minus company, branch, plpCompetLP and extra
        ' period columns, plus hlgAlteracaoManual, with the same two-column key.
        If Not CRRotinas.fSeJaExisteTabela("HIST_LIC_PREMIO_GOZO") Then
            mProcesso = "Criando HIST_LIC_PREMIO_GOZO"
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_LIC_PREMIO_GOZO ("
            mCmdSQL = mCmdSQL & "hlgCodPessoa " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgInicPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgFimPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgInicUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgFimUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgAbonoPecuniario " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgTipoLicenca " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgCompetPagamento " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgAlteracaoManual " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgNroDias " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgStatus " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgSituacao " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "hlgObservacao " & CRRotinas.fTpDado(mTpString, 255, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_LICPGZ "
            mCmdSQL = mCmdSQL & "Primary Key(hlgCodPessoa,hlgInicPerAquisitivo)"
            If mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If
            PilhaRetorno.Push(6)
            GoTo Executa
        End If
Retorno6:
        ' The temp table is dropped when present and then rebuilt at Retorno28, so each run
        ' recreates it from the definition below. If the drop fails and the user continues, the
        ' table still exists and the create at Retorno28 is skipped.
        If CRRotinas.fSeJaExisteTabela("HIST_LIC_PREMIO_GOZO_TEMP") Then
            mProcesso = "Excluindo HIST_LIC_PREMIO_GOZO_TEMP"
            mCmdSQL = "DROP TABLE HIST_LIC_PREMIO_GOZO_TEMP"
            PilhaRetorno.Push(28)
            GoTo Executa
        End If
Retorno28:
        If Not CRRotinas.fSeJaExisteTabela("HIST_LIC_PREMIO_GOZO_TEMP") Then
            mProcesso = "Criando HIST_LIC_PREMIO_GOZO_TEMP"
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_LIC_PREMIO_GOZO_TEMP ("
            ' NroEstacao leads the three-column key, so the same person and period can appear once
            ' for each NroEstacao value.
            mCmdSQL = mCmdSQL & "NroEstacao " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodPessoa " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "InicPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "FimPerAquisitivo " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "InicUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "FimUsofruicao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "AbonoPecuniario " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            ' TipoLicenca and Status are 255-character strings here, while the matching columns in
            ' HIST_LIC_PREMIO_GOZO are small integers.
            mCmdSQL = mCmdSQL & "TipoLicenca " & CRRotinas.fTpDado(mTpString, 255, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CompetPagamento " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "AlteracaoManual " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "NroDias " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Status " & CRRotinas.fTpDado(mTpString, 255, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Situacao " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Observacao " & CRRotinas.fTpDado(mTpString, 255, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_LICPGZTMP "
            mCmdSQL = mCmdSQL & "Primary Key(NroEstacao, CodPessoa,InicPerAquisitivo)"
            If mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If
            PilhaRetorno.Push(7)
            GoTo Executa
        End If
Retorno7:

        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiRacaCor") Then
            mProcesso = "Alterando PESSOA_FISICA"
            mCmdSQL = "ALTER TABLE PESSOA_FISICA" & mInc & mAP
            mCmdSQL = mCmdSQL & "pfiRacaCor " & CRRotinas.fTpDado(mTpString, 20, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(8)
            GoTo Executa
        End If
Retorno8:

        If Not CRRotinas.fSeJaExisteTabela("FILIAL_CALENDARIO") Then
            mProcesso = "Criando FILIAL_CALENDARIO"
            ' The opening parenthesis is appended separately, leaving a space before it. Executa's
            ' Access name cut still yields "FILIAL_CALENDARIO" because it trims the text taken
            ' before the first "(".
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE FILIAL_CALENDARIO "
            mCmdSQL = mCmdSQL & "("
            mCmdSQL = mCmdSQL & "CodEmpresa " & CRRotinas.fTpDado(mTpString, 3, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "NroFilial " & CRRotinas.fTpDado(mTpSmallInt, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Dia " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "TipoOcorrencia " & CRRotinas.fTpDado(mTpSmallInt, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CONSTRAINT PK_FILIAL_CAL "
            ' One TipoOcorrencia per company, branch and day, since the key is (CodEmpresa,
            ' NroFilial, Dia).
            mCmdSQL = mCmdSQL & "PRIMARY KEY(CodEmpresa, NroFilial, Dia) "
            If CRRotinas.mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If

            PilhaRetorno.Push(9)
            GoTo Executa
        End If
Retorno9:
        ' Links a holder to a substitute. The key (CodPessoaTitular, DataVigenciaTit,
        ' CodPessoaSubstituto, DataDesignacao) allows several designations of the same substitute
        ' on different dates.
        If Not CRRotinas.fSeJaExisteTabela("HIST_FUNCAO_CONFIANCA") Then
            mProcesso = "Criando HIST_FUNCAO_CONFIANCA"
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_FUNCAO_CONFIANCA ("
            mCmdSQL = mCmdSQL & "CodPessoaTitular " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodEmpresaTit " & CRRotinas.fTpDado(mTpString, 3, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "FilialTit " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodTabelaTit " & CRRotinas.fTpDado(mTpString, 8, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataVigenciaTit " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodGratificacaoTit " & CRRotinas.fTpDado(mTpString, 8, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodPessoaSubstituto " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodEmpresaSub " & CRRotinas.fTpDado(mTpString, 3, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "FilialSub " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodTabelaSub " & CRRotinas.fTpDado(mTpString, 8, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataVigenciaSub " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodGratificacaoSub " & CRRotinas.fTpDado(mTpString, 8, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataDesignacao " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodAtoDesignacao " & CRRotinas.fTpDado(mTpString, 50, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataDispensa " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "CodAtoDispensa " & CRRotinas.fTpDado(mTpString, 50, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "TipoAtrib " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "TipoSubs " & CRRotinas.fTpDado(mTpInteger, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "OBS " & CRRotinas.fTpDado(mTpString, 200, False, CR_nColunaCreate)
            ' The decimal type is passed with size 0, so its precision is whatever fTpDado
            ' produces for mTpDecimal.
            mCmdSQL = mCmdSQL & "Valor " & CRRotinas.fTpDado(mTpDecimal, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataVigenciaInicioSub " & CRRotinas.fTpDado(mTpDate, 0, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "DataVigenciaFimSub " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_SUBST "
            mCmdSQL = mCmdSQL & "Primary Key(CodPessoaTitular,DataVigenciaTit,CodPessoaSubstituto,DataDesignacao)"
            If CRRotinas.mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If

            PilhaRetorno.Push(10)
            GoTo Executa
        End If
Retorno10:
        ' ElegivelFuncConf is the only column added, so it is also the last one.
        If Not CRRotinas.fSeJaExisteColuna("CES_CARGO", "ElegivelFuncConf") Then
            mProcesso = "Alterando CES_CARGO"
            mCmdSQL = "ALTER TABLE CES_CARGO" & mInc & mAP
            mCmdSQL = mCmdSQL & "ElegivelFuncConf " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(11)
            GoTo Executa
        End If
Retorno11:
        ' The guard tests the first of eight columns. Seven take CR_nColunaAdd and
        ' gpsValorIncorporacao, the last, takes CR_nUltimaColunaAdd.
        If Not CRRotinas.fSeJaExisteColuna("GRATIF_PESSOA", "gpsAtoDesignacao") Then
            mProcesso = "Alterando GRATIF_PESSOA"
            mCmdSQL = "ALTER TABLE GRATIF_PESSOA" & mInc & mAP
            mCmdSQL = mCmdSQL & "gpsAtoDesignacao " & CRRotinas.fTpDado(mTpString, 50, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsAtoDispensa " & CRRotinas.fTpDado(mTpString, 50, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsAtoIncorporacao " & CRRotinas.fTpDado(mTpString, 50, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsIncorporaFuncao " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsDataIniFuncConf " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsDataFimFuncConf " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsDataIncorporacao " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "gpsValorIncorporacao " & CRRotinas.fTpDado(mTpDecimal, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(12)
            GoTo Executa
        End If
Retorno12:
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodPessoaSubstituto") Then
            mProcesso = "Alterando PESSOA_FUNC"
            mCmdSQL = "ALTER TABLE PESSOA_FUNC" & mInc & mAP
            mCmdSQL = mCmdSQL & "pfuCodPessoaSubstituto " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(13)
            GoTo Executa
        End If
Retorno13:
        ' This is the only ALTER that first checks the table exists; without FIN_FORNECFIN the
        ' step is skipped. Retorno14 sits outside both Ifs, so either skip lands there.
        If CRRotinas.fSeJaExisteTabela("FIN_FORNECFIN") Then
            If Not CRRotinas.fSeJaExisteColuna("FIN_FORNECFIN", "CodAlternativo") Then
                mProcesso = "Alterando FIN_FORNECFIN"
                mCmdSQL = "ALTER TABLE FIN_FORNECFIN" & mInc & mAP
                mCmdSQL = mCmdSQL & "CodAlternativo " & CRRotinas.fTpDado(mTpString, 50, False, CR_nUltimaColunaAdd)
                mCmdSQL = mCmdSQL & mFP
                PilhaRetorno.Push(14)
                GoTo Executa
            End If
        End If
Retorno14:

        If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA_ATIVIDADES", "csaCodPessoa") Then
            mProcesso = "Alterando SAU_CIPA_ATIVIDADES"
            mCmdSQL = "ALTER TABLE SAU_CIPA_ATIVIDADES" & mInc & mAP
            mCmdSQL = mCmdSQL & "csaCodPessoa " & CRRotinas.fTpDado(mTpInteger, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(15)
            GoTo Executa
        End If
Retorno15:

        ' TPDOCUM is created before its CARACTERISTICA_HEADER row is rewritten at Retorno17.
        If Not CRRotinas.fSeJaExisteTabela("TPDOCUM") Then
            mProcesso = "Criando TPDOCUM"
            mCmdSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPDOCUM ("
            mCmdSQL = mCmdSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(mTpString, 10, True, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "cadDenominacao " & CRRotinas.fTpDado(mTpString, 70, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "cadReserva " & CRRotinas.fTpDado(mTpString, 20, False, CR_nColunaCreate)
            mCmdSQL = mCmdSQL & "Constraint PK_TPDOCUM "
            mCmdSQL = mCmdSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = CRRotinas.enumClasseBD.mBDOracle Then
                mCmdSQL = mCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mCmdSQL = mCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mCmdSQL = mCmdSQL & ")"
            End If
            PilhaRetorno.Push(16)
            GoTo Executa
        End If
Retorno16:
        If Not CRRotinas.fSeJaExisteColuna("FOLHA_RESUMO", "CodLotacaoRel") Then
            mProcesso = "Alterando FOLHA_RESUMO"
            mCmdSQL = "ALTER TABLE FOLHA_RESUMO" & mInc & mAP
            mCmdSQL = mCmdSQL & "CodLotacaoRel " & CRRotinas.fTpDado(mTpString, 17, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(17)
            GoTo Executa
        End If
Retorno17:
        ' Runs on every pass, with no guard. Deleting the TPDOCUM header before inserting it keeps
        ' a rerun from adding a second row. The mProcesso set here also labels the INSERT.
        mProcesso = "Atualizando Características..."
        mCmdSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPDOCUM'"
        PilhaRetorno.Push(18)
        GoTo Executa
Retorno18:
        ' The INSERT has no column list, so the four values must match the column order of
        ' CARACTERISTICA_HEADER.
        mCmdSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPDOCUM','Tipos de Documento',1,NULL)"
        PilhaRetorno.Push(19)
        GoTo Executa
Retorno19:
        ' The same four document columns (number, 3-character type, date, 250-character note) are
        ' added to HIST_LOTACAO, HIST_MOVIMENTACAO and the two RGL history tables, each guarded by
        ' its number column.
        If Not CRRotinas.fSeJaExisteColuna("HIST_LOTACAO", "hltNroDocumento") Then
            mProcesso = "Alterando HIST_LOTACAO"
            mCmdSQL = "ALTER TABLE HIST_LOTACAO" & mInc & mAP
            mCmdSQL = mCmdSQL & "hltNroDocumento " & CRRotinas.fTpDado(mTpString, 40, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hltTipoDocumento " & CRRotinas.fTpDado(mTpString, 3, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hltDataDocumento " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hltObservacaoDocumento " & CRRotinas.fTpDado(mTpString, 250, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(20)
            GoTo Executa
        End If
Retorno20:

        If Not CRRotinas.fSeJaExisteColuna("HIST_MOVIMENTACAO", "hmvNroDocumento") Then
            mProcesso = "Alterando HIST_MOVIMENTACAO"
            mCmdSQL = "ALTER TABLE HIST_MOVIMENTACAO" & mInc & mAP
            mCmdSQL = mCmdSQL & "hmvNroDocumento " & CRRotinas.fTpDado(mTpString, 40, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hmvTipoDocumento " & CRRotinas.fTpDado(mTpString, 3, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hmvDataDocumento " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "hmvObservacaoDocumento " & CRRotinas.fTpDado(mTpString, 250, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(21)
            GoTo Executa
        End If
Retorno21:


        If Not CRRotinas.fSeJaExisteColuna("RGL_HISTORICO_SALARIAL", "NroDocumento") Then
            mProcesso = "Alterando RGL_HISTORICO_SALARIAL"
            mCmdSQL = "ALTER TABLE RGL_HISTORICO_SALARIAL" & mInc & mAP
            mCmdSQL = mCmdSQL & "NroDocumento " & CRRotinas.fTpDado(mTpString, 40, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "TipoDocumento " & CRRotinas.fTpDado(mTpString, 3, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "DataDocumento " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "ObservacaoDocumento " & CRRotinas.fTpDado(mTpString, 250, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(22)
            GoTo Executa
        End If
Retorno22:
        If Not CRRotinas.fSeJaExisteColuna("RGL_HISTORICO_HORARIO", "NroDocumento") Then
            mProcesso = "Alterando RGL_HISTORICO_HORARIO"
            mCmdSQL = "ALTER TABLE RGL_HISTORICO_HORARIO" & mInc & mAP
            mCmdSQL = mCmdSQL & "NroDocumento " & CRRotinas.fTpDado(mTpString, 40, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "TipoDocumento " & CRRotinas.fTpDado(mTpString, 3, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "DataDocumento " & CRRotinas.fTpDado(mTpDate, 0, False, CR_nColunaAdd)
            mCmdSQL = mCmdSQL & "ObservacaoDocumento " & CRRotinas.fTpDado(mTpString, 250, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP
            PilhaRetorno.Push(23)
            GoTo Executa
        End If
Retorno23:


        If Not CRRotinas.fSeJaExisteColuna("TRN_CURSO", "crsHabilitado") Then
            mProcesso = "Alterando TRN_CURSO"
            mCmdSQL = "ALTER TABLE TRN_CURSO" & mInc & mAP
            mCmdSQL = mCmdSQL & "crsHabilitado " & CRRotinas.fTpDado(mTpSmallInt, 0, False, CR_nUltimaColunaAdd)
            mCmdSQL = mCmdSQL & mFP

            PilhaRetorno.Push(24)
            GoTo Executa
        End If
Retorno24:
        ' fSvcPack597 runs after all schema steps here. A non-empty result leaves through Sair
        ' before the version row is written.
        fSvcPack22 = fSvcPack597()
        If fSvcPack22 <> "" Then GoTo Sair
        mProcesso = "Alterando DB_VERSAO"
        ' Delete then insert keeps exactly one '7770SP22' row however often the pack is run.
        mCmdSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP22'"
        PilhaRetorno.Push(25)
        GoTo Executa
Retorno25:

        mCmdSQL = "INSERT INTO DB_VERSAO VALUES("
        mCmdSQL = mCmdSQL & "'7770SP22',"
        ' Today's date is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit,
        ' which supplies the date value appended to the INSERT.
        mCmdSQL = mCmdSQL & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mCmdSQL = mCmdSQL & ")"

        PilhaRetorno.Push(26)
        GoTo Executa
Retorno26:
        ' Forces the bar to 100 even when fewer than ten statements ran.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack22 = ""

' Reached on success, on early stops and through Resume Sair from the error handler. CR_Termina
' closes the progress window on every one of these paths.
Sair:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' The message holds the error number, its description, the step name and the full
        ' statement text, so the user sees exactly which SQL failed.
        mMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
               "Processo: " & mProcesso & vbCrLf & mCmdSQL
        ' Yes resumes at the statement after the one that failed. A failed Execute therefore still
        ' updates progress and pops its return number, and the run goes on. No makes the message
        ' the return value.
        If MsgBox6(mMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack22 = mMsg
        Resume Sair

Executa:
        ' Every statement passes through here, so this pair of calls is the single point where SQL
        ' reaches the database.
        AtualizaPostgres(mCmdSQL)
        mHdlADO.Execute(mCmdSQL)

        ' On Access only, each CREATE is followed by sSetPermiteStrNula on the new table. ALTER,
        ' DROP, DELETE and INSERT texts give Ini = 0 and skip it.
        If mClasseBD = CRRotinas.enumClasseBD.mBDAccess Then
            ' For "CREATE <complement> TABLE TPDOCUM (", Ini is 1 and Fim is the position of "(".
            ' The text between them trims to "TPDOCUM".
            Ini = InStr(mCmdSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If Ini <> 0 Then
                Fim = InStr(mCmdSQL, "(")
                ' The name is cut between the end of the CREATE prefix and the first "(", so it
                ' follows the length of mTableComplemento.
                mTabela = Trim(Mid(mCmdSQL, Ini + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), Fim - Ini - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        ' Progress is min(iCol * 10, 100). The fourth executed statement shows 40, and the twelfth
        ' computes 120 and is capped at 100.
        iCol = iCol + 1
        ' DoEvents6 lets the progress window repaint between statements.
        Ini = (CRRotinas.oProg.CR_SetProgresso(mProcesso, CShort(If(iCol * Progresso > 100, 100, iCol * Progresso)))) : DoEvents6()
        GoTo RetornaGoSub

RetornaGoSub:
        ' An empty stack means Executa was reached without a pushed return. Error 3 is the Return
        ' without GoSub code and goes to Trata_Erro.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Every value pushed above, 1 through 28, has a Case here. A value with no Case would fall
        ' through to End Function.
        Select Case PilhaRetorno.Pop()
            Case 1 : GoTo Retorno1
            Case 2 : GoTo Retorno2
            Case 3 : GoTo Retorno3
            Case 4 : GoTo Retorno4
            Case 5 : GoTo Retorno5
            Case 6 : GoTo Retorno6
            Case 7 : GoTo Retorno7
            Case 8 : GoTo Retorno8
            Case 9 : GoTo Retorno9
            Case 10 : GoTo Retorno10
            Case 11 : GoTo Retorno11
            Case 12 : GoTo Retorno12
            Case 13 : GoTo Retorno13
            Case 14 : GoTo Retorno14
            Case 15 : GoTo Retorno15
            Case 16 : GoTo Retorno16
            Case 17 : GoTo Retorno17
            Case 18 : GoTo Retorno18
            Case 19 : GoTo Retorno19
            Case 20 : GoTo Retorno20
            Case 21 : GoTo Retorno21
            Case 22 : GoTo Retorno22
            Case 23 : GoTo Retorno23
            Case 24 : GoTo Retorno24
            Case 25 : GoTo Retorno25
            Case 26 : GoTo Retorno26
            Case 27 : GoTo Retorno27
            Case 28 : GoTo Retorno28
        End Select

    End Function


End Module
