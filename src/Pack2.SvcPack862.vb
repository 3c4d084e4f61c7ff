' Brings the database up to update 862. It creates a set of PONTOMAIS tables, only when each is
' missing: seven mapping tables with dp_ columns and six data tables with pm_ columns. It adds two
' columns if they are absent, then rewrites this update's row in SIS_CONTROLE_SERVICO. Each
' statement is built as a string, with column types from fTpDado, and passed to Executa together
' with the shared mTabAux, mIntContSeq, mMsg and mPercentual. When mClasseBD is 1, tablespace
' clauses are added, which needs gsTSDADOS and gsTSINDEX to be filled first. Errors go to
' Erro_Importa, where the user chooses whether to skip the failed statement or stop.
Imports VBLibrary.VB6Methods

Partial Module Pack2


    ''' <summary>
    ''' Returns an empty string on success, "Tablespaces não informadas!" when the tablespace dialog
    ''' ends without a valid status, or the formatted error text when the user stops after an error.
    ''' A non-empty result therefore means the update did not finish.
    ''' </summary>
    Function fSvcPack862() As String
        Dim mPercentual As Double
        Dim oStack As New Stack(Of Integer)
        ' The handler is armed before any other work, so a failure in the tablespace dialog, a
        ' check, or any Executa call all reach Erro_Importa. From there mMsg and mSQL describe the
        ' step that was running.
        On Error GoTo Erro_Importa
        Dim mSQL As String = ""
        Dim mMsg As String = ""
        Dim mIntContSeq As Short = 0
        ' Never assigned in this function; it reaches every Executa call as an empty string.
        Dim mTabAux As String = ""
        Dim mErro As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        'inicialização do processo
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #862"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' The sequence counter starts from zero at the start of each run, whatever value it held
        ' before.
        mIntContSeq = 0

        ' One share per statement this update can run; the check shows the first share.
        mPercentual = 100 / 17
        ' Seventeen Executa calls appear below (15 conditional DDL statements, plus the DELETE and
        ' INSERT), so 100 / 17 ≈ 5.88 and the check step shows about 5.9%. Adding or removing a
        ' statement means changing the divisor to match.
        oProg.CR_SetProgresso("Verificação", mPercentual * 1)
        ' Gives the UI a chance to repaint the progress window before the blocking dialog or the
        ' first database call.
        DoEvents6()

        ' Tablespaces matter only when mClasseBD is 1, and the dialog opens only if either name is
        ' still empty. The VB operators And and Or evaluate both sides here, which is harmless
        ' because both sides are plain comparisons.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mMsg = "Solicitação Tablespaces"
            ' Mode 1 follows the VB6 form convention for a modal window, so execution waits here
            ' until the user closes the tablespace dialog.
            SPTablespace.Show(1, Nothing)

            ' This early return skips Fim_Rotina, so it must close the progress window itself
            ' before returning the message.
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' The ALTER statements below put mInc, mAP and mFP around the new column,
        ' so this call must stay before them.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Every CREATE sits behind an existence check, so running the update again skips tables
        ' that already exist instead of failing on them.
        If fSeJaExisteTabela("PONTOMAIS_DEPARA_AUXILIAR") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_AUXILIAR"
            ' The column fragments below carry no commas. Each fTpDado result must therefore
            ' supply the separator before the next column name and before the Constraint clause.
            ' mTableComplemento is placed between CREATE and TABLE.
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_AUXILIAR("
            mSQL = mSQL & "dp_auxTipoDePara " & fTpDado(10, 50, True, 0)
            mSQL = mSQL & "dp_auxCodHumanus " & fTpDado(10, 50, True, 0)
            mSQL = mSQL & "dp_auxDenHumanus " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "dp_auxCodDestino " & fTpDado(10, 50, False, 0)
            mSQL = mSQL & "dp_auxDenDestino " & fTpDado(10, 70, False, 0)

            ' The primary key is declared inline as the last element inside the parentheses. The
            ' closing parenthesis is added below, because its position depends on the database
            ' class.
            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_AUXILIAR "
            mSQL = mSQL & "Primary Key(dp_auxTipoDePara, dp_auxCodHumanus)"

            ' When mClasseBD is 1, the index tablespace clause must follow the key definition
            ' inside the parentheses, and the data tablespace goes after the closing parenthesis.
            ' For example, the result ends in "...CodHumanus) USING INDEX TABLESPACE <index>)
            ' TABLESPACE <data>". Any other class just closes the list.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            ' mMsg was set just above, so if this call fails, the error dialog names this table.
            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If


        If fSeJaExisteTabela("PONTOMAIS_DEPARA_UNIDADENEG") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_UNIDADENEG"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_UNIDADENEG("
            mSQL = mSQL & "dp_uniCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_uniCodFilial " & fTpDado(3, 0, True, 0)
            ' dp_uniIdPontoMais gets True like the key columns but is not part of the key. Each
            ' (empresa, filial) pair maps to exactly one id.
            mSQL = mSQL & "dp_uniIdPontoMais " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_UNIDADE "
            mSQL = mSQL & "Primary Key(dp_uniCodEmpresa, dp_uniCodFilial)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_DEPARA_CARGO") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_CARGO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_CARGO("
            mSQL = mSQL & "dp_carCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_carCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_carCodCargo " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "dp_carIdPontoMais " & fTpDado(4, 0, True, 0)

            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_CARGO "
            ' A cargo code is unique only within its empresa and empresa-conta pair, so the same
            ' code under another conta is a separate row.
            mSQL = mSQL & "Primary Key(dp_carCodEmpresa, dp_carCodEmpresaConta, dp_carCodCargo)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_DEPARA_LOTACAO") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_LOTACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_LOTACAO("
            mSQL = mSQL & "dp_lotCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_lotCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_lotCodlotacao " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "dp_lotIdPMUnidadeNegocio " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "dp_lotIdPontoMais " & fTpDado(4, 0, True, 0)

            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_LOTACAO "
            ' The unidade id is part of the key. So (empresa 1, conta 1, lotação X) can be stored
            ' twice, for example once for unidade 10 and once for unidade 20.
            mSQL = mSQL & "Primary Key(dp_lotCodEmpresa, dp_lotCodEmpresaConta, dp_lotCodlotacao, dp_lotIdPMUnidadeNegocio)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_DEPARA_TIME") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_TIME"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_TIME("
            mSQL = mSQL & "dp_timCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_timCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_timCodlotacao " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "dp_timCodTime " & fTpDado(10, 11, True, 0)
            mSQL = mSQL & "dp_timIdPMDepartamento " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "dp_timIdPMUnidadeNegocio " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "dp_timIdPontoMais " & fTpDado(4, 0, True, 0)

            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_TIME "
            ' Six-column key: the same time code is distinct per lotação, department id and
            ' unidade id.
            mSQL = mSQL & "Primary Key(dp_timCodEmpresa, dp_timCodEmpresaConta, dp_timCodlotacao, dp_timCodTime, dp_timIdPMDepartamento, dp_timIdPMUnidadeNegocio)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_DEPARA_HORARIO") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_HORARIO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_HORARIO("
            mSQL = mSQL & "dp_horCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_horCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "dp_horCodHorario " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "dp_horIdPontoMais " & fTpDado(4, 0, True, 0)

            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_HORARIO "
            mSQL = mSQL & "Primary Key(dp_horCodEmpresa, dp_horCodEmpresaConta, dp_horCodHorario)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_DEPARA_COLABORADOR") = False Then
            mMsg = "Criando PONTOMAIS_DEPARA_COLABORADOR"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_DEPARA_COLABORADOR("
            mSQL = mSQL & "dp_colCodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "dp_colIdPontoMais " & fTpDado(4, 0, True, 0)

            mSQL = mSQL & "Constraint PK_PONTOMAIS_DEPARA_COLAB "
            ' The mapping is keyed by person alone, so each person can hold only one id.
            mSQL = mSQL & "Primary Key(dp_colCodPessoa)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        ' Data table keyed like the dp_uni mapping (empresa, filial). Like each pm_ table created
        ' here, it ends with RetornoStatus, RetornoMensagem and UltimoEnvio columns.
        If fSeJaExisteTabela("PONTOMAIS_UNIDADE_NEGOCIO") = False Then
            mMsg = "Criando PONTOMAIS_UNIDADE_NEGOCIO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_UNIDADE_NEGOCIO("
            mSQL = mSQL & "pm_uniCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_uniCodFilial " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "pm_uniCodTipoEmpresa " & fTpDado(10, 1, False, 0)
            mSQL = mSQL & "pm_uniRazaoSocial " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_uniNomeFantasia " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_uniCNPJ " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "pm_uniCPF " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "pm_uniInscrEstadual " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "pm_uniCodTipoLograd " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "pm_uniEndRua " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "pm_uniEndNumero " & fTpDado(10, 10, False, 0)
            mSQL = mSQL & "pm_uniEndComplem " & fTpDado(10, 10, False, 0)
            mSQL = mSQL & "pm_uniEndBairro " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "pm_uniEndCEP " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pm_uniEndEstado " & fTpDado(10, 2, False, 0)
            mSQL = mSQL & "pm_uniEndCidade " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "pm_uniCodMunIBGE " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "pm_uniRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_uniRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_uniUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_UNIDADE_NEGOCIO "
            mSQL = mSQL & "Primary Key(pm_uniCodEmpresa, pm_uniCodFilial)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_LOTACAO") = False Then
            mMsg = "Criando PONTOMAIS_LOTACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_LOTACAO("
            mSQL = mSQL & "pm_lotCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_lotCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_lotCodlotacao " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "pm_lotDenominacao " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_lotIdPMUnidadeNegocio " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_lotRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_lotRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_lotUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_LOTACAO "
            ' Same four-part key as PONTOMAIS_DEPARA_LOTACAO, so a data row and its mapping row
            ' share the same key values.
            mSQL = mSQL & "Primary Key(pm_lotCodEmpresa, pm_lotCodEmpresaConta, pm_lotCodlotacao, pm_lotIdPMUnidadeNegocio)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_CARGO") = False Then
            mMsg = "Criando PONTOMAIS_CARGO"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_CARGO("
            mSQL = mSQL & "pm_carCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_carCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_carCodCargo " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "pm_carDenominacao " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_carCodCBO " & fTpDado(10, 10, False, 0)
            mSQL = mSQL & "pm_carRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_carRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_carUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_CARGO "
            mSQL = mSQL & "Primary Key(pm_carCodEmpresa, pm_carCodEmpresaConta, pm_carCodCargo)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_TIME") = False Then
            mMsg = "Criando PONTOMAIS_TIME"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_TIME("
            mSQL = mSQL & "pm_timCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_timCodEmpresaConta " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_timCodlotacao " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "pm_timCodTime " & fTpDado(10, 11, True, 0)
            mSQL = mSQL & "pm_timDenominacao " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_timIdPMDepartamento " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_timIdPMUnidadeNegocio " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_timRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_timRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_timUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_TIME "
            ' Uses the same six-part key as PONTOMAIS_DEPARA_TIME.
            mSQL = mSQL & "Primary Key(pm_timCodEmpresa, pm_timCodEmpresaConta, pm_timCodlotacao, pm_timCodTime, pm_timIdPMDepartamento, pm_timIdPMUnidadeNegocio)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_COLABORADOR") = False Then
            mMsg = "Criando PONTOMAIS_COLABORADOR"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_COLABORADOR("
            mSQL = mSQL & "pm_colCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "pm_colCodFilial " & fTpDado(3, 0, True, 0)
            ' Empresa, filial and matrícula receive True like key columns, but the key is
            ' pm_colCodPessoa alone. A person therefore has one row however many companies they
            ' appear in.
            mSQL = mSQL & "pm_colMatricula " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_colCodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_colNome " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_colCPF " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "pm_colDataAdmissao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "pm_colDataDemissao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "pm_colCodTipoRegimeTrab " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_colPIS " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "pm_colCodTime " & fTpDado(10, 17, False, 0)
            mSQL = mSQL & "pm_colCodCargo " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pm_colCodHorario " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pm_colEmail " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pm_colRegistraPonto " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "pm_colCodUltSituacao " & fTpDado(10, 2, False, 0)
            ' The only column in this update built with type code 1.
            mSQL = mSQL & "pm_colFotoBytes " & fTpDado(1, 0, False, 0)
            mSQL = mSQL & "pm_colRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_colRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_colUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_COLABORADOR "
            mSQL = mSQL & "Primary Key(pm_colCodPessoa)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        ' Runs after the CREATE above, so the table exists by now. On a fresh install the CREATE
        ' leaves this column out, so this ALTER adds it in the same run. On older installs it adds
        ' the column only if it is absent.
        If fSeJaExisteColuna("PONTOMAIS_COLABORADOR", "pm_colValorSalario") = False Then
            mMsg = "Alterando PONTOMAIS_COLABORADOR"
            mSQL = "ALTER TABLE PONTOMAIS_COLABORADOR" & mInc & mAP
            ' The fourth argument is 4 here, while every CREATE column passes 0.
            mSQL = mSQL & "pm_colValorSalario " & fTpDado(7, 0, False, 4)
            mSQL = mSQL & mFP
            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        If fSeJaExisteTabela("PONTOMAIS_AUSENCIA") = False Then
            mMsg = "Criando PONTOMAIS_AUSENCIA"
            mSQL = "CREATE " & mTableComplemento & " TABLE PONTOMAIS_AUSENCIA("
            ' The key is (person, start date), so one person can have several absences as long as
            ' each starts on a different date.
            mSQL = mSQL & "pm_asCodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "pm_asDataInicio " & fTpDado(8, 0, True, 0)
            mSQL = mSQL & "pm_asDataTermino " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "pm_asCodTipoAusencia " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "pm_asEhAtestadoMedico " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_asNomeMedico " & fTpDado(10, 40, False, 0)
            mSQL = mSQL & "pm_asNumeroCRM " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "pm_asNumeroCID " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "pm_asNomeClinica " & fTpDado(10, 80, False, 0)
            mSQL = mSQL & "pm_asObservacao " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_asIdPontoMais " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "pm_asRetornoStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pm_asRetornoMensagem " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pm_asUltimoEnvio " & fTpDado(10, 30, False, 0)
            mSQL = mSQL & "Constraint PK_PONTOMAIS_AUSENCIA "
            mSQL = mSQL & "Primary Key(pm_asCodPessoa, pm_asDataInicio)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        ' Same pattern as the salary column: the CREATE above omits pm_asIgnoraRegistro, and this
        ' ALTER supplies it on both new and existing tables.
        If fSeJaExisteColuna("PONTOMAIS_AUSENCIA", "pm_asIgnoraRegistro") = False Then
            mMsg = "Alterando PONTOMAIS_AUSENCIA"
            mSQL = "ALTER TABLE PONTOMAIS_AUSENCIA" & mInc & mAP
            mSQL = mSQL & "pm_asIgnoraRegistro " & fTpDado(3, 0, False, 4)
            mSQL = mSQL & mFP
            Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        End If

        ' Runs on every execution, even when every table already existed. Deleting first means a
        ' rerun leaves a single control row for version '7770' and service 862 instead of adding a
        ' duplicate.
        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 862"
        Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)

        ' No column list is given, so the three values must match the table's column order:
        ' version text, service number, date.
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & "," & "862"
        ' Today is first formatted as dd/mm/yyyy, then converted by CR_fFormatDataEdit with
        ' mClasseBD, so the date literal is built for the current database class.
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"
        Call Executa(mSQL, mTabAux, mIntContSeq, mMsg, mPercentual, 0)
        ' With integer division, 100 * 100 \ 100 is 10000 \ 100 = 100, so the bar reaches full.
        oProg.CR_SetProgresso("Setando Versão", 100 * 100 \ 100)
        ' An empty result is what tells the caller the update completed.
        fSvcPack862 = ""
        '------------------------------------------------------------------
Fim_Rotina:
        '------------------------------------------------------------------
        oProg.CR_Termina()
        ' Stops the normal path from running on into the error handler below.
        Exit Function
        '------------------------------------------------------------------
        ' Tratamento de Erros
        '------------------------------------------------------------------
Erro_Importa:
        ' Combines the error number, its description, the current step label and the exact SQL
        ' text, so the dialog shows which statement failed.
        mErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mMsg & vbNewLine & mSQL
        ' Yes resumes at the statement after the one that raised the error. A failing Executa is
        ' then skipped: for example, if creating PONTOMAIS_CARGO fails, the run continues with the
        ' PONTOMAIS_TIME check.
        If MsgBox6(mErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            ' No returns the error text, which the caller can tell apart from the empty success
            ' result, and Resume Fim_Rotina still closes the progress window.
            fSvcPack862 = mErro
            Resume Fim_Rotina
        End If
        '------------------------------------------------------------------
    End Function

End Module
