' Applies one schema update pack to the connected database as a chain of steps run by
' fSvcPack593A. Each step checks whether a table or column already exists and, when it is missing,
' builds a CREATE TABLE, ALTER TABLE or UPDATE statement and executes it. Control passes from a
' step to the shared EXECUTA_SQL block with the step's code on a stack, and that block pops the
' code to jump to the label of the following step, so steps run in file order; most skipped steps
' simply fall through to the next label. Statement text depends on module state shared with the
' rest of Pack1: mClasseBD, mTableComplemento, the tablespace names and the fragments filled by
' InicializaVariaveis. Progress goes to oProg, and any error stops at a message box that lets the
' user continue with the next statement or end the pack with the error text as the result.
Partial Module Pack1

    ' fTpDado type codes: 3 small integer, 4 long integer, 10 VARCHAR(pTam).
    Private Const dbInteger As Short = 3
    Private Const dbLong As Short = 4
    ''' <summary>
    ''' Type codes 7 and 8 are also passed to fTpDado below, but as bare numbers with no constant
    ''' declared here.
    ''' </summary>
    Private Const dbTexto As Short = 10

    ''' <summary>
    ''' Returns an empty string when the chain reaches Finaliza. If the user declines to continue
    ''' after an error, it returns the error number, description, step name and failing SQL instead.
    ''' </summary>
    Function fSvcPack593A() As String
        ' Counts only statements that were actually executed, not steps that were checked. It
        ' therefore stays below 35 whenever any step is skipped because its table or column
        ' already exists.
        Dim iProgresso As Short
        Dim iPercProgr As Double
        ' Holds at most one entry at a time and acts as a return address. Each step pushes its
        ' code just before jumping to EXECUTA_CMD, and EXECUTA_SQL pops it right after the
        ' statement runs to choose the label to resume at.
        Dim sSeqCmds As New Stack(Of Integer)
        ' One share of the bar per step code 1 to 35, about 2.857 each; after the 7th executed
        ' statement the bar shows 7 × 2.857 = 20. Adding or removing a step code means changing 35
        ' here.
        iPercProgr = 100 / 35

        'Define tratamento de erro
        On Error GoTo ErrorHandler

        ' sSQL and sProcesso keep the values of the last step built, so ErrorHandler can report
        ' which statement and which step failed.
        Dim sSQL As String = ""
        ' Both hold character positions used to cut a table name out of a CREATE statement. iAux1
        ' is also reused to receive CR_SetProgresso's return value, which is never read.
        Dim iAux1, iAux2 As Short
        Dim sProcesso As String = ""
        ' Filled only in EXECUTA_SQL, and only for CREATE statements when mClasseBD is 0.
        Dim sNomeTabela As String = ""
        ' Built only in ErrorHandler; it becomes the function result when the user chooses not to
        ' continue.
        Dim sErro As String = ""
        ' In every ALTER, sInc or sAlt comes right after the table name, then sAP, then the column
        ' definitions, and sFP closes the list.
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Fills the four fragments that wrap every ALTER column list, so this call must come
        ' before the first statement is built. Most ALTERs put the table name directly before
        ' sInc or sAlt with no space between them, so those fragments must bring their
        ' own leading separator.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '--------------------------------------------
        '--Alterando TPLOGRAD
        '--------------------------------------------
        If fSeJaExisteColuna("TPLOGRAD", "cadCodRAIS") = False Then
            ' Guarded by the new column itself, so running the pack again on an already updated
            ' database skips this ALTER.
            sProcesso = "Alterando TPLOGRAD"
            sSQL = "ALTER TABLE TPLOGRAD " & sInc & sAP
            ' As the only column in its list, it is also the last one, so it takes 4 as the final
            ' fTpDado argument, like every other last column of an ALTER list.
            sSQL = sSQL & "cadCodRAIS " & fTpDado(dbTexto, 10, False, 4)
            sSQL = sSQL & sFP
            ' Code 1 tells the dispatcher in EXECUTA_SQL to resume at Novo_MONITBIO once this
            ' statement has run. The GoTo leaves the rest of the checks until then.
            sSeqCmds.Push(1)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando MONITBIO
        '--------------------------------------------
