' Brings the database schema up to service pack 743 and records that the pack ran. A fixed
' sequence of steps each checks whether a table or column exists and, if it does not, builds a
' CREATE TABLE or ALTER TABLE statement for the current database class. A step hands its statement
' to the shared Pulo block by pushing a step number on mStack and jumping there. Pulo runs the
' SQL, advances the progress window, pops the number and jumps to the label of the next step, so
' the GoTo jumps act as a subroutine call. The service is then recorded in SIS_CONTROLE_SERVICO
' with a DELETE and an INSERT through the same block, and the function returns an empty string on
' success or a message text otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack2

    ''' <summary>
    ''' Returns "" only after every step and both version statements have passed through Pulo. It
    ''' returns the tablespace message when the tablespace request fails, or the error text when the
    ''' user declines to continue after an error.
    ''' </summary>
    Function fSvcPack743() As String
        Dim mTitulo As String = ""
        ' mPos holds the CREATE prefix position during name extraction in Pulo, and is later
        ' reused for the value CR_SetProgresso returns.
        Dim mPos, mPosFim As Short
        Dim mTexto As String = ""
        Dim mTableName As String = ""
        Dim mSQL As String
        ' Counts the statements executed so far; only statements that reach Pulo increase it, and
        ' it alone drives the progress value.
        Dim mNroPeso As Short
        Dim mPercPeso As Double
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        ' Holds the return number of the pending step between a GoTo Pulo and the jump back. Every
        ' step pushes exactly one number before jumping and Pulo pops one, so at most one entry is
        ' waiting at a time.
        Dim mStack As New Stack(Of Integer)

        ' Any runtime error lands in TrataErro, including the one Pulo raises itself. That block
        ' either resumes after the failing statement or ends the function with the error text.
        On Error GoTo TrataErro

        mSQL = ""

        ' The progress window set up here stays open across all steps until CR_Termina runs at
        ' Fim.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 743"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed statement adds mPercPeso (100 / 19) to the progress value. The initial
        ' check shows one share.
        mPercPeso = 100 / 19
        mNroPeso = 0
        ' Worked value: mPercPeso is 100 / 19 ≈ 5.263, so this first call shows CShort(5.263) = 5.
        oProg.CR_SetProgresso("Verificação", CShort(mPercPeso * 1))
        DoEvents6()
        ' For mClasseBD = 1 every CREATE below appends tablespace clauses built from gsTSINDEX and
        ' gsTSDADOS, so both must be non-empty before the first statement is built. If either is
        ' empty, they are requested here.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTitulo = "Solicitação Tablespaces"
            ' The outcome of this request is read from gfTSStatus right after the call.
            Call SPTablespace.Show(1, Nothing)
            ' On a False status nothing has been executed yet. The message becomes the return
            ' value, and Fim closes the progress window.
            If gfTSStatus = False Then fSvcPack743 = "Tablespaces não informadas!" : GoTo Fim
        End If
        ' The ALTER steps wrap their columns in mInc, mAP and mFP. These get
        ' their values only through this call, so it must run before the first ALTER.
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Every step follows the same pattern: test for the object, build the statement in mSQL,
        ' and set mTitulo for the progress and error text. It then pushes the number whose Case
        ' leads to the next label and jumps to Pulo. When the object already exists, the step
        ' falls through to the next label without running anything or advancing progress.
        If Not fSeJaExisteTabela("ADC_COMPETENCIA") Then
            mTitulo = "Criando ADC_COMPETENCIA"
            ' mTableComplemento sits between CREATE and TABLE, and Pulo searches for this same
            ' prefix to recover the table name, so both places must build it identically.
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_COMPETENCIA ("
            ' No commas are written between column definitions or before CONSTRAINT, so the
            ' separators come from the text fTpDado returns. True is passed for the columns listed
            ' in the primary key, and False for all others.
            mSQL = mSQL & "CodCompetencia " & fTpDado(10, 30, True)
            mSQL = mSQL & "Denominacao " & fTpDado(10, 70, False)
            mSQL = mSQL & "Descricao01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao03 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao04 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao05 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao06 " & fTpDado(10, 250, False)
            mSQL = mSQL & "CodGrupoEscala " & fTpDado(10, 8, False)
            mSQL = mSQL & "CodPessoaVinculada " & fTpDado(4, , False)
            mSQL = mSQL & "ExibePortal " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_COMPETAV"
            mSQL = mSQL & " PRIMARY KEY (CodCompetencia)"
            ' For mClasseBD = 1 the primary key index and the table get separate tablespaces, and
            ' the column list closes before the table's TABLESPACE clause. Every other class just
            ' closes the column list.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' 1 sends Pulo back to JmpAdcCompet, the label right after this step. A number only
            ' has to match its Case, not its position in the sequence.
            mStack.Push(1)
            GoTo Pulo
        End If

JmpAdcCompet:

        If Not fSeJaExisteTabela("ADC_COMPETENCIA_ITEM") Then
            mTitulo = "Criando ADC_COMPETENCIA_ITEM"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_COMPETENCIA_ITEM ("
            mSQL = mSQL & "CodCompetencia " & fTpDado(10, 30, True)
            mSQL = mSQL & "CodItem " & fTpDado(10, 8, True)
            mSQL = mSQL & "Denominacao " & fTpDado(10, 70, False)
            mSQL = mSQL & "Descricao01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao03 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao04 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao05 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao06 " & fTpDado(10, 250, False)
            mSQL = mSQL & "CodGrupoConceitos " & fTpDado(10, 8, False)
            mSQL = mSQL & "Desativada " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_COMPETIAV"
            mSQL = mSQL & " PRIMARY KEY (CodCompetencia, CodItem)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(2)
            GoTo Pulo
        End If

JmpWebCompetItem:

        If Not fSeJaExisteTabela("WEB_ADC_COMPETENCIA_ITEM") Then
            mTitulo = "Criando WEB_ADC_COMPETENCIA_ITEM"
            mSQL = "CREATE " & mTableComplemento & " TABLE WEB_ADC_COMPETENCIA_ITEM ("
            mSQL = mSQL & "CodRequisitante " & fTpDado(4, , True)
            mSQL = mSQL & "CodCompetencia " & fTpDado(10, 30, True)
            mSQL = mSQL & "CodItem " & fTpDado(10, 8, True)
            mSQL = mSQL & "Denominacao " & fTpDado(10, 70, False)
            mSQL = mSQL & "Descricao01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao03 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao04 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao05 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Descricao06 " & fTpDado(10, 250, False)
            mSQL = mSQL & "CodGrupoConceitos " & fTpDado(10, 8, False)
            mSQL = mSQL & "DataSolicitacao " & fTpDado(8, , False)
            mSQL = mSQL & "DataAprovacao " & fTpDado(8, , False)
            mSQL = mSQL & "Situacao " & fTpDado(3, , False)
            mSQL = mSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False)
            mSQL = mSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False)
            mSQL = mSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False)
            mSQL = mSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False)
            mSQL = mSQL & "CodAprovador " & fTpDado(4, , False)
            mSQL = mSQL & "PesoItem " & fTpDado(7, , False)
            mSQL = mSQL & " CONSTRAINT PK_WCOMPIAV"
            mSQL = mSQL & " PRIMARY KEY (CodRequisitante, CodCompetencia, CodItem)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(3)
            GoTo Pulo
        End If

JmpWebCompetItemAdd_PesoItem:
        ' The CREATE above already defines PesoItem, so this step runs only when
        ' WEB_ADC_COMPETENCIA_ITEM existed before without that column.
        If Not fSeJaExisteColuna("WEB_ADC_COMPETENCIA_ITEM", "PesoItem") Then
            mTitulo = "Alterando WEB_ADC_COMPETENCIA_ITEM"
            ' The text between the table name and the column, and the text after it, come entirely
            ' from mInc, mAP and mFP, not from this code.
            mSQL = "ALTER TABLE WEB_ADC_COMPETENCIA_ITEM" & mInc & mAP
            ' In the ALTER steps the last column gets 4 as fTpDado's fourth argument and an
            ' earlier column gets 3, as the ExibePortal step shows. The CREATE steps leave that
            ' argument out.
            mSQL = mSQL & "PesoItem " & fTpDado(7, , False, 4)
            mSQL = mSQL & mFP
            mStack.Push(4)
            GoTo Pulo
        End If

JmpAdcGrupoConceitos:

        If Not fSeJaExisteTabela("ADC_GRUPO_CONCEITOS") Then
            mTitulo = "Criando ADC_GRUPO_CONCEITOS"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_GRUPO_CONCEITOS ("
            mSQL = mSQL & "CodGrupo " & fTpDado(10, 8, True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 70, False)
            mSQL = mSQL & "Desativado " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCGCONC"
            mSQL = mSQL & " PRIMARY KEY (CodGrupo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(5)
            GoTo Pulo
        End If

JmpAdcConceitoAvaliacao:

        If Not fSeJaExisteTabela("ADC_CONCEITO_AVALIACAO") Then
            mTitulo = "Criando ADC_CONCEITO_AVALIACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_CONCEITO_AVALIACAO ("
            mSQL = mSQL & "CodConceito " & fTpDado(4, , True)
            mSQL = mSQL & "CodGrupo " & fTpDado(10, 8, True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 50, False)
            mSQL = mSQL & "NroPontos " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCCONC"
            mSQL = mSQL & " PRIMARY KEY (CodConceito, CodGrupo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(6)
            GoTo Pulo
        End If

JmpAdcGrupoEscalas:

        If Not fSeJaExisteTabela("ADC_GRUPO_ESCALAS") Then
            mTitulo = "Criando ADC_GRUPO_ESCALAS"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_GRUPO_ESCALAS ("
            mSQL = mSQL & "CodGrupo " & fTpDado(10, 8, True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 70, False)
            mSQL = mSQL & "Desativado " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCGESCL"
            mSQL = mSQL & " PRIMARY KEY (CodGrupo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(7)
            GoTo Pulo
        End If

JmpAdcEscalaNotas:

        If Not fSeJaExisteTabela("ADC_ESCALA_NOTAS") Then
            mTitulo = "Criando ADC_ESCALA_NOTAS"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_ESCALA_NOTAS ("
            mSQL = mSQL & "CodEscala " & fTpDado(4, , True)
            mSQL = mSQL & "CodGrupoEscala " & fTpDado(10, 8, True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 50, False)
            mSQL = mSQL & "ValorIni " & fTpDado(7, , False)
            mSQL = mSQL & "ValorFim " & fTpDado(7, , False)
            mSQL = mSQL & "OrdemGrauEquiv " & fTpDado(4, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCESCL"
            mSQL = mSQL & " PRIMARY KEY (CodEscala, CodGrupoEscala)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(8)
            GoTo Pulo
        End If

JmpAdcAvaliador:

        If Not fSeJaExisteTabela("ADC_AVALIADOR") Then
            mTitulo = "Criando ADC_AVALIADOR"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_AVALIADOR ("
            mSQL = mSQL & "CodAvaliador " & fTpDado(4, , True)
            mSQL = mSQL & "NomeAvaliador " & fTpDado(10, 70, False)
            mSQL = mSQL & "CodPessoa " & fTpDado(4, , False)
            mSQL = mSQL & "Usuario " & fTpDado(10, 40, False)
            mSQL = mSQL & "Pwd " & fTpDado(10, 25, False)
            mSQL = mSQL & "PwdTemp " & fTpDado(10, 25, False)
            mSQL = mSQL & "Email " & fTpDado(10, 70, False)
            mSQL = mSQL & "TrocaSenhaProxAc " & fTpDado(3, , False)
            mSQL = mSQL & "Desativado " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCAVAL"
            mSQL = mSQL & " PRIMARY KEY (CodAvaliador)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(9)
            GoTo Pulo
        End If

JmpAdcAvaliadorEmpresa:
        If Not fSeJaExisteTabela("ADC_AVALIADOR_EMPRESA") Then
            mTitulo = "Criando ADC_AVALIADOR_EMPRESA"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_AVALIADOR_EMPRESA ("
            mSQL = mSQL & "CodAvaliador " & fTpDado(4, , True)
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & " CONSTRAINT PK_ADCAVALE"
            mSQL = mSQL & " PRIMARY KEY (CodAvaliador, CodEmpresa)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(10)
            GoTo Pulo
        End If

JmpAdcParam:

        If Not fSeJaExisteTabela("ADC_PARAM") Then
            mTitulo = "Criando ADC_PARAM"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_PARAM ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "Edicao " & fTpDado(10, 10, True)
            mSQL = mSQL & "NomeAvaliacao " & fTpDado(10, 70, False)
            mSQL = mSQL & "TipoAvaliacao " & fTpDado(3, , False)
            mSQL = mSQL & "Abrangencia " & fTpDado(3, , False)
            mSQL = mSQL & "PermiteIndividual " & fTpDado(3, , False)
            mSQL = mSQL & "UsaConsensual " & fTpDado(3, , False)
            mSQL = mSQL & "PesoTotal " & fTpDado(7, , False)
            mSQL = mSQL & "TipoPeso " & fTpDado(3, , False)
            mSQL = mSQL & "DataIniInclusao " & fTpDado(8, , False)
            mSQL = mSQL & "DataFimInclusao " & fTpDado(8, , False)
            mSQL = mSQL & "DataIniRevisao " & fTpDado(8, , False)
            mSQL = mSQL & "DataFimRevisao " & fTpDado(8, , False)
            mSQL = mSQL & "DataIniTabulacao " & fTpDado(8, , False)
            mSQL = mSQL & "DataFimTabulacao " & fTpDado(8, , False)
            mSQL = mSQL & "PermiteAlterarResposta " & fTpDado(3, , False)
            mSQL = mSQL & "PermiteCadastroPDI " & fTpDado(3, , False)
            mSQL = mSQL & "PermiteAvaliacaoExtra " & fTpDado(3, , False)
            mSQL = mSQL & "TextoAbertura01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "TextoAbertura02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "TextoFim01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "TextoFim02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Q1 " & fTpDado(3, , False)
            mSQL = mSQL & "Q2 " & fTpDado(3, , False)
            mSQL = mSQL & "Q3 " & fTpDado(3, , False)
            mSQL = mSQL & "Q4 " & fTpDado(3, , False)
            mSQL = mSQL & "Finalizada " & fTpDado(3, , False)
            mSQL = mSQL & "UsaFichaMetas " & fTpDado(3, , False)
            mSQL = mSQL & "QtdMinMetas " & fTpDado(3, , False)
            mSQL = mSQL & "QtdMaxMetas " & fTpDado(3, , False)
            mSQL = mSQL & "CodGrupoTendencias " & fTpDado(4, , False)
            mSQL = mSQL & "TempoMinAdmissao " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCPARAM"
            mSQL = mSQL & " PRIMARY KEY (CodEmpresa, Edicao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' 26 leads to JmpAdcParamDet. Numbers 11 and 12 belong to the version steps, so
            ' numbering jumps ahead here, and any new step needs an unused number plus a matching
            ' Case.
            mStack.Push(26)
            GoTo Pulo
        End If

JmpAdcParamDet:

        If Not fSeJaExisteTabela("ADC_PARAM_DET") Then
            mTitulo = "Criando ADC_PARAM_DET"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_PARAM_DET ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "Edicao " & fTpDado(10, 10, True)
            mSQL = mSQL & "ChvIdentificacao " & fTpDado(10, 250, True)
            mSQL = mSQL & "CodCompetencia " & fTpDado(10, 30, True)
            mSQL = mSQL & "CodItemCompet " & fTpDado(10, 8, True)
            mSQL = mSQL & "TipoAvaliacao " & fTpDado(3, , True)
            mSQL = mSQL & "NroFilial " & fTpDado(4, , False)
            mSQL = mSQL & "CodLotacao " & fTpDado(10, 17, False)
            mSQL = mSQL & "CodGrupoCargos " & fTpDado(10, 8, False)
            mSQL = mSQL & "CodCargo " & fTpDado(10, 8, False)
            mSQL = mSQL & "CodPessoaAvaliado " & fTpDado(4, , False)
            mSQL = mSQL & "CodPessoaRespons " & fTpDado(4, , False)
            mSQL = mSQL & "NroItem " & fTpDado(4, , False)
            mSQL = mSQL & "PesoItem " & fTpDado(7, , False)
            mSQL = mSQL & "Finalizada " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCPDET"
            mSQL = mSQL & " PRIMARY KEY (CodEmpresa, Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, TipoAvaliacao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(27)
            GoTo Pulo
        End If

JmpAdcParamDetAvpTPAval:

        If Not fSeJaExisteTabela("ADC_PARAM_DET_TPAVAL") Then
            mTitulo = "Criando ADC_PARAM_DET_TPAVAL"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_PARAM_DET_TPAVAL ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "Edicao " & fTpDado(10, 10, True)
            mSQL = mSQL & "ChvIdentificacao " & fTpDado(10, 250, True)
            mSQL = mSQL & "TipoAvaliacao " & fTpDado(3, , True)
            mSQL = mSQL & "TipoAvaliador " & fTpDado(3, , True)
            mSQL = mSQL & "QtdAvaliadores " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCTPAV"
            mSQL = mSQL & " PRIMARY KEY (CodEmpresa, Edicao, ChvIdentificacao, TipoAvaliacao, TipoAvaliador)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(28)
            GoTo Pulo
        End If

JmpAdcFichaTab:

        If Not fSeJaExisteTabela("ADC_FICHA_TAB") Then
            mTitulo = "Criando ADC_FICHA_TAB"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_FICHA_TAB ("
            mSQL = mSQL & "Edicao " & fTpDado(10, 10, True)
            mSQL = mSQL & "ChvIdentificacao " & fTpDado(10, 250, True)
            mSQL = mSQL & "CodCompetencia " & fTpDado(10, 30, True)
            mSQL = mSQL & "CodItemCompet " & fTpDado(10, 8, True)
            mSQL = mSQL & "CodAvaliado " & fTpDado(4, , True)
            mSQL = mSQL & "CodAvaliador " & fTpDado(4, , True)
            mSQL = mSQL & "TipoAvaliador " & fTpDado(3, , True)
            mSQL = mSQL & "CodConceitoSel " & fTpDado(3, , False)
            mSQL = mSQL & "Nota " & fTpDado(7, , False)
            mSQL = mSQL & "CodConceitoSelConsensual " & fTpDado(3, , False)
            mSQL = mSQL & "NotaConsensual " & fTpDado(7, , False)
            mSQL = mSQL & "CodGPConceitoSel " & fTpDado(10, 8, False)
            mSQL = mSQL & "CodGPConceitoSelConsensual " & fTpDado(10, 8, False)
            mSQL = mSQL & " CONSTRAINT PK_ADCTAB"
            mSQL = mSQL & " PRIMARY KEY (Edicao, ChvIdentificacao, CodCompetencia, "
            mSQL = mSQL & "CodItemCompet, CodAvaliado, CodAvaliador, TipoAvaliador)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(30)
            GoTo Pulo
        End If

JmpAdcGrupoTendenciaAvaliacao:

        If Not fSeJaExisteTabela("ADC_GRUPO_TENDENCIA_AVALIACAO") Then
            mTitulo = "Criando ADC_GRUPO_TENDENCIA_AVALIACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_GRUPO_TENDENCIA_AVALIACAO ("
            mSQL = mSQL & "Codigo " & fTpDado(4, , True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 50, False)
            mSQL = mSQL & "Desativado " & fTpDado(3, , False)
            mSQL = mSQL & " CONSTRAINT PK_ADCGTEND"
            mSQL = mSQL & " PRIMARY KEY (Codigo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(31)
            GoTo Pulo
        End If

JmpAdcTendenciaAvaliacao:

        If Not fSeJaExisteTabela("ADC_TENDENCIA_AVALIACAO") Then
            mTitulo = "Criando ADC_TENDENCIA_AVALIACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ADC_TENDENCIA_AVALIACAO ("
            mSQL = mSQL & "Codigo " & fTpDado(4, , True)
            mSQL = mSQL & "CodGrupo " & fTpDado(3, , True)
            mSQL = mSQL & "Descricao " & fTpDado(10, 100, False)
            mSQL = mSQL & "Recomendacao01 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Recomendacao02 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Recomendacao03 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Recomendacao04 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Recomendacao05 " & fTpDado(10, 250, False)
            mSQL = mSQL & "Recomendacao06 " & fTpDado(10, 250, False)
            mSQL = mSQL & " CONSTRAINT PK_ADCTEND"
            mSQL = mSQL & " PRIMARY KEY (Codigo, CodGrupo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mStack.Push(32)
            GoTo Pulo
        End If

JmpAdcCompetAdd_ExibePortal:

        ' The test looks only at ExibePortal, but the statement adds CodPessoaVinculada as well,
        ' so it expects a table that has neither column. A table created earlier in this run
        ' already has both and skips this step.
        If Not fSeJaExisteColuna("ADC_COMPETENCIA", "ExibePortal") Then
            mTitulo = "Alterando ADC_COMPETENCIA"
            mSQL = "ALTER TABLE ADC_COMPETENCIA" & mInc & mAP
            mSQL = mSQL & "CodPessoaVinculada " & fTpDado(4, , False, 3)
            mSQL = mSQL & "ExibePortal " & fTpDado(3, , False, 4)
            mSQL = mSQL & mFP
            mStack.Push(33)
            GoTo Pulo
        End If

SetaVersao:

        ' Sets the bar to 100 before the version statements; each following pass through Pulo then
        ' sets it again from mNroPeso.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Removing any row for this version and service first means a rerun replaces the row
        ' rather than adding a second one.
        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 743"
        ' 11 leads to InsertVersao. This step and the INSERT run on every call that gets this far,
        ' even when every schema step was skipped.
        mStack.Push(11)
        GoTo Pulo

InsertVersao:
        ' No column list is given, so the three values must match SIS_CONTROLE_SERVICO's column
        ' order: version text, service number, then date.
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & ",743"
        ' Today's date is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit.
        ' Whatever text that returns is placed directly in the VALUES list.
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"
        ' 12 leads to Concluido, the only place that sets the success value.
        mStack.Push(12)
        GoTo Pulo

Concluido:
        fSvcPack743 = ""

Fim:
        ' This is reached after success, after a failed tablespace request, and after an error the
        ' user chose not to continue, so the progress window is closed in each case.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The text combines the error number and description with the current mTitulo and the SQL
        ' being built or run, so the failing step can be identified.
        mTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                "Processo: " & mTitulo & vbCrLf & mSQL
        ' Yes resumes at the statement after the failing one. When that was the Execute in Pulo,
        ' the progress update and stack pop still follow, so the update moves on to the next step
        ' and the failed statement still counts toward progress.
        If MsgBox6(mTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        ' On No the message itself is returned, which tells the caller the update stopped.
        fSvcPack743 = mTexto
        Resume Fim

Pulo:
        ' Pulo is reached only by GoTo from a step that has just pushed its return number. The
        ' statement passes through AtualizaPostgres before mHdlADO executes it.
        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        ' For mClasseBD = 0 each newly created table is passed to sSetPermiteStrNula right after
        ' creation. ALTER, DELETE and INSERT statements lack the CREATE prefix, so they skip this.
        If mClasseBD = 0 Then
            mPos = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If mPos <> 0 Then
                ' The first parenthesis opens the column list, because the table names contain
                ' none. Example with an empty mTableComplemento: "CREATE  TABLE ADC_PARAM (" has a
                ' 13-character prefix, mPos is 1 and mPosFim is 25. Mid then takes 11 characters
                ' from position 14, giving " ADC_PARAM ", which trims to ADC_PARAM.
                mPosFim = InStr(mSQL, "(")
                ' The name is cut between the end of the CREATE prefix and the first parenthesis,
                ' then trimmed.
                mTableName = Trim(Mid(mSQL, mPos + Len("CREATE " & mTableComplemento & " TABLE"), mPosFim - mPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mTableName)
            End If
        End If

        ' When all 19 statements run, the last value is CShort(19 × 100 / 19) = 100. When only the
        ' two version statements run, it ends at CShort(2 × 5.263) = 11.
        mNroPeso = mNroPeso + 1
        ' mNroPeso * mPercPeso grows by one share for each executed statement. At most 19
        ' statements run here, so the value stays within 100.
        mPos = oProg.CR_SetProgresso(mTitulo, CShort(mNroPeso * mPercPeso))
        DoEvents6()

        ' An empty stack means Pulo was entered without a pushed step. Raising error 3 (VB's
        ' Return without GoSub number) sends control to TrataErro instead of popping.
        If mStack.Count = 0 Then Err.Raise(3)
        ' Control leaves Pulo only through the GoTo jumps in these Cases. Each number a step
        ' pushes therefore needs a Case here that jumps to the label after that step.
        Select Case mStack.Pop()
            Case 1
                GoTo JmpAdcCompet
            Case 2
                GoTo JmpWebCompetItem
            Case 3
                GoTo JmpWebCompetItemAdd_PesoItem
            Case 4
                GoTo JmpAdcGrupoConceitos
            Case 5
                GoTo JmpAdcConceitoAvaliacao
            Case 6
                GoTo JmpAdcGrupoEscalas
            Case 7
                GoTo JmpAdcEscalaNotas
            Case 8
                GoTo JmpAdcAvaliador
            Case 9
                GoTo JmpAdcAvaliadorEmpresa
            Case 10
                GoTo JmpAdcParam
            Case 11
                GoTo InsertVersao
            Case 12
                GoTo Concluido
            Case 13

            Case 14

            Case 15

            Case 16

            Case 17

            Case 18

            Case 19

            Case 20

            Case 21

            Case 22

            Case 23

            Case 24

            Case 25

            Case 26
                GoTo JmpAdcParamDet
            Case 27
                GoTo JmpAdcParamDetAvpTPAval
            Case 28
                GoTo JmpAdcFichaTab
            Case 29
                GoTo JmpAdcFichaTab
            Case 30
                GoTo JmpAdcGrupoTendenciaAvaliacao
            Case 31
                GoTo JmpAdcTendenciaAvaliacao
            Case 32
                GoTo JmpAdcCompetAdd_ExibePortal
            Case 33
                GoTo SetaVersao
        End Select
    End Function

End Module
