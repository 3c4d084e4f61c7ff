' Upgrades a database schema for one service pack: it creates tables, adds or alters columns,
' drops obsolete tables, and then hands off to four follow-up routines. fSvcPack669 walks a fixed
' chain of labelled steps. Each step asks fSeJaExisteTabela or fSeJaExisteColuna whether its
' change is already in place. It builds its SQL from fragments filled by InicializaVariaveis and
' column types from fTpDado, and it shares the Continua block with every other step. Two data
' routines, fTrasfColLotacaoReduzido and fAtualizaTipoDependESoclial, run partway through the
' chain. fSvcPack669A to fSvcPack669D run in that order only after the last schema step, and the
' progress object oProg is closed at Final.
Imports CRLib80.CRRotinas
Imports VBLibrary.VB6Methods

Partial Module Pack1
    ''' <summary>
    ''' Runs each schema change as a separate step. A step builds Stm, pushes a numeric token onto
    ''' PilhaRetorno, and jumps to Continua. Continua executes the statement, updates progress, pops the
    ''' token and jumps to the next step. Steps whose check finds the change already done fall
    ''' through to the next label without executing anything, so the function can be run again on an
    ''' already upgraded database. Returns "" on success, or the error text if the user stops at an
    ''' error prompt.
    ''' </summary>
    Function fSvcPack669() As String
        ' Any runtime error from here on goes to TrataErro. That includes failures from the
        ' catalogue checks, from the helper routines and from executing a statement inside
        ' Continua.
        On Error GoTo TrataErro

        ' Holds the statement of the current step. TrataErro shows it in the error text, so the
        ' user can see which SQL failed.
        Dim Stm As String = ""
        Dim PosPCreate As Short, PosPTrunc As Short
        ' Processo labels the progress bar and the error text. The DROP steps never set it, so
        ' during a drop both show the label of the last step that did set it.
        Dim TabelaDestino As String = "", Processo As String = ""
        Dim MsgErro As String = ""
        ' Holds at most one token at a time, because every Push is followed at once by a jump to
        ' Continua, which pops it. The token identifies the step that just ran and picks where
        ' execution resumes.
        Dim PilhaRetorno As New Stack(Of Integer)
        ' IncIndice starts at 10, so the first executed statement already shows 11 * 100 / 76,
        ' about 14.5 percent. Each later statement adds about 1.3 percent.
        Dim IncIndice As Short = 10, TFinal As Double
        TFinal = 100 / 76

        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' Fills the fragments used by every ALTER below. The pattern is the table name, then
        ' mInc (or mAlt), then mAP, then the column list, then
        ' mFP.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' The CREATE steps below pass True to fTpDado exactly for the columns named in the table's
        ' primary key, and 0 as the last argument. Keep both in line when adding a column. The
        ' column fragments are concatenated directly, so the text fTpDado returns must separate
        ' one column from the next.
        If Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_FIL_SHOUSE") Then
            Processo = "Criando PARAMETRO_ESOCIAL_FIL_SHOUSE"
            Stm = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_FIL_SHOUSE ("
            Stm = Stm & "parFilCodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "parFilNroFilial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroSequencial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroDetalhe " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNomeParametro " & fTpDado(10, 70, False, 0)
            Stm = Stm & "parFilConteudoParam " & fTpDado(10, 250, False, 0)
            Stm = Stm & "parFilConteudoData " & fTpDado(8, 0, False, 0)
            Stm = Stm & "parFilConteudoValorInt " & fTpDado(4, 0, False, 0)
            Stm = Stm & "parFilConteudoValorDbl " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_PARESFILSHOUSE "
            Stm = Stm & "Primary Key(parFilCodEmpresa, parFilNroFilial, parFilNroSequencial, parFilNroDetalhe)"
            ' On Oracle the primary key's index and the table get separate tablespaces. USING
            ' INDEX must stay inside the parentheses, right after the constraint, and TABLESPACE
            ' must follow the closing parenthesis. Other database classes just close the column
            ' list.
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            ' Token 1 resumes at Label0, the step right after this one. Tokens run from 1 to 66 in
            ' the order the steps appear, and each maps in the Select Case to the label of the
            ' following step. A new step therefore needs its own token and its own Case entry.
            PilhaRetorno.Push(1)
            GoTo AtualizaBanco
        End If
        Label0:
        ' Same column layout and key as the previous table. Only the table name and the constraint
        ' name differ.
        If Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_FIL_ALIQENT") Then
            Processo = "Criando PARAMETRO_ESOCIAL_FIL_ALIQENT"
            Stm = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_FIL_ALIQENT ("
            Stm = Stm & "parFilCodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "parFilNroFilial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroSequencial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroDetalhe " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNomeParametro " & fTpDado(10, 70, False, 0)
            Stm = Stm & "parFilConteudoParam " & fTpDado(10, 250, False, 0)
            Stm = Stm & "parFilConteudoData " & fTpDado(8, 0, False, 0)
            Stm = Stm & "parFilConteudoValorInt " & fTpDado(4, 0, False, 0)
            Stm = Stm & "parFilConteudoValorDbl " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_PARESFILALIQENT "
            Stm = Stm & "Primary Key(parFilCodEmpresa, parFilNroFilial, parFilNroSequencial, parFilNroDetalhe)"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(2)
            GoTo AtualizaBanco
        End If
        Label1:
        If Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_FIL_LIMENT") Then
            Processo = "Criando PARAMETRO_ESOCIAL_FIL_LIMENT"
            Stm = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_FIL_LIMENT ("
            Stm = Stm & "parFilCodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "parFilNroFilial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroSequencial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNroDetalhe " & fTpDado(3, 0, True, 0)
            Stm = Stm & "parFilNomeParametro " & fTpDado(10, 70, False, 0)
            Stm = Stm & "parFilConteudoParam " & fTpDado(10, 250, False, 0)
            Stm = Stm & "parFilConteudoData " & fTpDado(8, 0, False, 0)
            Stm = Stm & "parFilConteudoValorInt " & fTpDado(4, 0, False, 0)
            Stm = Stm & "parFilConteudoValorDbl " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_PARESFILLIMENT "
            Stm = Stm & "Primary Key(parFilCodEmpresa, parFilNroFilial, parFilNroSequencial, parFilNroDetalhe)"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(3)
            GoTo AtualizaBanco
        End If
        Label2:
        ' FTRSINPE and the next table, FTRSAPES, share their first four columns and are both keyed
        ' on cadCodDetAssunto alone. Each creation is skipped independently if its table already
        ' exists.
        If Not fSeJaExisteTabela("FTRSINPE") Then
            Processo = "Criando FTRSINPE"
            Stm = "CREATE " & mTableComplemento & " TABLE FTRSINPE ("
            Stm = Stm & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            Stm = Stm & "cadDenominacao " & fTpDado(10, 250, False, 0)
            Stm = Stm & "cadReserva " & fTpDado(10, 20, False, 0)
            Stm = Stm & "cadCodRAIS " & fTpDado(10, 1, False, 0)
            Stm = Stm & "cadDescrGrau " & fTpDado(10, 50, False, 0)
            Stm = Stm & "cadTipoFator " & fTpDado(10, 1, False, 0)
            Stm = Stm & "cadDescricao1 " & fTpDado(10, 250, False, 0)
            Stm = Stm & "cadDescricao2 " & fTpDado(10, 250, False, 0)
            Stm = Stm & "cadDescricao3 " & fTpDado(10, 250, False, 0)
            Stm = Stm & "cadDescricao4 " & fTpDado(10, 250, False, 0)
            Stm = Stm & "Constraint PK_FTRSINPE "
            Stm = Stm & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(4)
            GoTo AtualizaBanco
        End If

        Label3:
        If Not fSeJaExisteTabela("FTRSAPES") Then
            Processo = "Criando FTRSAPES"
            Stm = "CREATE " & mTableComplemento & " TABLE FTRSAPES ("
            Stm = Stm & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            Stm = Stm & "cadDenominacao " & fTpDado(10, 250, False, 0)
            Stm = Stm & "cadReserva " & fTpDado(10, 20, False, 0)
            Stm = Stm & "cadCodRAIS " & fTpDado(10, 1, False, 0)
            Stm = Stm & "cadTempoContribuicao " & fTpDado(3, 0, False, 0)
            Stm = Stm & "cadAliquita " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_FTRSAPES "
            Stm = Stm & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(5)
            GoTo AtualizaBanco
        End If

        Label4:
        'Alterando CARACTERISTICA_DETALHE
        Processo = "Alterando CARACTERISTICA_DETALHE"
        ' No existence check, so this ALTER runs every time the function runs. It uses
        ' mAlt and passes 2 as the final fTpDado argument, unlike the guarded column
        ' additions. Keep it repeatable.
        Stm = "ALTER TABLE CARACTERISTICA_DETALHE" & mAlt & mAP
        Stm = Stm & "cadDenominacao " & fTpDado(10, 250, False, 2)
        Stm = Stm & mFP
        PilhaRetorno.Push(6)
        GoTo AtualizaBanco


        Label5:
        ' Each guarded ALTER checks only one of the columns it adds. If that column exists, the
        ' whole statement is skipped, so the columns of one ALTER must always be added together.
        ' In every guarded ALTER the last column passes 4 to fTpDado and the others pass 3; keep
        ' that pattern when extending a list.
        If Not fSeJaExisteColuna("RUBRICA", "rubESInformativa") Then
            Processo = "Alterando RUBRICA"
            Stm = "ALTER TABLE RUBRICA" & mInc & mAP
            'Ajuste finais do eSocial, optamos por deixar só o informatvo
            Stm = Stm & "rubESInformativa " & fTpDado(3, 0, False, 3)
            Stm = Stm & "rubESObservacao " & fTpDado(10, 255, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(7)
            GoTo AtualizaBanco
        End If
        Label6:
        ' The check uses ESacumCargo, the second of the seven columns added, not the first. That
        ' works only because all seven are added in one statement.
        If Not fSeJaExisteColuna("CES_CARGO", "ESacumCargo") Then
            Processo = "Alterando CES_CARGO"
            Stm = "ALTER TABLE CES_CARGO" & mInc & mAP
            Stm = Stm & "ESindCargoPublico " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESacumCargo " & fTpDado(3, 0, False, 3)
            Stm = Stm & "EScontagemEsp " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdedicExcl " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESnrLei " & fTpDado(10, 50, False, 3)
            Stm = Stm & "ESdtLei " & fTpDado(8, 0, False, 3)
            Stm = Stm & "ESsitCargo " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(8)
            GoTo AtualizaBanco
        End If
        Label7:
        If Not fSeJaExisteColuna("RGL_HORARIO", "ESperHorFlexivel") Then
            Processo = "Alterando RGL_HORARIO"
            Stm = "ALTER TABLE RGL_HORARIO" & mInc & mAP
            Stm = Stm & "ESperHorFlexivel " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurJornada " & fTpDado(3, 0, False, 3)
            Stm = Stm & "EStpRegJor " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(9)
            GoTo AtualizaBanco
        End If
        Label8:
        ' A single ALTER adds thirty-six columns to RGL_HORARIO_DIA. The check on ESTpIntervFx5Ini
        ' stands in for all of them, and only ESTipoIntervalo10, the last one, passes 4.
        If Not fSeJaExisteColuna("RGL_HORARIO_DIA", "ESTpIntervFx5Ini") Then
            Processo = "Alterando RGL_HORARIO_DIA"
            Stm = "ALTER TABLE RGL_HORARIO_DIA" & mInc & mAP
            Stm = Stm & "ESTpIntervFx5Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx5Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx6Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx6Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx7Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx7Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx8Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx8Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx9Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx9Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx10Ini " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESTpIntervFx10Fim " & fTpDado(10, 4, False, 3)
            Stm = Stm & "ESdurInterv0 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv1 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv2 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv3 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv4 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv5 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv6 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv7 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv8 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv9 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurInterv10 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESdurJornada " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo0 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo1 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo2 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo3 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo4 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo5 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo6 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo7 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo8 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo9 " & fTpDado(3, 0, False, 3)
            Stm = Stm & "ESTipoIntervalo10 " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(10)
            GoTo AtualizaBanco
        End If
        Label9:
        ' When the column already exists, the Else branch jumps past Label10. The data transfer
        ' therefore runs only in the same execution that adds lotCodLotacaoReduzido, and a rerun
        ' never repeats it.
        If Not fSeJaExisteColuna("LOTACAO", "lotCodLotacaoReduzido") Then
            Processo = "Alterando LOTACAO"
            Stm = "ALTER TABLE LOTACAO" & mInc & mAP
            Stm = Stm & "lotCodLotacaoReduzido " & fTpDado(10, 17, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(11)
            GoTo AtualizaBanco
        Else
            GoTo Label11
        End If
        Label10:
        ' Reached only through token 11, right after the ALTER above has executed. If the transfer
        ' reports failure, the function returns mMsgErro and leaves through Final. The remaining
        ' schema steps and fSvcPack669A to D are skipped, and the user gets no prompt to continue.
        If Not fTrasfColLotacaoReduzido() Then
            fSvcPack669 = mMsgErro
            GoTo Final
        End If
        Label11:
        ' Token 12 resumes at Label13. The labels are not consecutive, so follow the Select Case
        ' mapping rather than the label names when tracing the chain.
        If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsCodAgenteInsPerPen") Then
            Processo = "Alterando SAU_CAD_RISCO"
            Stm = "ALTER TABLE SAU_CAD_RISCO" & mInc & mAP
            Stm = Stm & "srsCodAgenteInsPerPen " & fTpDado(10, 10, False, 3)
            Stm = Stm & "srsCodAgenteAposEsp " & fTpDado(10, 10, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(12)
            GoTo AtualizaBanco
        End If
        Label13:
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerEpiNaoUsado") Then
            Processo = "Alterando SAU_LOT_CARGO_RISCO"
            Stm = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP
            Stm = Stm & "slrGerEpiNaoUsado " & fTpDado(3, 0, False, 3)
            Stm = Stm & "slrGerRiscoIntESocial " & fTpDado(3, 0, False, 3)
            Stm = Stm & "slrGerLocalAmbiente " & fTpDado(3, 0, False, 3)
            Stm = Stm & "slrGerCodGpsVinculada " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(13)
            GoTo AtualizaBanco
        End If
        Label17:
        If Not fSeJaExisteColuna("PESSOA_PESS", "pesESResidExterior") Then
            Processo = "Alterando PESSOA_PESS"
            Stm = "ALTER TABLE PESSOA_PESS" & mInc & mAP
            Stm = Stm & "pesESResidExterior " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(14)
            GoTo AtualizaBanco
        End If
        Label18:
        If Not fSeJaExisteColuna("TIPO_DEPEND", "tdpTipoDepDIRFESocial") Then
            Processo = "Alterando TIPO_DEPEND"
            Stm = "ALTER TABLE TIPO_DEPEND" & mInc & mAP
            Stm = Stm & "tdpTipoDepDIRFESocial " & fTpDado(10, 2, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(15)
            GoTo AtualizaBanco
        End If
        Label23:

        ' Keyed on company, branch, competence, payment date and a sequence number, so several
        ' rows can exist for the same date.
        If Not fSeJaExisteTabela("ESO_PAGTO_NAO_IDENTIF") Then
            Processo = "Criando ESO_PAGTO_NAO_IDENTIF"
            Stm = "CREATE " & mTableComplemento & " TABLE ESO_PAGTO_NAO_IDENTIF ("
            Stm = Stm & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "NroFilial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "Competencia " & fTpDado(4, 0, True, 0)
            Stm = Stm & "dtPagto " & fTpDado(8, 0, True, 0)
            Stm = Stm & "NroSeq " & fTpDado(4, 0, True, 0)
            Stm = Stm & "VlrLiq " & fTpDado(7, 0, False, 0)
            Stm = Stm & "VlrReaj " & fTpDado(7, 0, False, 0)
            Stm = Stm & "VlrIRRF " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_PGNAOIDENT "
            Stm = Stm & "Primary Key(CodEmpresa, NroFilial, Competencia, dtPagto, NroSeq )"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(16)
            GoTo AtualizaBanco
        End If

        Label24:
        ' The table is dropped only when it exists without espVrCPNRet. Token 17 resumes at
        ' Label24A, which then finds no table and recreates it with the three new value columns.
        ' Rows in the old table are not carried over.
        If fSeJaExisteTabela("ESO_GPS_AQS_PRODUCAO") AndAlso Not fSeJaExisteColuna("ESO_GPS_AQS_PRODUCAO", "espVrCPNRet") Then
            'Refazendo a tabela incluindo os campos notificado e retido
            Stm = "DROP TABLE ESO_GPS_AQS_PRODUCAO"
            PilhaRetorno.Push(17)
            GoTo AtualizaBanco
        End If

        Label24A:
        ' Also runs on a database that never had the table, since the drop step above is skipped
        ' when the table is missing. Both paths end with the same layout.
        If Not fSeJaExisteTabela("ESO_GPS_AQS_PRODUCAO") Then
            Processo = "Criando ESO_GPS_AQS_PRODUCAO"
            Stm = "CREATE " & mTableComplemento & " TABLE ESO_GPS_AQS_PRODUCAO ("
            Stm = Stm & "espCodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "espCodGPS " & fTpDado(3, 0, True, 0)
            Stm = Stm & "espCompet " & fTpDado(4, 0, True, 0)
            Stm = Stm & "espTpInscricao " & fTpDado(3, 0, True, 0)
            Stm = Stm & "espNrInscricao " & fTpDado(10, 20, True, 0)
            Stm = Stm & "espNmContratante " & fTpDado(10, 70, False, 0)
            Stm = Stm & "espSerie " & fTpDado(10, 20, True, 0)
            Stm = Stm & "espNumDocto " & fTpDado(10, 20, True, 0)
            Stm = Stm & "espDtEmissaoNF " & fTpDado(8, 0, False, 0)
            Stm = Stm & "espIndAquisicao " & fTpDado(3, 0, False, 0)
            Stm = Stm & "espVlrBruto " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVlrContribDescPR " & fTpDado(7, 10, False, 0)
            Stm = Stm & "espVlrGilratDescPR " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVlrSenarDescPR " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espNrProcJud " & fTpDado(10, 50, False, 0)
            Stm = Stm & "espVrCPNRet " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVrRatNRet " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVrSenarNRet " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_ESOGPSAQSPRD "
            Stm = Stm & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao, espSerie, espNumDocto)"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(18)
            GoTo AtualizaBanco
        End If

        Label25:
        ' Same drop-then-recreate pair as ESO_GPS_AQS_PRODUCAO, this time triggered by a missing
        ' espNrProcJud. Token 19 leads to Label25A, which creates the table again.
        If fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") AndAlso Not fSeJaExisteColuna("ESO_GPS_COM_PRODUCAO", "espNrProcJud") Then
            'Refazendo a tabela incluindo os campos de processos judiciais
            Stm = "DROP TABLE ESO_GPS_COM_PRODUCAO"
            PilhaRetorno.Push(19)
            GoTo AtualizaBanco
        End If

        Label25A:
        If Not fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
            Processo = "Criando ESO_GPS_COM_PRODUCAO"
            Stm = "CREATE " & mTableComplemento & " TABLE ESO_GPS_COM_PRODUCAO ("
            Stm = Stm & "espCodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "espCodGPS " & fTpDado(3, 0, True, 0)
            Stm = Stm & "espCompet " & fTpDado(4, 0, True, 0)
            Stm = Stm & "espTpInscricao " & fTpDado(3, 0, True, 0)
            Stm = Stm & "espNrInscricao " & fTpDado(10, 20, True, 0)
            Stm = Stm & "espNmContratante " & fTpDado(10, 70, False, 0)
            Stm = Stm & "espIndComercializacao " & fTpDado(3, 0, False, 0)
            Stm = Stm & "espVlrComercializacao " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVlrRetidoProdRural " & fTpDado(7, 10, False, 0)
            Stm = Stm & "espVlrContribDescPR " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espVlrGilratDescPR " & fTpDado(7, 0, False, 0)
            Stm = Stm & "espNrProcJud " & fTpDado(10, 50, False, 0)
            Stm = Stm & "Constraint PK_ESOGPSCOMPRD "
            Stm = Stm & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao )"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(20)
            GoTo AtualizaBanco
        End If

        Label3A:
        ' This run of steps, through Label4K, only drops tables, each one when fSeJaExisteTabela
        ' still finds it. A database that is already cleaned passes through all of them without
        ' executing anything. None of them sets Processo.
        If fSeJaExisteTabela("ESO_GPS_COMPLEMENTO") Then
            Stm = "DROP TABLE ESO_GPS_COMPLEMENTO"
            PilhaRetorno.Push(21)
            GoTo AtualizaBanco
        End If

        Label3B:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESP_MO") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESP_DESP_MO"
            PilhaRetorno.Push(22)
            GoTo AtualizaBanco
        End If

        Label3C:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESPESAS") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESP_DESPESAS"
            PilhaRetorno.Push(23)
            GoTo AtualizaBanco
        End If

        Label3D:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_INGRESSOS") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESP_INGRESSOS"
            PilhaRetorno.Push(24)
            GoTo AtualizaBanco
        End If

        Label3E:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_OUTR_REC") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESP_OUTR_REC"
            PilhaRetorno.Push(25)
            GoTo AtualizaBanco
        End If

        Label3F:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_REC_INGR") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESP_REC_INGR"
            PilhaRetorno.Push(26)
            GoTo AtualizaBanco
        End If

        Label3G:
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESPORT") Then
            Stm = "DROP TABLE ESO_GPS_ESPETAC_DESPORT"
            PilhaRetorno.Push(27)
            GoTo AtualizaBanco
        End If

        Label3H:
        If fSeJaExisteTabela("ESO_GPS_REC_REC_CLUBE") Then
            Stm = "DROP TABLE ESO_GPS_REC_REC_CLUBE"
            PilhaRetorno.Push(28)
            GoTo AtualizaBanco
        End If

        Label3I:
        If fSeJaExisteTabela("ESO_GPS_REC_REP_CLUBE") Then
            Stm = "DROP TABLE ESO_GPS_REC_REP_CLUBE"
            PilhaRetorno.Push(29)
            GoTo AtualizaBanco
        End If

        Label3J:
        If fSeJaExisteTabela("ESO_GPS_SERV_PREST_COOP") Then
            Stm = "DROP TABLE ESO_GPS_SERV_PREST_COOP"
            PilhaRetorno.Push(30)
            GoTo AtualizaBanco
        End If

        Label3K:
        If fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS") Then
            Stm = "DROP TABLE ESO_GPS_SERV_PRESTADOS"
            PilhaRetorno.Push(31)
            GoTo AtualizaBanco
        End If

        Label3L:
        If fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS_ITEM_NF") Then
            Stm = "DROP TABLE ESO_GPS_SERV_PRESTADOS_ITEM_NF"
            PilhaRetorno.Push(32)
            GoTo AtualizaBanco
        End If

        Label3M:
        If fSeJaExisteTabela("ESO_GPS_SERV_TOM_COOP") Then
            Stm = "DROP TABLE ESO_GPS_SERV_TOM_COOP"
            PilhaRetorno.Push(33)
            GoTo AtualizaBanco
        End If

        Label3N:
        If fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS") Then
            Stm = "DROP TABLE ESO_GPS_SERV_TOMADOS"
            PilhaRetorno.Push(34)
            GoTo AtualizaBanco
        End If

        Label3O:
        If fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS_ITEM_NF") Then
            Stm = "DROP TABLE ESO_GPS_SERV_TOMADOS_ITEM_NF"
            PilhaRetorno.Push(35)
            GoTo AtualizaBanco
        End If

        Label3P:
        If fSeJaExisteTabela("ESO_S1060_TAB_ESTABELECIMENTO") Then
            Stm = "DROP TABLE ESO_S1060_TAB_ESTABELECIMENTO"
            PilhaRetorno.Push(36)
            GoTo AtualizaBanco
        End If

        Label3Q:
        If fSeJaExisteTabela("ESO_S1100_MENSAL_ABERTURA") Then
            Stm = "DROP TABLE ESO_S1100_MENSAL_ABERTURA"
            PilhaRetorno.Push(37)
            GoTo AtualizaBanco
        End If

        Label3R:
        If fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM") Then
            Stm = "DROP TABLE ESO_S1310_MENSAL_SERV_TOM"
            PilhaRetorno.Push(38)
            GoTo AtualizaBanco
        End If

        Label3S:
        If fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM_NF") Then
            Stm = "DROP TABLE ESO_S1310_MENSAL_SERV_TOM_NF"
            PilhaRetorno.Push(39)
            GoTo AtualizaBanco
        End If

        Label3T:
        If fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST") Then
            Stm = "DROP TABLE ESO_S1320_MENSAL_SERV_PREST"
            PilhaRetorno.Push(40)
            GoTo AtualizaBanco
        End If

        Label3U:
        If fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST_NF") Then
            Stm = "DROP TABLE ESO_S1320_MENSAL_SERV_PREST_NF"
            PilhaRetorno.Push(41)
            GoTo AtualizaBanco
        End If

        Label4A:
        If fSeJaExisteTabela("ESO_S1330_MENSAL_SERV_TOM_COOP") Then
            Stm = "DROP TABLE ESO_S1330_MENSAL_SERV_TOM_COOP"
            PilhaRetorno.Push(42)
            GoTo AtualizaBanco
        End If

        Label4B:
        If fSeJaExisteTabela("ESO_S1340_MENSAL_SRV_PRST_COOP") Then
            Stm = "DROP TABLE ESO_S1340_MENSAL_SRV_PRST_COOP"
            PilhaRetorno.Push(43)
            GoTo AtualizaBanco
        End If

        Label4C:
        If fSeJaExisteTabela("ESO_S1370_MENSAL_RECURSO_CLUBE") Then
            Stm = "DROP TABLE ESO_S1370_MENSAL_RECURSO_CLUBE"
            PilhaRetorno.Push(44)
            GoTo AtualizaBanco
        End If

        Label4D:
        If fSeJaExisteTabela("ESO_S1380_MENSAL_INF_DESON") Then
            Stm = "DROP TABLE ESO_S1380_MENSAL_INF_DESON"
            PilhaRetorno.Push(45)
            GoTo AtualizaBanco
        End If

        Label4E:
        If fSeJaExisteTabela("ESO_S1390_MENSAL_ATIV_CONC") Then
            Stm = "DROP TABLE ESO_S1390_MENSAL_ATIV_CONC"
            PilhaRetorno.Push(46)
            GoTo AtualizaBanco
        End If

        Label4F:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESP_MO") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPOR_DESP_MO"
            PilhaRetorno.Push(47)
            GoTo AtualizaBanco
        End If

        Label4G:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESPESAS") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPOR_DESPESAS"
            PilhaRetorno.Push(48)
            GoTo AtualizaBanco
        End If

        Label4H:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_INGRESSOS") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPOR_INGRESSOS"
            PilhaRetorno.Push(49)
            GoTo AtualizaBanco
        End If

        Label4I:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_OUTR_REC") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPOR_OUTR_REC"
            PilhaRetorno.Push(50)
            GoTo AtualizaBanco
        End If

        Label4J:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_REC_INGR") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPOR_REC_INGR"
            PilhaRetorno.Push(51)
            GoTo AtualizaBanco
        End If

        Label4K:
        If fSeJaExisteTabela("ESO_S1800_ESP_DESPORTIVO") Then
            Stm = "DROP TABLE ESO_S1800_ESP_DESPORTIVO"
            PilhaRetorno.Push(52)
            GoTo AtualizaBanco
        End If

        Label4L:
        ' The last CREATE of the chain. Its token 53 resumes at Label5A, the same place a database
        ' that already has the table falls through to.
        If Not fSeJaExisteTabela("ESO_CONTR_SIND_PATRONAL") Then
            Processo = "Criando ESO_CONTR_SIND_PATRONAL"
            Stm = "CREATE " & mTableComplemento & " TABLE ESO_CONTR_SIND_PATRONAL ("
            Stm = Stm & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Stm = Stm & "NroFilial " & fTpDado(3, 0, True, 0)
            Stm = Stm & "Competencia " & fTpDado(4, 0, True, 0)
            Stm = Stm & "DtRecolhCS " & fTpDado(8, 0, True, 0)
            Stm = Stm & "NroSeq " & fTpDado(4, 0, True, 0)
            Stm = Stm & "CnpjSindic " & fTpDado(10, 20, False, 0)
            Stm = Stm & "NomeSindic " & fTpDado(10, 70, False, 0)
            Stm = Stm & "TpContribSind " & fTpDado(3, 0, False, 0)
            Stm = Stm & "VlrContribSind " & fTpDado(7, 0, False, 0)
            Stm = Stm & "VlrEncContrSind " & fTpDado(7, 0, False, 0)
            Stm = Stm & "Constraint PK_CTRSINDPATR "
            Stm = Stm & "Primary Key(CodEmpresa, NroFilial, Competencia, DtRecolhCS, NroSeq )"
            If mClasseBD = 1 Then 'ORACLE
                Stm = Stm & " USING INDEX TABLESPACE " & gsTSINDEX
                Stm = Stm & ") TABLESPACE " & gsTSDADOS
            Else
                Stm = Stm & ")"
            End If
            PilhaRetorno.Push(53)
            GoTo AtualizaBanco
        End If

        'CRS-3255
        Label5A:
        ' mMsgErro is cleared first so that a leftover message from an earlier step cannot count
        ' as a failure. The function aborts only when fAtualizaTipoDependESoclial returns False
        ' and also sets a message; False with an empty message lets the upgrade go on.
        mMsgErro = ""
        If Not fAtualizaTipoDependESoclial() AndAlso mMsgErro <> "" Then
            fSvcPack669 = mMsgErro
            GoTo Final
        End If

        ' This check has no label of its own. The fall-through and token 53 both pass through the
        ' fAtualizaTipoDependESoclial call above, while token 54 resumes past it at Label5C. The
        ' call therefore runs once per execution no matter which path is taken.
        If Not fSeJaExisteColuna("GRATIF_VALOR", "gvlIdFuncaoConfESocial") Then
            Processo = "Alterando GRATIF_VALOR"
            Stm = "ALTER TABLE GRATIF_VALOR" & mInc & mAP
            Stm = Stm & "gvlIdFuncaoConfESocial " & fTpDado(3, 2, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(54)
            GoTo AtualizaBanco
        End If

        Label5C:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiESCNHEstadoEmissor") Then
            Processo = "Alterando PESSOA_FISICA"
            Stm = "ALTER TABLE PESSOA_FISICA" & mInc & mAP
            Stm = Stm & "pfiESCNHEstadoEmissor " & fTpDado(10, 2, False, 3)
            Stm = Stm & "pfiESCNHDtPrimHabilitacao " & fTpDado(8, 0, False, 3)
            Stm = Stm & "pfiESEstrClassifCond " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(55)
            GoTo AtualizaBanco
        End If

        Label7C:
        If Not fSeJaExisteColuna("DEPENDENTE", "depESDepPrevid") Then
            Processo = "Alterando DEPENDENTE"
            Stm = "ALTER TABLE DEPENDENTE" & mInc & mAP
            Stm = Stm & "depESDepPrevid " & fTpDado(3, 0, False, 3)
            Stm = Stm & "depESDepPrevidPermanente " & fTpDado(3, 0, False, 3)
            Stm = Stm & "depESDepPrevidIdadeLim " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(56)
            GoTo AtualizaBanco
        End If

        Label7D:
        ' The check uses liaESReintIndPagtoJuizo, the last of the two columns. If an earlier run
        ' stopped with only liaESCodSindReprCateg in place, this ALTER runs again.
        If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaESReintIndPagtoJuizo") Then
            Processo = "Alterando LOTE_INFO_ADM"
            Stm = "ALTER TABLE LOTE_INFO_ADM" & mInc & mAP
            Stm = Stm & "liaESCodSindReprCateg " & fTpDado(10, 3, False, 3)
            Stm = Stm & "liaESReintIndPagtoJuizo " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(57)
            GoTo AtualizaBanco
        End If

        Label7E:
        ' Eight columns are added in one statement, and the check uses the second,
        ' pffESReintPagtoJuizo.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESReintPagtoJuizo") Then
            Processo = "Alterando PESSOA_FIS_FUNC"
            Stm = "ALTER TABLE PESSOA_FIS_FUNC" & mInc & mAP
            Stm = Stm & "pffESCodSindReprCateg " & fTpDado(10, 3, False, 3)
            Stm = Stm & "pffESReintPagtoJuizo " & fTpDado(3, 0, False, 3)
            Stm = Stm & "pffESIndProvim " & fTpDado(3, 0, False, 3)
            Stm = Stm & "pffESTpProvim " & fTpDado(3, 0, False, 3)
            Stm = Stm & "pffESDtNomeacao " & fTpDado(8, 0, False, 3)
            Stm = Stm & "pffESDtPosse " & fTpDado(8, 0, False, 3)
            Stm = Stm & "pffESDtExercicio " & fTpDado(8, 0, False, 3)
            Stm = Stm & "pffESCECategOrigem " & fTpDado(10, 3, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(58)
            GoTo AtualizaBanco
        End If

        Label7F:
        If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscESDtFimQuarentena") Then
            Processo = "Alterando SELECAO_RESCISAO"
            Stm = "ALTER TABLE SELECAO_RESCISAO" & mInc & mAP
            Stm = Stm & "rscESDtFimQuarentena " & fTpDado(8, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(59)
            GoTo AtualizaBanco
        End If

        Label7G:
        If Not fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacESTpRegistrador") Then
            Processo = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
            Stm = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & mInc & mAP
            Stm = Stm & "hacESTpRegistrador " & fTpDado(3, 0, False, 3)
            Stm = Stm & "hacESTpInscricaoRgCat " & fTpDado(3, 0, False, 3)
            Stm = Stm & "hacESNrInscricaoRgCat " & fTpDado(10, 10, False, 3)
            Stm = Stm & "hacESIniciativaCAT " & fTpDado(3, 0, False, 3)
            Stm = Stm & "hacESObservacaoCAT " & fTpDado(10, 255, False, 3)
            Stm = Stm & "hacESLateralidade " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(60)
            GoTo AtualizaBanco
        End If

        Label7H:
        If Not fSeJaExisteColuna("SAU_CONSULTA", "cslDescComplLesao") Then
            Processo = "Alterando SAU_CONSULTA"
            Stm = "ALTER TABLE SAU_CONSULTA" & mInc & mAP
            Stm = Stm & "cslDescComplLesao " & fTpDado(10, 250, False, 3)
            Stm = Stm & "cslCNESTelefone " & fTpDado(10, 100, False, 3)
            Stm = Stm & "cslCNESEmail " & fTpDado(10, 100, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(61)
            GoTo AtualizaBanco
        End If

        Label7I:
        If Not fSeJaExisteColuna("SAU_MEDICO", "smdTpProfis") Then
            Processo = "Alterando SAU_MEDICO"
            Stm = "ALTER TABLE SAU_MEDICO" & mInc & mAP
            Stm = Stm & "smdTpProfis " & fTpDado(3, 0, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(62)
            GoTo AtualizaBanco
        End If

        Label7J:
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expESProcRealizado") Then
            Processo = "Alterando EXAME_MEDICO_PESSOA"
            Stm = "ALTER TABLE EXAME_MEDICO_PESSOA" & mInc & mAP
            Stm = Stm & "expESProcRealizado " & fTpDado(10, 10, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(63)
            GoTo AtualizaBanco
        End If

        Label7K:
        Processo = "Alterando REGINTERNO"
        ' Unconditional like the CARACTERISTICA_DETALHE step. It uses mAlt and runs on
        ' every execution.
        Stm = "ALTER TABLE REGINTERNO" & mAlt & mAP
        Stm = Stm & "rgiDescricao " & fTpDado(10, 50, False, 2)
        Stm = Stm & mFP
        PilhaRetorno.Push(64)
        GoTo AtualizaBanco

        Label7L:
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafCodESocial") Then
            Processo = "Alterando HIST_AFASTAMENTO"
            Stm = "ALTER TABLE HIST_AFASTAMENTO" & mInc & mAP
            Stm = Stm & "hafCodESocial " & fTpDado(10, 3, False, 3)
            Stm = Stm & "hafCodESocialRet " & fTpDado(10, 3, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(65)
            GoTo AtualizaBanco
        End If

        Label7M:
        ' The last step. When the column is missing it pushes 66 and falls straight into
        ' AtualizaBanco, and token 66 later leads to AtualizaVers. When the column exists, the
        ' jump goes there directly, so both paths reach AtualizaVers.
        If Not fSeJaExisteColuna("TBPAISES", "cadCodRAIS") Then
            Processo = "Alterando TBPAISES"
            Stm = "ALTER TABLE TBPAISES " & mInc & mAP
            Stm = Stm & "cadCodRAIS " & fTpDado(10, 5, False, 4)
            Stm = Stm & mFP
            PilhaRetorno.Push(66)
        Else
            GoTo AtualizaVers
        End If

        ' Reached only from the steps and from the fall-through of the TBPAISES step. It forwards
        ' to Continua, which sits after the error handler so that normal flow can never run into
        ' it.
        AtualizaBanco:
        GoTo Continua

        AtualizaVers:
        'Fim da alteração de banco
        fSvcPack669 = fSvcPack669A()
        If fSvcPack669 = "" Then fSvcPack669 = fSvcPack669B()
        If fSvcPack669 = "" Then fSvcPack669 = fSvcPack669C()
        If fSvcPack669 = "" Then fSvcPack669 = fSvcPack669D()
        If fSvcPack669 <> "" Then GoTo Final

        '==============================
        'Setar versão. 
        '==============================

        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string tells the caller the whole upgrade succeeded.
        fSvcPack669 = ""

        Final:
        ' Every exit passes here. That includes success, a follow-up routine's error, a failed
        ' data routine and the No answer in TrataErro, so the progress display is always closed.
        oProg.CR_Termina()
        Exit Function

        TrataErro:
        ' Builds the text the user sees: the error number in parentheses, a dash and the
        ' description, then the Processo label and the failing SQL on separate lines. For example,
        ' "(5)-message", "Processo: Alterando RUBRICA", then the ALTER text.
        MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & Stm
        ' Yes resumes at the statement after the one that failed. When the failure was
        ' mHdlADO.Execute, that means the rest of Continua still runs: progress advances, the
        ' token is popped and the next step follows. The failed change itself is simply left
        ' undone.
        If MsgBox6(MsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' No stops the upgrade. The error text becomes the return value, and Resume Final clears
        ' the error state before the progress display is closed.
        fSvcPack669 = MsgErro
        Resume Final

        Continua:
        ' Receives each statement just before it is executed, whether it is a CREATE, an ALTER or
        ' a DROP.
        AtualizaPostgres(Stm)
        mHdlADO.Execute(Stm)
        ' For database class 0 only, each CREATE statement's table name is taken out and passed to
        ' sSetPermiteStrNula. InStr returns 0 for ALTER and DROP, so they skip this block.
        If mClasseBD = 0 Then
            PosPCreate = InStr(Stm, "CREATE " & mTableComplemento & " TABLE")
            If PosPCreate Then
                PosPTrunc = InStr(Stm, "(")
                ' Takes the text between the end of the CREATE keyword sequence and the first "("
                ' and trims it. For the FTRSAPES step the slice is " FTRSAPES " and Trim leaves
                ' "FTRSAPES". The first "(" is always the one that opens the column list, because
                ' the table name comes before it.
                TabelaDestino = Trim(Mid(Stm, PosPCreate + Len("CREATE " & mTableComplemento & " TABLE"), PosPTrunc - PosPCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(TabelaDestino)
            End If
        End If

        ' Counts statements actually executed. Skipped steps do not advance it, so the bar
        ' reflects work done, not position in the chain.
        IncIndice = IncIndice + 1
        ' Progress is IncIndice multiplied by TFinal, capped at 100. IncIndice starts at 10, so
        ' after the nth statement it is 10 + n. TFinal is 100 / 76, so the 66th statement, the last
        ' one this update can run, gives 100. The return value overwrites
        ' PosPCreate, which is only needed again for the next CREATE.
        PosPCreate = oProg.CR_SetProgresso(Processo, If(IncIndice * TFinal > 100, 100, IncIndice * TFinal))
        DoEvents6()

        ' The stack is empty only if Continua is reached without a preceding Push. Raising error 3
        ' sends that case to TrataErro instead of letting Pop fail.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Every pushed value from 1 to 66 has a Case here, so control always moves on to the next
        ' step's label. Token 66 leads out of the schema chain to the follow-up routines.
        Select Case PilhaRetorno.Pop()
            Case 1 : GoTo Label0
            Case 2 : GoTo Label1
            Case 3 : GoTo Label2
            Case 4 : GoTo Label3
            Case 5 : GoTo Label4
            Case 6 : GoTo Label5
            Case 7 : GoTo Label6
            Case 8 : GoTo Label7
            Case 9 : GoTo Label8
            Case 10 : GoTo Label9
            Case 11 : GoTo Label10
            Case 12 : GoTo Label13
            Case 13 : GoTo Label17
            Case 14 : GoTo Label18
            Case 15 : GoTo Label23
            Case 16 : GoTo Label24
            Case 17 : GoTo Label24A
            Case 18 : GoTo Label25
            Case 19 : GoTo Label25A
            Case 20 : GoTo Label3A
            Case 21 : GoTo Label3B
            Case 22 : GoTo Label3C
            Case 23 : GoTo Label3D
            Case 24 : GoTo Label3E
            Case 25 : GoTo Label3F
            Case 26 : GoTo Label3G
            Case 27 : GoTo Label3H
            Case 28 : GoTo Label3I
            Case 29 : GoTo Label3J
            Case 30 : GoTo Label3K
            Case 31 : GoTo Label3L
            Case 32 : GoTo Label3M
            Case 33 : GoTo Label3N
            Case 34 : GoTo Label3O
            Case 35 : GoTo Label3P
            Case 36 : GoTo Label3Q
            Case 37 : GoTo Label3R
            Case 38 : GoTo Label3S
            Case 39 : GoTo Label3T
            Case 40 : GoTo Label3U
            Case 41 : GoTo Label4A
            Case 42 : GoTo Label4B
            Case 43 : GoTo Label4C
            Case 44 : GoTo Label4D
            Case 45 : GoTo Label4E
            Case 46 : GoTo Label4F
            Case 47 : GoTo Label4G
            Case 48 : GoTo Label4H
            Case 49 : GoTo Label4I
            Case 50 : GoTo Label4J
            Case 51 : GoTo Label4K
            Case 52 : GoTo Label4L
            Case 53 : GoTo Label5A
            Case 54 : GoTo Label5C
            Case 55 : GoTo Label7C
            Case 56 : GoTo Label7D
            Case 57 : GoTo Label7E
            Case 58 : GoTo Label7F
            Case 59 : GoTo Label7G
            Case 60 : GoTo Label7H
            Case 61 : GoTo Label7I
            Case 62 : GoTo Label7J
            Case 63 : GoTo Label7K
            Case 64 : GoTo Label7L
            Case 65 : GoTo Label7M
            ' Ends the schema chain. From here the function runs fSvcPack669A to D, sets the final
            ' progress and returns through Final.
            Case 66 : GoTo AtualizaVers
        End Select

    End Function
End Module