Novo_MONITBIO:
        ' Creates the table with its primary key declared inside the column list, so one statement
        ' defines both the table and its key.
        If fSeJaExisteTabela("MONITBIO") = False Then
            sProcesso = "Criando MONITBIO"
            ' The exact text "CREATE " & mTableComplemento & " TABLE" is searched for again in
            ' EXECUTA_SQL. A CREATE written any other way would not reach sSetPermiteStrNula.
            sSQL = "CREATE " & mTableComplemento & " TABLE MONITBIO ("
            ' In the CREATE statements, True is passed as the third argument for every primary-key
            ' column, and the last argument is always 0.
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(dbTexto, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(dbTexto, 20, False, 0)
            sSQL = sSQL & "Constraint PK_MONITBIO "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            ' With mClasseBD 1, the index tablespace clause goes before the closing parenthesis
            ' because it belongs to the primary key constraint. The table tablespace comes after
            ' it, and any other mClasseBD value only closes the list. gsTSINDEX and gsTSDADOS must
            ' already hold names when this runs.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Code 2 resumes at RGL_HORARIO, which has no guard and so always executes next.
            sSeqCmds.Push(2)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando RGL_HORARIO
        '--------------------------------------------
RGL_HORARIO:
        ' This step has no existence check, so it runs on every pass of the pack. It uses
        ' sAlt instead of sInc and passes 2 as fTpDado's last argument, unlike the
        ' column-adding steps.
        sProcesso = "Alterando RGL_HORARIO"
        sSQL = "ALTER TABLE RGL_HORARIO" & sAlt & sAP
        sSQL = sSQL & "RegRevezamento " & fTpDado(dbTexto, 100, False, 2)
        sSQL = sSQL & sFP
        ' Since this step always runs, every pass of the pack executes at least one statement and
        ' advances the progress counter at least once.
        sSeqCmds.Push(3)
        GoTo EXECUTA_CMD

        '--------------------------------------------
        '--Alterando RGL_HORARIO
        '--------------------------------------------
RGL_HORARIO_2:
        ' Only the first of the four new columns is checked. If it exists, all four are treated as
        ' present, so these columns must stay together in this single ALTER.
        If fSeJaExisteColuna("RGL_HORARIO", "ESHorDiaVariavel") = False Then
            sProcesso = "Alterando RGL_HORARIO"
            sSQL = "ALTER TABLE RGL_HORARIO" & sInc & sAP
            ' Every column except the last in an ALTER list passes 3 as the final fTpDado
            ' argument; the list's last column passes 4.
            sSQL = sSQL & "ESHorDiaVariavel " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "ESHorDeltaEntrada " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "ESHorDeltaSaida " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "ESDescTpJorOutros " & fTpDado(dbTexto, 100, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(4)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando RGL_HORARIO_DIA
        '--------------------------------------------
RGL_HORARIO_DIA:
        ' Nine columns are added under a single check of the first one, ESTpIntervVariavel,
        ' following the same one-guard rule.
        If fSeJaExisteColuna("RGL_HORARIO_DIA", "ESTpIntervVariavel") = False Then
            sProcesso = "Alterando RGL_HORARIO_DIA"
            sSQL = "ALTER TABLE RGL_HORARIO_DIA" & sInc & sAP
            sSQL = sSQL & "ESTpIntervVariavel " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "ESTpIntervFx1Ini " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx1Fim " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx2Ini " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx2Fim " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx3Ini " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx3Fim " & fTpDado(dbTexto, 4, False, 3)
            sSQL = sSQL & "ESTpIntervFx4Ini " & fTpDado(dbTexto, 4, False, 3)
            ' Last column of the list, hence 4 instead of the 3 used for the columns above it.
            sSQL = sSQL & "ESTpIntervFx4Fim " & fTpDado(dbTexto, 4, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(5)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando GPRS
        '--------------------------------------------
ALT_GPRS:
        ' A single added column, so its only definition takes the final-column value 4.
        If fSeJaExisteColuna("GPRS", "grpIdSubstContrPatrObra") = False Then
            sProcesso = "Alterando GPRS"
            sSQL = "ALTER TABLE GPRS" & sInc & sAP
            sSQL = sSQL & "grpIdSubstContrPatrObra " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(6)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando PESSOA_FIS_FUNC
        '--------------------------------------------
ALT_PESSOA_FIS_FUNC:
        ' PESSOA_FIS_FUNC is altered again in three later steps, each guarded by a different
        ' column. Each batch is therefore applied or skipped independently of the others.
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESProcJudIRRF") = False Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESProcJudIRRF " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESProcJudIRRFNro " & fTpDado(dbTexto, 30, False, 3)
            sSQL = sSQL & "pffESProcJudINSS " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESProcJudINSSNro " & fTpDado(dbTexto, 30, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(7)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_SERV_TOMADOS_ITEM_NF
        '--------------------------------------------
Sel_ESO_GPS_SERV_TOMADOS_ITEM_NF:
        ' The primary key spans eight of the eleven columns. Those eight are exactly the ones
        ' given True for the third fTpDado argument.
        If fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS_ITEM_NF") = False Then
            sProcesso = "Criando ESO_GPS_SERV_TOMADOS_ITEM_NF"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_SERV_TOMADOS_ITEM_NF ("
            sSQL = sSQL & "estCodEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "estCodGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "estCompet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "estTpInscricao " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "estNrInscricao " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "estSerie " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "estNumDocto " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "estNrItem " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "estTpServico " & fTpDado(dbTexto, 2, False, 0)
            ' Type code 7 is used for all value columns of these tables, always with size 0.
            sSQL = sSQL & "estVlrBruto " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrBaseRetencao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSSRTONF "
            sSQL = sSQL & "Primary Key(estCodEmpresa, estCodGPS, estCompet, estTpInscricao, estNrInscricao, estSerie, estNumDocto,estNrItem)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Code 8 resumes at the creation of the matching table for services provided.
            sSeqCmds.Push(8)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_SERV_PRESTADOS_ITEM_NF
        '--------------------------------------------
Sel_ESO_GPS_SERV_PRESTADOS_ITEM_NF:
        ' Column for column, this matches the previous table except for the esp prefix and the
        ' constraint name, PK_ESOGPSSRPRNF.
        If fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS_ITEM_NF") = False Then
            sProcesso = "Criando ESO_GPS_SERV_PRESTADOS_ITEM_NF"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_SERV_PRESTADOS_ITEM_NF ("
            sSQL = sSQL & "espCodEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "espCodGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "espCompet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "espTpInscricao " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "espNrInscricao " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "espSerie " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "espNumDocto " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "espNrItem " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "espTpServico " & fTpDado(dbTexto, 2, False, 0)
            sSQL = sSQL & "espVlrBruto " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrBaseRetencao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSSRPRNF "
            sSQL = sSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao, espSerie, espNumDocto,espNrItem)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(9)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando ESO_GPS_REC_REC_CLUBE
        '--------------------------------------------
ALT_ESO_GPS_REC_REC_CLUBE:
        ' ESO_GPS_REC_REC_CLUBE and ESO_GPS_REC_REP_CLUBE get a column with the same name,
        ' estVlrRetencao, but each table is checked and altered in its own step.
        If fSeJaExisteColuna("ESO_GPS_REC_REC_CLUBE", "estVlrRetencao") = False Then
            sProcesso = "Alterando ESO_GPS_REC_REC_CLUBE"
            sSQL = "ALTER TABLE ESO_GPS_REC_REC_CLUBE" & sInc & sAP
            sSQL = sSQL & "estVlrRetencao " & fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(10)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando ESO_GPS_REC_REP_CLUBE
        '--------------------------------------------
ALT_ESO_GPS_REC_REP_CLUBE:
        If fSeJaExisteColuna("ESO_GPS_REC_REP_CLUBE", "estVlrRetencao") = False Then
            sProcesso = "Alterando ESO_GPS_REC_REP_CLUBE"
            sSQL = "ALTER TABLE ESO_GPS_REC_REP_CLUBE" & sInc & sAP
            sSQL = sSQL & "estVlrRetencao " & fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(11)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESPORT
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESPORT:
        ' The key codEmpresa, codGPS, compet, nrBoletim is repeated as the leading key columns of
        ' the five ESO_GPS_ESPETAC_DESP tables created next. Each of those adds its own columns to
        ' the key.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESPORT") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESPORT"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESPORT ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            'Tipo Competição   1-Futebol    2-Boxe/MMA    3-Outras
            sSQL = sSQL & "tpCompeticao " & fTpDado(dbInteger, 0, False, 0)
            'Categoria Evento   1-Campeonato    2-Torneio    3-Prova paradesportiva
            sSQL = sSQL & "categEvento " & fTpDado(dbInteger, 0, False, 0)
            sSQL = sSQL & "nomeCompeticao " & fTpDado(dbTexto, 100, False, 0)
            sSQL = sSQL & "cnpjMandante " & fTpDado(dbTexto, 20, False, 0)
            sSQL = sSQL & "cnpjVisitante " & fTpDado(dbTexto, 20, False, 0)
            sSQL = sSQL & "nomeVisitante " & fTpDado(dbTexto, 80, False, 0)
            sSQL = sSQL & "pracaDesportiva " & fTpDado(dbTexto, 100, False, 0)
            sSQL = sSQL & "codMunicipio " & fTpDado(dbTexto, 10, False, 0)
            sSQL = sSQL & "uf " & fTpDado(dbTexto, 2, False, 0)
            ' Type code 8 is passed as a bare number, as it is for every date-named column in this
            ' file.
            sSQL = sSQL & "dtRealizacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "hrRealizacao " & fTpDado(dbTexto, 4, False, 0)
            sSQL = sSQL & "qtdePagantes " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "qtdeNaoPagantes " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "dtApuracao " & fTpDado(8, 0, False, 0)
            'Indicativo Tipo Contribuição   1-ordinária     2-extraordinária
            sSQL = sSQL & "indTpContrib " & fTpDado(dbInteger, 0, False, 0)
            sSQL = sSQL & "vlrContribuicao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrReceitaTotal " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrReceitaClubes " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrRetidoParcelamento " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESDP "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Code 12 resumes at the ticket table, which shares this table's four leading key
            ' columns.
            sSeqCmds.Push(12)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESP_INGRESSOS
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESP_INGRESSOS:
        ' The key extends the shared four columns with cnpjResponsavel, so each responsible party
        ' has one row per bulletin.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_INGRESSOS") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESP_INGRESSOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESP_INGRESSOS ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "cnpjResponsavel " & fTpDado(dbTexto, 20, True, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(dbInteger, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(dbTexto, 20, False, 0)
            sSQL = sSQL & "qtdeIngressos " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESDPIN "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim, cnpjResponsavel)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(13)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESP_REC_INGR
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESP_REC_INGR:
        ' The key extends the shared four columns with both tpIngresso and tpPreco, giving one row
        ' per ticket type and price type combination.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_REC_INGR") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESP_REC_INGR"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESP_REC_INGR ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            'Tipo Ingresso   1-Arquibancada     2-Cadeira     3-Camarote   4-Social   6-Tribuna   8-Vip     00-Outros
            sSQL = sSQL & "tpIngresso " & fTpDado(dbInteger, 0, True, 0)
            'Tipo Preço    1-Inteira     2-Meia       3-Convidado      9-Outros
            sSQL = sSQL & "tpPreco " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "qtdeIngressosVenda " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "qtdeIngressosVendidos " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "qtdeIngressosDevolvidos " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "precoIndividual " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrTotalArrecadado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESRCIN "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim, tpIngresso, tpPreco)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(14)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESP_OUTR_REC
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESP_OUTR_REC:
        ' One row per revenue type, with tpReceita added to the shared key.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_OUTR_REC") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESP_OUTR_REC"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESP_OUTR_REC ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            'Tipo Receita   1-Cota/Logo   2-Propaganda    3-Licenciamento   9-Outras
            sSQL = sSQL & "tpReceita " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "vlrReceita " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESOURC "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim, tpReceita)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(15)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESP_DESPESAS
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESP_DESPESAS:
        ' One row per expense type, with tpDespesa added to the shared key.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESPESAS") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESP_DESPESAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESP_DESPESAS ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            'Tipo Despesa   1-Comissão      2-Juiz       3-Arbitragem   4-Transmissão   5-Técnica   9-Outras
            sSQL = sSQL & "tpDespesa " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "vlrDespesa " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESDESP "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim, tpDespesa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(16)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Criando ESO_GPS_ESPETAC_DESP_DESP_MO
        '--------------------------------------------
Sel_ESO_GPS_ESPETAC_DESP_DESP_MO:
        ' This table adds cpfTrab to the expense-type key.
        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESP_MO") = False Then
            sProcesso = "Criando ESO_GPS_ESPETAC_DESP_DESP_MO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_ESPETAC_DESP_DESP_MO ("
            sSQL = sSQL & "codEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "codGPS " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "compet " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "nrBoletim " & fTpDado(dbLong, 0, True, 0)
            'Tipo Despesa   1-Comissão      2-Juiz       3-Arbitragem   4-Transmissão   5-Técnica   9-Outras
            sSQL = sSQL & "tpDespesa " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(dbTexto, 20, True, 0)
            ' nomeTrab gets True as its third argument although it is not part of the primary key.
            ' It is the only such column among the CREATE statements here.
            sSQL = sSQL & "nomeTrab " & fTpDado(dbTexto, 70, True, 0)
            sSQL = sSQL & "vlrRemuneracao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrDescCP " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSESDEMO "
            sSQL = sSQL & "Primary Key(codEmpresa, codGPS, compet, nrBoletim, tpDespesa, cpfTrab)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(17)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando PESSOA_FISICA
        '--------------------------------------------
ALT_PESSOA_FISICA:
        ' Both columns are added together under the check of the first one.
        If fSeJaExisteColuna("PESSOA_FISICA", "pfiESDeficDeMental") = False Then
            sProcesso = "Alterando PESSOA_FISICA"
            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiESDeficDeMental " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pfiESDeficDeIntelectual " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(18)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando PESSOA_FIS_FUNC
        '--------------------------------------------
ALT_PESSOA_FIS_FUNC_2:
        ' A second batch for PESSOA_FIS_FUNC, guarded by its own first column so it runs even when
        ' the batch at ALT_PESSOA_FIS_FUNC was applied on an earlier run.
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESTpRegimeJor") = False Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESTpRegimeJor " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESmotivoContratacao " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffEScpfSubstituido " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "pffESmatricTrabSubstituido " & fTpDado(dbTexto, 30, False, 3)
            sSQL = sSQL & "pffESdescSalVariavel " & fTpDado(dbTexto, 100, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(19)
            GoTo EXECUTA_CMD
        End If

ALT_PESSOA_FIS_FUNC_APOSENT:
        ' pffEStrabAposentado has a step of its own, so it is added on databases where the
        ' preceding batch already exists.
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffEStrabAposentado") = False Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffEStrabAposentado " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(20)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando LOTE_INFO_ADM
        '--------------------------------------------
ALT_LOTE_INFO_ADM:
        ' The guard checks liaESIndMV, the second column of the list, not the first one,
        ' liaCodPessoaSupervAdic. All fifty-five columns below are still added in one statement or
        ' not at all.
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESIndMV") = False Then
            sProcesso = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
            sSQL = sSQL & "liaCodPessoaSupervAdic " & fTpDado(dbLong, 0, False, 3)
            sSQL = sSQL & "liaESIndMV " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESIndSimples " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESCodCateg " & fTpDado(dbTexto, 3, False, 3)
            sSQL = sSQL & "liaESGrauExp " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESTpContaBancaria " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESTpAdmissao " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESIndAdmissao " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESIndPrimeiroEmprego " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESTpRegimeTrab " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESTpRegimePrev " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESNatAtividade " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESVlrSalVariavel " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "liaESUnidSalVariavel " & fTpDado(dbTexto, 1, False, 3)
            sSQL = sSQL & "liaESProcJud " & fTpDado(dbTexto, 50, False, 3)
            sSQL = sSQL & "liaESOptanteFGTS " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESCNPJEmpregadorAnterior " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESMatriculaAnterior " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESInicioVinculo " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESObsVincAnterior " & fTpDado(dbTexto, 255, False, 3)
            sSQL = sSQL & "liaESCNPJCedente " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESMatriculaCedente " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESAdmissaoCedente " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESInfoOnusCedente " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESMSCategOrigem " & fTpDado(dbTexto, 3, False, 3)
            sSQL = sSQL & "liaESMSCNPJOrigem " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESMSDtAdmissaoOrigem " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESMSMatricOrigem " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESESNatEstagio " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESESNivEstagio " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESESAreaAtuacao " & fTpDado(dbTexto, 50, False, 3)
            sSQL = sSQL & "liaESESNrApolice " & fTpDado(dbTexto, 30, False, 3)
            sSQL = sSQL & "liaESESVlrBolsa " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "liaESESDtPrevistaTermino " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESESCodInstEnsino " & fTpDado(dbTexto, 10, False, 3)
            sSQL = sSQL & "liaESESCodAgenteIntegracao " & fTpDado(dbTexto, 10, False, 3)
            sSQL = sSQL & "liaESESCoordEstagioCPF " & fTpDado(dbTexto, 15, False, 3)
            sSQL = sSQL & "liaESESCoordEstagioNome " & fTpDado(dbTexto, 80, False, 3)
            sSQL = sSQL & "liaESESCoordEstagioCodPessoa " & fTpDado(dbLong, 0, False, 3)
            sSQL = sSQL & "liaESDtinicio " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESReintTipo " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESReintNrProcesso " & fTpDado(dbTexto, 30, False, 3)
            sSQL = sSQL & "liaESReintNrLeiAnistia " & fTpDado(dbTexto, 30, False, 3)
            sSQL = sSQL & "liaESReintDtEfeito " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESReintDtEfeitoRetorno " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "liaESEndTpLogradouro " & fTpDado(dbTexto, 2, False, 3)
            sSQL = sSQL & "liaESEndCodMunicipio " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESExtPaisResidencia " & fTpDado(dbTexto, 10, False, 3)
            sSQL = sSQL & "liaESExtTpLogradouro " & fTpDado(dbTexto, 2, False, 3)
            sSQL = sSQL & "liaESExtDescLogradouro " & fTpDado(dbTexto, 100, False, 3)
            sSQL = sSQL & "liaESExtNrLogradouro " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESExtComplemento " & fTpDado(dbTexto, 50, False, 3)
            sSQL = sSQL & "liaESExtBairro " & fTpDado(dbTexto, 50, False, 3)
            sSQL = sSQL & "liaESExtNomeCidade " & fTpDado(dbTexto, 50, False, 3)
            ' The fifty-fifth and last column takes 4.
            sSQL = sSQL & "liaESExtCodPostal " & fTpDado(dbTexto, 20, False, 4)
            sSQL = sSQL & sFP
            ' Code 21 resumes at a second LOTE_INFO_ADM batch that has its own guard.
            sSeqCmds.Push(21)
            GoTo EXECUTA_CMD
        End If

ALT_LOTE_INFO_ADM_2:
        ' Guarded by liaESTpRegimeJor, the first column of this batch, so it is independent of the
        ' large batch above.
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESTpRegimeJor") = False Then
            sProcesso = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
            sSQL = sSQL & "liaESTpRegimeJor " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaESmotivoContratacao " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "liaEScpfSubstituido " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "liaESmatricTrabSubstituido " & fTpDado(dbTexto, 30, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(22)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando SAU_EXM_COMPL_QI
        '--------------------------------------------
ALT_SAU_EXM_COMPL_QI:
        ' SAU_EXM_COMPL_QI and SAU_EXM_COMPL_QII receive parallel column sets with prefixes sq1
        ' and sq2, each in its own guarded step.
        If fSeJaExisteColuna("SAU_EXM_COMPL_QI", "sq1Observacao1") = False Then
            sProcesso = "Alterando SAU_EXM_COMPL_QI"
            sSQL = "ALTER TABLE SAU_EXM_COMPL_QI" & sInc & sAP
            sSQL = sSQL & "sq1Observacao1 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq1Observacao2 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq1Observacao3 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq1CodMonitBiologica " & fTpDado(dbTexto, 3, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(23)
            GoTo EXECUTA_CMD
        End If
        '--------------------------------------------
        '--Alterando SAU_EXM_COMPL_QII
        '--------------------------------------------
ALT_SAU_EXM_COMPL_QII:
        If fSeJaExisteColuna("SAU_EXM_COMPL_QII", "sq2Observacao1") = False Then
            sProcesso = "Alterando SAU_EXM_COMPL_QII"
            sSQL = "ALTER TABLE SAU_EXM_COMPL_QII" & sInc & sAP
            sSQL = sSQL & "sq2Observacao1 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq2Observacao2 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq2Observacao3 " & fTpDado(dbTexto, 250, False, 3)
            sSQL = sSQL & "sq2CodMonitBiologica " & fTpDado(dbTexto, 3, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(24)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando EXAME_MEDICO_PESSOA
        '--------------------------------------------
ALT_EXAME_MEDICO_PESSOA:
        ' EXAME_MEDICO_PESSOA is altered in two steps, each checked by its own first column.
        If fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expCodMonitBiologica") = False Then
            sProcesso = "Alterando EXAME_MEDICO_PESSOA"
            sSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            sSQL = sSQL & "expCodMonitBiologica " & fTpDado(dbTexto, 3, False, 3)
            sSQL = sSQL & "expExpExcessiva " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(25)
            GoTo EXECUTA_CMD
        End If


ALT_EXAME_MEDICO_PESSOA_3:
        ' Checks expMonitBiologica, which is a different column from expCodMonitBiologica added in
        ' the previous step.
        If fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expMonitBiologica") = False Then
            sProcesso = "Alterando EXAME_MEDICO_PESSOA"
            sSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            sSQL = sSQL & "expMonitBiologica " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "expDtIniMonitoracao " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "expDtFimMonitoracao " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(26)
            GoTo EXECUTA_CMD
        End If

        '--------------------------------------------
        '--Alterando SAU_LOT_CARGO_RISCO_EXAME
        '--------------------------------------------
ALT_SAU_LOT_CARGO_RISCO_EXAME:
        ' Despite the "Recriando" label, no table is dropped here. The table is only created when
        ' fSeJaExisteTabela reports that it does not exist.
        If fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_EXAME") = False Then
            sProcesso = "Recriando SAU_LOT_CARGO_RISCO_EXAME"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_EXAME ("
            sSQL = sSQL & "sreCodEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "sreNroFilial " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "sreCodLotacao " & fTpDado(dbTexto, 17, True, 0)
            sSQL = sSQL & "sreCodCargo " & fTpDado(dbTexto, 8, True, 0)
            sSQL = sSQL & "sreCodGrupoRisco " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "sreCodRisco " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "sreDataRegistro " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "sreCodExameMedico " & fTpDado(dbTexto, 10, True, 0)
            ' Unlike most CREATE steps above, the constraint text here begins with its own leading
            ' space.
            sSQL = sSQL & " CONSTRAINT PK_SAULTCRRSEXM"
            sSQL = sSQL & " PRIMARY KEY (sreCodEmpresa,sreNroFilial,sreCodLotacao,sreCodCargo,sreCodGrupoRisco,sreCodRisco,sreDataRegistro,sreCodExameMedico)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(27)
            GoTo EXECUTA_CMD
        End If


        '--------------------------------------------
        '--Alterando SAU_LOT_CARGO_RISCO
        '--------------------------------------------
ALT_SAU_LOT_CARGO_RISCO:
        ' Adds the same three monitoring columns, with the slr prefix, that
        ' ALT_EXAME_MEDICO_PESSOA_3 adds with the exp prefix.
        If fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrMonitBiologica") = False Then
            sProcesso = "Alterando SAU_LOT_CARGO_RISCO"
            sSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSQL = sSQL & "slrMonitBiologica " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "slrDtIniMonitoracao " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "slrDtFimMonitoracao " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(28)
            GoTo EXECUTA_CMD
        End If


        '--------------------------------------------
        '--Recriando HIST_COND_DIFER
        '--------------------------------------------
ALT_HIST_COND_DIFER:
        ' Created only when absent, with a three-column key of person, start date and condition
        ' type.
        If fSeJaExisteTabela("HIST_COND_DIFER") = False Then
            sProcesso = "Recriando HIST_COND_DIFER"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_COND_DIFER ("
            sSQL = sSQL & "hcdCodPessoa " & fTpDado(dbLong, 0, True, 0)
            sSQL = sSQL & "hcdDataInicio " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "hcdTpCondicao " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "hcdDataTermino " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "hcdCodEmpresa " & fTpDado(dbTexto, 3, False, 0)
            sSQL = sSQL & "hcdNroFilial " & fTpDado(dbInteger, 0, False, 0)
            sSQL = sSQL & "hcdNroMatrExterno " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "hcdNroRegistro " & fTpDado(dbLong, 10, False, 0)
            sSQL = sSQL & "hcdReserva " & fTpDado(dbTexto, 30, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_HSTCDDIFER"
            sSQL = sSQL & " PRIMARY KEY (hcdCodPessoa,hcdDataInicio,hcdTpCondicao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(29)
            GoTo EXECUTA_CMD
        End If


        '--------------------------------------------
        '--Alterando FICHAFINANC_DETALHE_BENEF
        '--------------------------------------------
ALT_FICHAFINANC_DETALHE_BENEF:
        ' When the columns are added, code 30 routes the chain to the UPDATE below. When they
        ' already exist, the Else branch jumps past that UPDATE, so it runs only in the pass that
        ' adds the column.
        If fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finCodigoIdentificacao") = False Then
            sProcesso = "Alterando FICHAFINANC_DETALHE_BENEF"
            sSQL = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & sInc & sAP
            sSQL = sSQL & "finCodigoIdentificacao " & fTpDado(dbTexto, 10, False, 3)
            sSQL = sSQL & "finCodigoIdentificacaoTipo " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(30)
            GoTo EXECUTA_CMD
        Else
            ' Skips UPD_FICHAFINANC_DETALHE_BENEF, which has no guard of its own and would
            ' otherwise run on every pass.
            GoTo CRIA_PARAMETRO_ESOCIAL_EMPRESA
        End If

' Reached only through Case 30. sProcesso is not reassigned here, so the progress text and any
' error report still name the ALTER step.
UPD_FICHAFINANC_DETALHE_BENEF:
        '--------------------------------------------
        '--Updating FICHAFINANC_DETALHE_BENEF
        '--------------------------------------------
        sSQL = "UPDATE FICHAFINANC_DETALHE_BENEF SET "
        sSQL = sSQL & "finCodigoIdentificacaoTipo = 0"
        sSQL = sSQL & " WHERE "
        ' Rows that existed before the column was added hold NULL in it. This sets them to 0, and
        ' rows that already have a value are left unchanged.
        sSQL = sSQL & "finCodigoIdentificacaoTipo IS NULL"
        ' Code 31 resumes at CRIA_PARAMETRO_ESOCIAL_EMPRESA, the same label the Else branch above
        ' jumps to.
        sSeqCmds.Push(31)
        GoTo EXECUTA_CMD
        '-----------------------------------------------------------------------------------

CRIA_PARAMETRO_ESOCIAL_EMPRESA:
        ' Reached either after the UPDATE or directly from the FICHAFINANC check when its columns
        ' already exist.
        If fSeJaExisteTabela("PARAMETRO_ESOCIAL_EMPRESA") = False Then
            sProcesso = "Criando PARAMETRO_ESOCIAL_EMPRESA"
            sSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_EMPRESA ("
            sSQL = sSQL & "parEmpCodEmpresa " & fTpDado(dbTexto, 3, True, 0)
            sSQL = sSQL & "parEmpNroSequencial " & fTpDado(dbInteger, 0, True, 0)
            sSQL = sSQL & "parEmpNomeParametro " & fTpDado(dbTexto, 70, False, 0)
            sSQL = sSQL & "parEmpConteudoParam " & fTpDado(dbTexto, 250, False, 0)
            sSQL = sSQL & "parEmpConteudoData " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "parEmpConteudoValorInt " & fTpDado(dbLong, 0, False, 0)
            sSQL = sSQL & "parEmpConteudoValorDbl " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_PARESEMPRESA "
            ' The key is the company code plus a sequence number, so each company can hold many
            ' parameter rows.
            sSQL = sSQL & "Primary Key(parEmpCodEmpresa,  parEmpNroSequencial)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            sSeqCmds.Push(32)
            GoTo EXECUTA_CMD
        End If


        '--------------------------------------------
        '--Alterando SAU_PERFIL_PROF_RESP
        '--------------------------------------------
ALT_SAU_PERFIL_PROF_RESP:
        ' Both columns are added together under the check of the first.
        If fSeJaExisteColuna("SAU_PERFIL_PROF_RESP", "scrCodEmpMedico") = False Then
            sProcesso = "Alterando SAU_PERFIL_PROF_RESP"
            sSQL = "ALTER TABLE SAU_PERFIL_PROF_RESP" & sInc & sAP
            sSQL = sSQL & "scrCodEmpMedico " & fTpDado(dbTexto, 3, False, 3)
            sSQL = sSQL & "scrCodMedico " & fTpDado(dbLong, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(33)
            GoTo EXECUTA_CMD
        End If


ALT_SAU_CIPA_MEMBRO:
        '--------------------------------------------
        '--Alterando SAU_CIPA_MEMBRO
        '--------------------------------------------
        If fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipESTipoMembro") = False Then
            ' A single column, so it takes the final-column value 4.
            sProcesso = "Alterando SAU_CIPA_MEMBRO"
            sSQL = "ALTER TABLE SAU_CIPA_MEMBRO" & sInc & sAP
            sSQL = sSQL & "cipESTipoMembro " & fTpDado(dbInteger, 0, False, 4)
            sSQL = sSQL & sFP
            sSeqCmds.Push(34)
            GoTo EXECUTA_CMD
        End If

ALT_PESSOA_FIS_FUNC_3:
        '--------------------------------------------
        '--Alterando PESSOA_FIS_FUNC
        '--------------------------------------------
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffEStrabNaoResidente") = False Then
            ' The third extra PESSOA_FIS_FUNC batch, guarded by its first column,
            ' pffEStrabNaoResidente.
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffEStrabNaoResidente " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESindNIF " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESnifBeneficiario " & fTpDado(dbTexto, 20, False, 3)
            sSQL = sSQL & "pffESrelFontePagadora " & fTpDado(dbLong, 0, False, 3)
            sSQL = sSQL & "pffESindSuspExigibilidade " & fTpDado(dbInteger, 0, False, 3)
            sSQL = sSQL & "pffESdtLaudoMolestia " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            ' This last step pushes 35 without a GoTo and falls straight into EXECUTA_CMD. Case 35
            ' then sends the chain to Finaliza after the statement runs.
            sSeqCmds.Push(35)
        Else
            ' When the final columns already exist, nothing is executed and the pack ends
            ' directly.
            GoTo Finaliza
        End If

' EXECUTA_SQL sits after ErrorHandler, so code falling through from Finaliza ends at Exit Function
' and never runs the handler or the execution block.
EXECUTA_CMD:
        GoTo EXECUTA_SQL

Finaliza:
        ' Forced to 100 because iProgresso counts only executed statements and may have stopped
        ' well short of 35.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack593A = ""
' Shared by normal completion and by the abort path in ErrorHandler, so the progress display is
' closed in both cases.
TrataFimPack:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        ' The message combines the error number and description with the current step name and the
        ' full SQL text.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        ' Choosing Yes resumes at the statement after the one that failed. If mHdlADO.Execute
        ' failed, execution continues with the progress update and the dispatcher, so the failed
        ' step is counted and the next step runs.
        If VBLibrary.VB6Methods.MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' Choosing No makes the error text the function result.
        fSvcPack593A = sErro
        Resume TrataFimPack

EXECUTA_SQL:
        ' Every statement of the pack, ALTERs and the UPDATE included, is passed here immediately
        ' before the connection runs it.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' Only when mClasseBD is 0, every newly created table is also passed to
        ' sSetPermiteStrNula. Its name is cut from the statement text starting right after the
        ' CREATE prefix, up to the first "(".
        If mClasseBD = 0 Then
            iAux1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iAux1 <> 0 Then
                iAux2 = InStr(sSQL, "(")
                ' Takes the text between the prefix and the first "(". If the prefix is 13
                ' characters long and starts at position 1, and "(" is at position 24, Mid takes
                ' 24 − 1 − 13 = 10 characters starting at position 14, and Trim removes the spaces
                ' around the name.
                sNomeTabela = Trim(Mid(sSQL, iAux1 + Len("CREATE " & mTableComplemento & " TABLE"), iAux2 - iAux1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Progress advances by one share per executed statement. The 10th statement shows 10 ×
        ' 2.857, about 28.6.
        iProgresso = iProgresso + 1
        iAux1 = oProg.CR_SetProgresso(sProcesso, iProgresso * iPercProgr)
        ' Lets the interface repaint and process input between statements, since the whole pack
        ' runs inside this one call.
        VBLibrary.VB6Methods.DoEvents6()

        ' An empty stack means no step set a return point. Raising error 3 sends control to
        ' ErrorHandler rather than letting Pop fail.
        If sSeqCmds.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each case jumps to the label of the step after the one that pushed that code. To insert
        ' a step, give it a new code, add a Case for it, and repoint the previous step's Case to
        ' its label.
        Select Case sSeqCmds.Pop()
            Case 1
                GoTo Novo_MONITBIO
            Case 2
                GoTo RGL_HORARIO
            Case 3
                GoTo RGL_HORARIO_2
            Case 4
                GoTo RGL_HORARIO_DIA
            Case 5
                GoTo ALT_GPRS
            Case 6
                GoTo ALT_PESSOA_FIS_FUNC
            Case 7
                GoTo Sel_ESO_GPS_SERV_TOMADOS_ITEM_NF
            Case 8
                GoTo Sel_ESO_GPS_SERV_PRESTADOS_ITEM_NF
            Case 9
                GoTo ALT_ESO_GPS_REC_REC_CLUBE
            Case 10
                GoTo ALT_ESO_GPS_REC_REP_CLUBE
            Case 11
                GoTo Sel_ESO_GPS_ESPETAC_DESPORT
            Case 12
                GoTo Sel_ESO_GPS_ESPETAC_DESP_INGRESSOS
            Case 13
                GoTo Sel_ESO_GPS_ESPETAC_DESP_REC_INGR
            Case 14
                GoTo Sel_ESO_GPS_ESPETAC_DESP_OUTR_REC
            Case 15
                GoTo Sel_ESO_GPS_ESPETAC_DESP_DESPESAS
            Case 16
                GoTo Sel_ESO_GPS_ESPETAC_DESP_DESP_MO
            Case 17
                GoTo ALT_PESSOA_FISICA
            Case 18
                GoTo ALT_PESSOA_FIS_FUNC_2
            Case 19
                GoTo ALT_PESSOA_FIS_FUNC_APOSENT
            Case 20
                GoTo ALT_LOTE_INFO_ADM
            Case 21
                GoTo ALT_LOTE_INFO_ADM_2
            Case 22
                GoTo ALT_SAU_EXM_COMPL_QI
            Case 23
                GoTo ALT_SAU_EXM_COMPL_QII
            Case 24
                GoTo ALT_EXAME_MEDICO_PESSOA
            Case 25
                GoTo ALT_EXAME_MEDICO_PESSOA_3
            Case 26
                GoTo ALT_SAU_LOT_CARGO_RISCO_EXAME
            Case 27
                GoTo ALT_SAU_LOT_CARGO_RISCO
            Case 28
                GoTo ALT_HIST_COND_DIFER
            Case 29
                GoTo ALT_FICHAFINANC_DETALHE_BENEF
            Case 30
                ' Code 30 leads to the unguarded UPDATE. It is only pushed when the FICHAFINANC
                ' columns have just been added.
                GoTo UPD_FICHAFINANC_DETALHE_BENEF
            Case 31
                GoTo CRIA_PARAMETRO_ESOCIAL_EMPRESA
            Case 32
                GoTo ALT_SAU_PERFIL_PROF_RESP
            Case 33
                GoTo ALT_SAU_CIPA_MEMBRO
            Case 34
                GoTo ALT_PESSOA_FIS_FUNC_3
            Case 35
                ' Only the final step pushes 35, so this case is the one normal exit from the
                ' chain through the dispatcher.
                GoTo Finaliza
        End Select

    End Function

End Module
