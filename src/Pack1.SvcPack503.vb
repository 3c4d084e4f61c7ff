' Brings the database schema up to update 503 by running a fixed sequence of ALTER TABLE and
' CREATE TABLE statements, most of them guarded by fSeJaExisteTabela or fSeJaExisteColuna so that
' a re-run only applies what is still missing. Each step builds its statement in strSQL and jumps
' to the shared ExecutaSQL block, with GoSubStack holding the number of the label to come back to,
' which imitates a GoSub/Return pair inside one function. ExecutaSQL passes the text to
' AtualizaPostgres and mHdlADO, does a per-table follow-up when mClasseBD is 0, and advances the
' oProg progress bar. Any runtime error lands in TrataErro, where the user either skips the
' failing line or stops. The function returns an empty string when it reaches the end and a
' message when it stops early.
Imports VBLibrary

Partial Module Pack1

    Function fSvcPack503() As String

        ' Emulates GoSub/Return. Each step pushes the number of the label it must resume at and
        ' then jumps to ExecutaSQL, which pops that number and jumps back through its Select Case.
        ' Every push is followed at once by that jump, and ExecutaSQL pops before any other push
        ' happens, so the stack never holds more than one entry. The push numbers 1 to 34 must
        ' each match one RetornoN label and one Case.
        Dim GoSubStack As New Stack(Of Integer)

        ' Holds the statement being built and then run. TrataErro appends it to the error message,
        ' so the user always sees the last statement that was built.
        Dim strSQL As String
        ' InStr positions used when ExecutaSQL cuts a table name out of a CREATE statement. lPos1
        ' is also reused to receive the return value of CR_SetProgresso, so its value only means
        ' something between those two uses.
        Dim lPos1 As Short
        Dim lPos2 As Short
        ' Built only in TrataErro. It becomes the function's return value when the user chooses to
        ' stop.
        Dim sMsg As String
        ' Step label. It is shown as the progress caption after a statement runs and as the
        ' "Processo" line of an error message. Steps set it before building their statements, so
        ' an error names the table being worked on.
        Dim sLocalErr As String
        ' Table name taken from a CREATE statement in ExecutaSQL and passed to sSetPermiteStrNula.
        ' It is only filled when mClasseBD is 0.
        Dim sTabela As String

        'Declaração de Controle no Progresso
        Dim iPasso As Short
        Dim dPercent As Double

        ' Every error from here on goes to TrataErro. This includes errors raised inside
        ' ExecutaSQL and the one raised there by the empty-stack check. In TrataErro the user can
        ' resume on the next line.
        On Error GoTo TrataErro

        ' strSQL and sLocalErr start empty, so an error raised before any step is built reports a
        ' blank process and a blank statement.
        strSQL = ""

        sLocalErr = ""

        sTabela = ""

        sMsg = ""

        'PARÂMETROS PARA CONSTRUÇÃO DE SCRIPTS DE ALTERAÇÕES
        'PARA CADA TABELA ALTERADA
        Dim sInc As String = ""
        ' Statement fragments used by every ALTER below. An added column is written as "ALTER
        ' TABLE name" & sInc & sAP & columns & sFP. A changed column uses sAlt in place of sInc.
        ' The text of these statements depends entirely on what InicializaVariaveis leaves in the
        ' four variables.
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        'ESPERA INICIAL
        With oProg
            ' Set once, before the first progress call. The code never reads a cancel state back
            ' from oProg, so the only place where the update can stop early is the No answer in
            ' TrataErro.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 503"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'PASSO INICIAL PARA CALCULAR PERCENTUAL PONDERADO
        'numero de passos de inclusao de tabelas
        dPercent = 100 / 34
        ' 100 / 34 gives about 2.94 points for each executed statement, one share for each of the 34
        ' statements this update can run. Steps skipped by an existence check do not advance iPasso.
        iPasso = 0

        ' The first tick already shows about 2.94 before any SQL runs. The first executed
        ' statement sets the same value again, because iPasso starts at 0.
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        ' Lets the progress window paint before the tablespace prompt and the first existence
        ' check run.
        VB6Methods.DoEvents6()

        ' Applies only when mClasseBD is 1, because there every CREATE below appends gsTSINDEX and
        ' gsTSDADOS as tablespace names. If either name is empty the prompt is shown, even when
        ' the other one is set. Any other mClasseBD value skips the prompt entirely.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sLocalErr = "Solicitação Tablespaces"
            ' The form is shown modally, so the code waits here until it closes. Afterwards only
            ' gfTSStatus is checked, not the two name variables.
            My.Forms.SPTablespace.Show(1, Nothing)
            ' A False status stops the update before any SQL runs and returns this message to the
            ' caller instead of an empty string.
            If Not gfTSStatus Then
                fSvcPack503 = "Tablespaces não informadas!"
                ' This early exit does not pass through Saida, so the progress window has to be
                ' ended here explicitly.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'INICIALIZA VARIÁVEIS QUE SERÃO UTILIZADAS NESTE PACKAGE
        InicializaVariaveis(sAlt, sInc, sAP, _
                            sFP)

        ' Only ccuHabilitado is checked, yet the statement adds both ccuCodPatrAfetacao and
        ' ccuHabilitado. If ccuHabilitado already exists, ccuCodPatrAfetacao is not added even
        ' when it is missing. InicializaVariaveis, called just above, must run before this first
        ' use of sInc, sAP and sFP.
        If Not fSeJaExisteColuna("CENTRO_CUSTO", "ccuHabilitado") Then
            sLocalErr = "Alterando CENTRO_CUSTO"
            strSQL = "ALTER TABLE CENTRO_CUSTO" & sInc & sAP
            ' The fourth argument of fTpDado is 0 for every CREATE column. In ALTER lists, 3
            ' appears only on a column that is followed by another in the same statement, and 4 or
            ' 2 appears on the last one. Keep that pattern when adding a column to an ALTER list.
            strSQL = strSQL & "ccuCodPatrAfetacao " & fTpDado(10, 17, False, 3)
            strSQL = strSQL & "ccuHabilitado " & fTpDado(3, 0, False, 4)
            strSQL = strSQL & sFP

            ' Label number 1 sends ExecutaSQL back to Retorno1. When the column already exists the
            ' If body is skipped and control falls straight through to the same label, without
            ' touching the stack or the progress count.
            GoSubStack.Push(1)
            GoTo ExecutaSQL
        End If
' Reached either by falling through after a skipped step or by the jump back from ExecutaSQL.
' Every later RetornoN label works the same way.
Retorno1:

        ''5) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''   DESCRIÇÃO DA ALTERAÇÃO: criação de tabela de Projeto Atividade
        If Not fSeJaExisteTabela("PROJETO_ATIVIDADE") Then
            ' Set before the statement is built so that the progress caption and any error message
            ' name this table.
            sLocalErr = "Criando PROJETO_ATIVIDADE"
            ' The "CREATE " & mTableComplemento & " TABLE" prefix must stay identical to the one
            ' ExecutaSQL searches for. Otherwise the mClasseBD 0 follow-up will not find the table
            ' name.
            strSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_ATIVIDADE ("
            ' No comma is written between column definitions in this file, so any separator
            ' between them has to come from the text fTpDado returns. Every column that appears in
            ' a primary key below is passed True as the third argument. Some non-key columns pass
            ' True as well.
            strSQL = strSQL & "CodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "CodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            ' The constraint clause follows the last column's fTpDado text directly. The only
            ' separator this string adds is the space before Primary Key.
            strSQL = strSQL & "Constraint PK_PROJATIV "
            strSQL = strSQL & "Primary Key(CodProjeto, CodAtividade)"
            ' For mClasseBD 1, the key's index and the table get separate tablespaces. With
            ' gsTSINDEX = TSI and gsTSDADOS = TSD, the statement ends with "Primary
            ' Key(CodProjeto, CodAtividade) USING INDEX TABLESPACE TSI) TABLESPACE TSD". The
            ' column list's closing parenthesis sits between the two clauses.
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                ' Any other mClasseBD value just closes the column list, with no storage clause.
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(2)
            GoTo ExecutaSQL
        End If
Retorno2:

        ''6) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''   DESCRIÇÃO DA ALTERAÇÃO: criação de tabela de Projeto Time
        If Not fSeJaExisteTabela("PROJETO_TIME") Then
            ''=====================================================================================
            sLocalErr = "Criando PROJETO_TIME"
            ' The key is CodTime alone. Its 17-character size matches pfuCodTime and fihCodTime,
            ' which later steps add to PESSOA_FUNC and FICHAFINANC_HEADER, though no foreign key
            ' links them.
            strSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_TIME ("
            strSQL = strSQL & "CodTime " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_PROJTIME "
            strSQL = strSQL & "Primary Key(CodTime)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(3)
            GoTo ExecutaSQL
        End If
Retorno3:

        ''7) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''   DESCRIÇÃO DA ALTERAÇÃO: criação de tabela de Projeto Pessoa X Atividade
        If Not fSeJaExisteTabela("PROJETO_PESSOA_ATIV") Then
            ''=====================================================================================
            sLocalErr = "Criando PROJETO_PESSOA_ATIV"
            ' The key puts pjpCompetInicial last, so rows for the same person, project and
            ' activity differ only by that value. The same table is checked again at step 31.
            ' Whichever block finds it missing first creates it, and the other is skipped.
            strSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA_ATIV ("
            strSQL = strSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCompetInicial " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
            strSQL = strSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
            ' This constraint string starts with a space and names the key PK_PROJPESSOAATIV. The
            ' step-31 version names it PK_PROJPESSOAATV, so the key name in the database depends
            ' on which block created the table.
            strSQL = strSQL & " CONSTRAINT PK_PROJPESSOAATIV"
            strSQL = strSQL & " PRIMARY KEY (pjpCodPessoa,pjpCodProjeto,pjpCodAtividade,pjpCompetInicial)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(4)
            GoTo ExecutaSQL
        End If
Retorno4:

        ''8) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
        ''   DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo pfuCodTime na tabela PESSOA_FUNC
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodTime") Then
            ' ==============================================================================
            sLocalErr = "Alterando PESSOA_FUNC"
            ' The steps for pfuCodTime and pfuTipoCCorrente alter the same table in two separate
            ' statements. Each is guarded by its own column, so either one can be added without
            ' the other.
            strSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            ' ==============================================================================
            strSQL = strSQL & "pfuCodTime " & fTpDado(10, 17, False, 4)
            strSQL = strSQL & sFP

            GoSubStack.Push(5)
            GoTo ExecutaSQL
        End If
Retorno5:

        ''9) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
        ''   DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo pfuTipoCCorrente na tabela PESSOA_FUNC
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuTipoCCorrente") Then
            ''=====================================================================================
            sLocalErr = "Alterando PESSOA_FUNC"
            strSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            ''=====================================================================================
            strSQL = strSQL & "pfuTipoCCorrente " & fTpDado(3, 0, False, 4)
            strSQL = strSQL & sFP

            GoSubStack.Push(6)
            GoTo ExecutaSQL
        End If
Retorno6:

        ''10) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
        ''    DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo fihCodTime na tabela FICHAFINANC_HEADER
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihCodTime") Then
            ''=====================================================================================
            sLocalErr = "Alterando FICHAFINANC_HEADER"
            ' Uses the same 17-character size as CodTime in PROJETO_TIME and pfuCodTime in
            ' PESSOA_FUNC.
            strSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            ''=====================================================================================
            strSQL = strSQL & "fihCodTime " & fTpDado(10, 17, False, 4)
            strSQL = strSQL & sFP

            GoSubStack.Push(7)
            GoTo ExecutaSQL
        End If
Retorno7:

        ''11) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
        ''    DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo finProcMovIntFin na tabela FICHAFINANC_DETALHE
        If Not fSeJaExisteColuna("FICHAFINANC_DETALHE", "finProcMovIntFin") Then
            ''=====================================================================================
            sLocalErr = "Alterando FICHAFINANC_DETALHE"
            strSQL = "ALTER TABLE FICHAFINANC_DETALHE" & sInc & sAP
            ''=====================================================================================
            strSQL = strSQL & "finProcMovIntFin " & fTpDado(3, 0, False, 4)
            strSQL = strSQL & sFP

            GoSubStack.Push(8)
            GoTo ExecutaSQL
        End If
Retorno8:

        ''12) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
        ''    DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo Email na tabela SIS_USUARIO
        If Not fSeJaExisteColuna("SIS_USUARIO", "Email") Then
            ''=====================================================================================
            sLocalErr = "Alterando SIS_USUARIO"
            ' Sized 70, the same as EmailAutorizador in FIN_AUTPAGTIT and the e-mail columns of
            ' MOV_FINANCEIRO_DETALHE.
            strSQL = "ALTER TABLE SIS_USUARIO" & sInc & sAP
            ''=====================================================================================
            strSQL = strSQL & "Email " & fTpDado(10, 70, False, 4)
            strSQL = strSQL & sFP

            GoSubStack.Push(9)
            GoTo ExecutaSQL
        End If
Retorno9:

        ''  13) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_CALENDARIO_CORES
        If Not fSeJaExisteTabela("FIN_CALENDARIO_CORES") Then
            sLocalErr = "Criando FIN_CALENDARIO_CORES"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_CALENDARIO_CORES ("
            ' The key is TipoDaCor alone, so the table holds at most one CodigoDaCor per TipoDaCor
            ' value.
            strSQL = strSQL & "TipoDaCor " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "CodigoDaCor " & fTpDado(4, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FNCALEND_COR "
            strSQL = strSQL & "Primary Key(TipoDaCor)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(10)
            GoTo ExecutaSQL
        End If
Retorno10:

        ''  14) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''   DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_CALEND_HEADER
        If Not fSeJaExisteTabela("FIN_CALEND_HEADER") Then
            sLocalErr = "Criando FIN_CALEND_HEADER"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_CALEND_HEADER ("
            ' CodCalend is 10 characters here and in FIN_CALEND_DETALHE, whose key extends this
            ' one with Dia. Descricao is passed True even though it is not part of the key.
            strSQL = strSQL & "CodCalend " & fTpDado(10, 10, True, 0)
            strSQL = strSQL & "Descricao " & fTpDado(10, 70, True, 0)
            strSQL = strSQL & "Abrangencia " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_CALHEADER "
            strSQL = strSQL & "Primary Key(CodCalend)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(11)
            GoTo ExecutaSQL
        End If
Retorno11:

        ''  15) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''   DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_CALEND_DETALHE
        If Not fSeJaExisteTabela("FIN_CALEND_DETALHE") Then
            sLocalErr = "Criando FIN_CALEND_DETALHE"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_CALEND_DETALHE ("
            strSQL = strSQL & "CodCalend " & fTpDado(10, 10, True, 0)
            ' With CodCalend plus Dia as the key, each calendar has at most one TipoOcorrencia row
            ' per day.
            strSQL = strSQL & "Dia " & fTpDado(8, 0, True, 0)
            strSQL = strSQL & "TipoOcorrencia " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_CALDETALHE "
            strSQL = strSQL & "Primary Key(CodCalend, Dia)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(12)
            GoTo ExecutaSQL
        End If
Retorno12:

        ''  16) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_AUTPAGTIT
        If Not fSeJaExisteTabela("FIN_AUTPAGTIT") Then
            sLocalErr = "Criando FIN_AUTPAGTIT"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_AUTPAGTIT ("
            ' FIN_AUTPAGTIT and the seven tables after it all use CodEmpresa plus Codigo as their
            ' key. Each Codigo has the same size as the matching Cod column of FIN_ESPECIE_PAGTO.
            ' Here 30 characters matches CodAutPagto.
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "Codigo " & fTpDado(10, 30, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            ' The only column beyond the CodEmpresa, Codigo, Denominacao and Habilitado set that
            ' the other seven tables share.
            strSQL = strSQL & "EmailAutorizador " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Constraint PK_FINAUTPAGTIT "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(13)
            GoTo ExecutaSQL
        End If
Retorno13:

        ''  17) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_FORMAPAGTIT
        If Not fSeJaExisteTabela("FIN_FORMAPAGTIT") Then
            sLocalErr = "Criando FIN_FORMAPAGTIT"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_FORMAPAGTIT ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 3 characters, matching CodFormaPagto in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINFORMAPAGTIT "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(14)
            GoTo ExecutaSQL
        End If
Retorno14:

        ''  18) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_FORNECFIN
        If Not fSeJaExisteTabela("FIN_FORNECFIN") Then
            sLocalErr = "Criando FIN_FORNECFIN"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_FORNECFIN ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 17 characters, matching CodFornecedor in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINFORNECFIN "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(15)
            GoTo ExecutaSQL
        End If
Retorno15:

        ''  19) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_NATDESPESA
        If Not fSeJaExisteTabela("FIN_NATDESPESA") Then
            sLocalErr = "Criando FIN_NATDESPESA"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_NATDESPESA ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 10 characters, matching CodNatDespesa in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 10, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINNATDESPESA "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(16)
            GoTo ExecutaSQL
        End If
Retorno16:

        ''  20) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_SERIEPAGTO
        If Not fSeJaExisteTabela("FIN_SERIEPAGTO") Then
            sLocalErr = "Criando FIN_SERIEPAGTO"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_SERIEPAGTO ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 2 characters, matching CodSeriePagto in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 2, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINSERIEPAGTO "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(17)
            GoTo ExecutaSQL
        End If
Retorno17:

        ''  21) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_SIGLAREAGER
        If Not fSeJaExisteTabela("FIN_SIGLAREAGER") Then
            sLocalErr = "Criando FIN_SIGLAREAGER"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_SIGLAREAGER ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 2 characters, matching CodSiglaAreaGeradora in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 2, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINSIGLAREAGER "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(18)
            GoTo ExecutaSQL
        End If
Retorno18:

        ''  22) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_SIGLPAGTIT
        If Not fSeJaExisteTabela("FIN_SIGLPAGTIT") Then
            sLocalErr = "Criando FIN_SIGLPAGTIT"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_SIGLPAGTIT ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 2 characters, matching CodSiglaPagto in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 2, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINSIGLPAGTIT "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(19)
            GoTo ExecutaSQL
        End If
Retorno19:

        ''  23) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_STATUSTIT
        If Not fSeJaExisteTabela("FIN_STATUSTIT") Then
            sLocalErr = "Criando FIN_STATUSTIT"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_STATUSTIT ("
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' Codigo is 2 characters, matching CodStatusPagto in FIN_ESPECIE_PAGTO.
            strSQL = strSQL & "Codigo " & fTpDado(10, 2, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_FINSTATUSTIT "
            strSQL = strSQL & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(20)
            GoTo ExecutaSQL
        End If
Retorno20:

        ''  24) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_ESPECIE_PAGTO
        If Not fSeJaExisteTabela("FIN_ESPECIE_PAGTO") Then
            sLocalErr = "Criando FIN_ESPECIE_PAGTO"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_ESPECIE_PAGTO ("
            ' Its Cod columns share their sizes with the keys of the tables created in the steps
            ' above. No foreign key is declared, so the database does not check those codes, and
            ' changing a size on one side means changing the other by hand.
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' CodEspecie is 4 characters, the same as in FIN_ESPECIE_PAGTO_FOLHA and as
            ' ID_ESPECIE_PAGAMENTO in both MOV_FINANCEIRO tables.
            strSQL = strSQL & "CodEspecie " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "GeracaoTitulo " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "CodFornecedor " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "EmailpAprovador " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "EmailpUsrHumanus " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "CodAutPagto " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "InicNroSeqTitulo " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "CodFormaPagto " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "CodSiglaAreaGeradora " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "CodSiglaPagto " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "CodSeriePagto " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "CodNatDespesa " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "CodMoeda " & fTpDado(10, 8, False, 0)
            strSQL = strSQL & "CodStatusPagto " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "FloutDtTitulo " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "NroDiasFlout " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "SinalFlout " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "PagtoTitulo " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "CodEmpresaPlanoContas " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "CodPlanoContas " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "CodContaEstruturaMestra " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "GeraHeader " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "UtilizaCalendario " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "Constraint PK_ESPPAGTO "
            strSQL = strSQL & "Primary Key(CodEmpresa, CodEspecie)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(21)
            GoTo ExecutaSQL
        End If
Retorno21:

        ''  25) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''      DESCRIÇÃO DA ALTERAÇÃO: criação de tabela FIN_ESPECIE_PAGTO_FOLHA
        If Not fSeJaExisteTabela("FIN_ESPECIE_PAGTO_FOLHA") Then
            sLocalErr = "Criando FIN_ESPECIE_PAGTO_FOLHA"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE FIN_ESPECIE_PAGTO_FOLHA ("
            ' All three columns form the key, so each CodEmpresa and CodEspecie pair can list many
            ' CodFolha values, but each one only once.
            strSQL = strSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "CodEspecie " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "CodFolha " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "Constraint PK_ESPPAGFOLHA "
            strSQL = strSQL & "Primary Key(CodEmpresa, CodEspecie,CodFolha)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(22)
            GoTo ExecutaSQL
        End If
Retorno22:

        ''26) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela CONTABIL_TRAB_PROJ_ATIV
        If Not fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV") Then
            sLocalErr = "Criando CONTABIL_TRAB_PROJ_ATIV"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV ("
            ' The key has ten columns, each passed True. cttValor and the remaining descriptive
            ' columns sit outside it, so two rows that differ only in, say, cttTipoSalar or
            ' cttRefer would have the same key.
            strSQL = strSQL & "cttCodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "cttNroFilial " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "cttCodCentroCusto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodLotacao " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodPessoa " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "cttCodGrupo " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "cttCodSubGrupo " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "cttCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttValor " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "cttTipoSalar " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "cttCodReceb " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "cttTipoPessoa " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "cttCodMaoObra " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "cttRefer " & fTpDado(7, 7, False, 0)
            strSQL = strSQL & "cttCodTime " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "Constraint PK_CTBTRPRATV "
            strSQL = strSQL & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodGrupo,cttCodSubGrupo,cttCodContaEstrutMestra)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(23)
            GoTo ExecutaSQL
        End If
Retorno23:

        ''27) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela CONTABIL_TRAB_PROJ_ATIV_CPAG
        If Not fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV_CPAG") Then
            sLocalErr = "Criando CONTABIL_TRAB_PROJ_ATIV_CPAG"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV_CPAG ("
            ' Repeats the columns of CONTABIL_TRAB_PROJ_ATIV and adds payment and generation
            ' columns. Its key differs: it drops cttCodGrupo and ends with cttDataHora.
            strSQL = strSQL & "cttCodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "cttNroFilial " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "cttCodCentroCusto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodLotacao " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttCodPessoa " & fTpDado(4, 0, True, 0)
            ' Passed False here, unlike the True in the table above, because cttCodGrupo is not
            ' part of this table's key.
            strSQL = strSQL & "cttCodGrupo " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "cttCodSubGrupo " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "cttCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "cttValor " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "cttTipoSalar " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "cttCodReceb " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "cttTipoPessoa " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "cttCodMaoObra " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "cttRefer " & fTpDado(7, 7, False, 0)
            strSQL = strSQL & "cttCodTime " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "cttDataPagto " & fTpDado(8, 0, False, 0)
            strSQL = strSQL & "cttDataGeracao " & fTpDado(8, 0, False, 0)
            strSQL = strSQL & "cttHoraGeracao " & fTpDado(10, 8, False, 0)
            ' The one key column that the table above does not have. It is a 28-character text
            ' passed True, and it has to be filled for every row because a key column cannot be
            ' null.
            strSQL = strSQL & "cttDataHora " & fTpDado(10, 28, True, 0)
            strSQL = strSQL & "cttCodPatrAfetado " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "cttDataCompetencia " & fTpDado(4, 0, False, 0)
            strSQL = strSQL & "Constraint PK_CTBTRPRATCPG "
            strSQL = strSQL & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodSubGrupo,cttCodContaEstrutMestra,cttDataHora)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(24)
            GoTo ExecutaSQL
        End If
Retorno24:

        ''28) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela LCTO_CONTABIL_PROJ_ATIV
        If Not fSeJaExisteTabela("LCTO_CONTABIL_PROJ_ATIV") Then
            sLocalErr = "Criando LCTO_CONTABIL_PROJ_ATIV"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE LCTO_CONTABIL_PROJ_ATIV ("
            ' The key includes lctCentroCustoDebito and lctCentroCustoCredito, both passed True,
            ' but not the debit and credit account codes. It ends with lctChvIdentificacao, which
            ' is 250 characters.
            strSQL = strSQL & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "lctDataCompet " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
            strSQL = strSQL & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "lctNatureza " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "lctCodContabDebito " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "lctCodContabCredito " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "lctValorLancamento " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "lctDescrHistorico " & fTpDado(10, 130, False, 0)
            strSQL = strSQL & "lctDescrComplHist " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "lctChvIdentificacao " & fTpDado(10, 250, True, 0)
            strSQL = strSQL & "lctNroFilial " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "lctCodMaoObra " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "lctClasseFinanceira " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctTime " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCode_E " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCode_F " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctProjeto " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctPatrimonioAfetacao " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCode_I " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctCode_J " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "lctAtividadeProjeto " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "Constraint PK_LCCTBPRJATV "
            strSQL = strSQL & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito,lctChvIdentificacao)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(25)
            GoTo ExecutaSQL
        End If
Retorno25:

        ''29) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação da tablea MOV_FINANCEIRO_HEADER para armazenar as informações da tabela da importação dos dados da Integração Financeira.
        If Not fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
            sLocalErr = "Criando MOV_FINANCEIRO_HEADER"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_HEADER ("
            ' The key has seven columns and ends in ID_TITULO. MOV_FINANCEIRO_DETALHE below
            ' repeats these key columns with the same sizes and adds ID_LINHA.
            strSQL = strSQL & "ID_DATA_GERACAO " & fTpDado(8, 0, True, 0)
            strSQL = strSQL & "ID_HORA_GERACAO " & fTpDado(10, 8, True, 0)
            strSQL = strSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(10, 70, False, 0)
            ' Created here with 3 characters. Step 34 widens it to 4 in the same run, because this
            ' CREATE does not include ID_ANEXO_SIM_NAO_DOC, the column whose absence triggers that
            ' step.
            strSQL = strSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_COMPETENCIA " & fTpDado(10, 7, True, 0)
            strSQL = strSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_SIGLA_AREA " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_TITULO " & fTpDado(10, 50, True, 0)
            strSQL = strSQL & "ID_SERIE " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_CALENDARIO " & fTpDado(10, 4, False, 0)
            strSQL = strSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_FLOUT " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_FLOUT_SINAL " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_FLOUT_A_P " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_NATUREZA_DESPESA " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_DATA_EMISSAO " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_PATR_AFETACAO_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_DATA_VENCIMENTO " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_INVOICE " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_STATUS_TITULO " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_VALOR_TOTAL_TITULO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_TEXTO_ERRO " & fTpDado(10, 2000, False, 0)
            strSQL = strSQL & "ID_DATA_SYSTEM " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "Constraint PK_MOVFINHEA "
            strSQL = strSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO, ID_TITULO)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(26)
            GoTo ExecutaSQL
        End If
Retorno26:

        ''30) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação da tablea MOV_FINANCEIRO_DETALHE para armazenar as informações da tabela da importação dos dados da Integração Financeira.
        If Not fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
            sLocalErr = "Criando MOV_FINANCEIRO_DETALHE"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_DETALHE ("
            ' Shares the header's generation, company, branch and title columns, so a detail row
            ' can be matched to its header through the first seven key columns.
            strSQL = strSQL & "ID_DATA_GERACAO " & fTpDado(8, 0, True, 0)
            strSQL = strSQL & "ID_HORA_GERACAO " & fTpDado(10, 8, True, 0)
            strSQL = strSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(10, 70, False, 0)
            ' Also created with 3 characters. Step 35 widens it to 4, and that step runs whenever
            ' this table exists.
            strSQL = strSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_COMPETENCIA " & fTpDado(10, 7, True, 0)
            strSQL = strSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_SIGLA_AREA " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_TITULO " & fTpDado(10, 50, True, 0)
            strSQL = strSQL & "ID_SERIE " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_CALENDARIO " & fTpDado(10, 4, False, 0)
            strSQL = strSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_FLOUT " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_FLOUT_SINAL " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_FLOUT_A_P " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_NATUREZA_DESPESA " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_DATA_EMISSAO " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_DATA_VENCIMENTO " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_INVOICE " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_STATUS_TITULO " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_STATUS_TITULO_DENOMINACAO " & fTpDado(10, 50, False, 0)
            ' The only key column not present in MOV_FINANCEIRO_HEADER. It numbers the lines under
            ' one header key.
            strSQL = strSQL & "ID_LINHA " & fTpDado(10, 10, True, 0)
            strSQL = strSQL & "ID_TIPO_FORNECEDOR " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_FORNECEDOR_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_TIPO_PESSOA_COLABORADOR " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_MATRICULA_COLABORADOR " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "ID_CPF_COLABORADOR " & fTpDado(10, 11, False, 0)
            strSQL = strSQL & "ID_SITUACAO_COLABORADOR " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_SIT_COLAB_DENOMINACAO " & fTpDado(10, 30, False, 0)
            strSQL = strSQL & "ID_RAZAO_SOCIAL_FORNECEDOR " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_NATUREZA_LANCAMENTO " & fTpDado(10, 1, False, 0)
            strSQL = strSQL & "ID_CONTA_CONTABIL " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_HISTORICO_CONTABIL " & fTpDado(10, 130, False, 0)
            strSQL = strSQL & "ID_CLASSE_FINANCEIRA_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_CENTRO_CUSTO_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_CENTRO_CUSTO_DENOMINACAO " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_PATR_AFETACAO_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_MAOOBRA_CODIGO " & fTpDado(10, 2, False, 0)
            strSQL = strSQL & "ID_MAOOBRA_DENOMINACAO " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "ID_TIME_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_TIME_DENOMINACAO " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_PROJETO_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_PROJETO_DENOMINACAO " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_PROJETO_ATIVIDADE_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_PROJETO_ATIVIDADE_DENOM " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_VALOR " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_MOEDA " & fTpDado(10, 3, False, 0)
            strSQL = strSQL & "ID_APROVADOR_CODIGO " & fTpDado(10, 17, False, 0)
            strSQL = strSQL & "ID_APROVADOR_DENOMINACAO " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_APROVADOR_EMAIL " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_USR_HUMANUS_GERADOR " & fTpDado(10, 15, False, 0)
            strSQL = strSQL & "ID_USR_HUMANUS_GERADOR_DENOM " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_USR_HUMANUS_GERADOR_EMAIL " & fTpDado(10, 70, False, 0)
            strSQL = strSQL & "ID_TEXTO_ERRO " & fTpDado(10, 2000, False, 0)
            strSQL = strSQL & "ID_DATA_SYSTEM " & fTpDado(10, 10, False, 0)
            strSQL = strSQL & "Constraint PK_MOVFINDET "
            strSQL = strSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO,ID_TITULO, ID_LINHA)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(27)
            GoTo ExecutaSQL
        End If
Retorno27:

        ''31) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela PROJETO_PESSOA_ATIV
        If Not fSeJaExisteTabela("PROJETO_PESSOA_ATIV") Then
            ' The table is missing here only when step 7 did not create it, for example when its
            ' CREATE failed and the user chose to continue in TrataErro. The columns and key order
            ' match step 7.
            sLocalErr = "Criando PROJETO_PESSOA_ATIV"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA_ATIV ("
            strSQL = strSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCompetInicial " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
            strSQL = strSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "Constraint PK_PROJPESSOAATV "
            strSQL = strSQL & "Primary Key(pjpCodPessoa,pjpCodProjeto,pjpCodAtividade,pjpCompetInicial)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(28)
            GoTo ExecutaSQL
        End If
Retorno28:

        ''32) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela RATEIO_PROJETO_ATIV
        If Not fSeJaExisteTabela("RATEIO_PROJETO_ATIV") Then
            sLocalErr = "Criando RATEIO_PROJETO_ATIV"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_PROJETO_ATIV ("
            ' The key uses rtpTipoFolhaSecund (True) instead of rtpTipoFolha (False), together
            ' with rtpDtInicVigencia and rtpCodLotacao. rtpDtFimVigencia and the value columns are
            ' outside the key.
            strSQL = strSQL & "rtpCodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "rtpCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "rtpCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "rtpCodPessoa " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "rtpTipoFolha " & fTpDado(10, 4, False, 0)
            strSQL = strSQL & "rtpTipoFolhaSecund " & fTpDado(10, 4, True, 0)
            strSQL = strSQL & "rtpDataCompet " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "rtpDtInicVigencia " & fTpDado(8, 0, True, 0)
            strSQL = strSQL & "rtpDtFimVigencia " & fTpDado(8, 0, False, 0)
            strSQL = strSQL & "rtpCaracFolha " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "rtpCodigoRubrica " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "rtpValorReferencia " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "rtpValorMonetario " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "rtpDataPagto " & fTpDado(8, 0, False, 0)
            strSQL = strSQL & "rtpCodLotacao " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "Constraint PK_RATPRJATIV "
            strSQL = strSQL & "Primary Key(rtpCodEmpresa,rtpCodProjeto,rtpCodAtividade,rtpCodPessoa,rtpDataCompet,rtpTipoFolhaSecund,rtpDtInicVigencia,rtpCaracFolha,rtpCodigoRubrica,rtpCodLotacao)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(29)
            GoTo ExecutaSQL
        End If
Retorno29:

        ''33) TIPO DE ALTERAÇÃO: Inclusão de Tabela
        ''    DESCRIÇÃO DA ALTERAÇÃO: criação de tabela PROJETO_PESSOA_ATIV_LOTAC para armazenar as informações geradas pela tabela da importação dos dados (CSV ou TXT)
        If Not fSeJaExisteTabela("PROJETO_PESSOA_ATIV_LOTAC") Then
            sLocalErr = "Criando PROJETO_PESSOA_ATIV_LOTAC"
            ' ==============================================================================
            strSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA_ATIV_LOTAC ("
            ' Extends the PROJETO_PESSOA_ATIV key with pjpCodEmpresa, pjpNroFilial and
            ' pjpCodLotacao, placed before pjpCompetInicial. The non-key columns are the same as
            ' in that table.
            strSQL = strSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCodAtividade " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCodEmpresa " & fTpDado(10, 3, True, 0)
            strSQL = strSQL & "pjpNroFilial " & fTpDado(3, 0, True, 0)
            strSQL = strSQL & "pjpCodLotacao " & fTpDado(10, 17, True, 0)
            strSQL = strSQL & "pjpCompetInicial " & fTpDado(4, 0, True, 0)
            strSQL = strSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
            strSQL = strSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
            strSQL = strSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
            strSQL = strSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
            strSQL = strSQL & "Constraint PK_PROJPESSATVLT "
            strSQL = strSQL & "Primary Key(pjpCodPessoa,pjpCodProjeto,pjpCodAtividade,pjpCodEmpresa, pjpNroFilial, pjpCodLotacao, pjpCompetInicial)"
            If mClasseBD = 1 Then
                strSQL = strSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                strSQL = strSQL & ") TABLESPACE " & gsTSDADOS
            Else
                strSQL = strSQL & ")"
            End If

            GoSubStack.Push(30)
            GoTo ExecutaSQL
        End If
Retorno30:

        ''34) TIPO DE ALTERAÇÃO: Alteração e inclusão de campos em tabela existente
        ''    DESCRIÇÃO DA ALTERAÇÃO: alteração do campo ID_EMP_COD_FIN_CONTABIL e inclusão dos campos ID_ANEXO_SIM_NAO_DOC, ID_SQPROCESSO e ID_SQREGISTRO na tabela MOV_FINANCEIRO_HEADER
        If fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
            ' The presence of ID_ANEXO_SIM_NAO_DOC gates both statements of this step. The resize
            ' below and the three-column addition at Retorno31 run together or not at all, so a
            ' re-run repeats neither.
            If Not fSeJaExisteColuna("MOV_FINANCEIRO_HEADER", "ID_ANEXO_SIM_NAO_DOC") Then
                sLocalErr = "Alterando MOV_FINANCEIRO_HEADER"
                ' Uses sAlt instead of sInc because this changes an existing column rather than
                ' adding one. It widens ID_EMP_COD_FIN_CONTABIL from the 3 characters used at
                ' creation to 4.
                strSQL = "ALTER TABLE MOV_FINANCEIRO_HEADER" & sAlt & sAP
                strSQL = strSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 4, False, 2)
                strSQL = strSQL & sFP

                GoSubStack.Push(31)
                GoTo ExecutaSQL
            End If
        End If
        ' Reached when the table is missing or already has the new column. It jumps over
        ' Retorno31, so the addition can only run after the resize, through the pop of label 31.
        GoTo Retorno32

' Entered only from ExecutaSQL after the resize ran or was skipped in TrataErro. sLocalErr still
' names MOV_FINANCEIRO_HEADER from the step above.
Retorno31:
        ' Adds three columns in one statement, with 3 on the first two and 4 on the last. If it
        ' fails and the user continues, a later run still finds ID_ANEXO_SIM_NAO_DOC missing and
        ' repeats both statements, including the resize.
        strSQL = "ALTER TABLE MOV_FINANCEIRO_HEADER" & sInc & sAP
        strSQL = strSQL & "ID_ANEXO_SIM_NAO_DOC " & fTpDado(10, 1, False, 3)
        strSQL = strSQL & "ID_SQPROCESSO " & fTpDado(10, 9, False, 3)
        strSQL = strSQL & "ID_SQREGISTRO " & fTpDado(10, 9, False, 4)
        strSQL = strSQL & sFP

        ' Returns to Retorno32, the same label reached by the jump that skips this step.
        GoSubStack.Push(32)
        GoTo ExecutaSQL

Retorno32:
        ' There is no column check here. Whenever MOV_FINANCEIRO_DETALHE exists, the resize is
        ' sent on every run and counts one progress share. When the table is missing, control
        ' simply falls through to Retorno33.
        If fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
            ''35) TIPO DE ALTERAÇÃO: Alteração de campo em tabela existente
            ''    DESCRIÇÃO DA ALTERAÇÃO: alteração do campo ID_EMP_COD_FIN_CONTABIL na tabela MOV_FINANCEIRO_DETALHE
            sLocalErr = "Alterando MOV_FINANCEIRO_DETALHE"
            ' The same sAlt form and the same 4-character size as the header's resize, so the two
            ' tables keep matching widths for ID_EMP_COD_FIN_CONTABIL.
            strSQL = "ALTER TABLE MOV_FINANCEIRO_DETALHE" & sAlt & sAP
            strSQL = strSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 4, False, 2)
            strSQL = strSQL & sFP

            GoSubStack.Push(33)
            GoTo ExecutaSQL
        End If

Retorno33:
        ' IdAnexoSimNaoDoc is added only when FIN_ESPECIE_PAGTO exists. That table is created at
        ' step 24 of this same function, so on a fresh run both happen in one call.
        If fSeJaExisteTabela("FIN_ESPECIE_PAGTO") Then
            ''36) TIPO DE ALTERAÇÃO: Inclusão de campo em tabela existente
            ''    DESCRIÇÃO DA ALTERAÇÃO: inclusão do campo IdAnexoSimNaoDoc na tabela FIN_ESPECIE_PAGTO
            If Not fSeJaExisteColuna("FIN_ESPECIE_PAGTO", "IdAnexoSimNaoDoc") Then
                ''=====================================================================================
                sLocalErr = "Alterando FIN_ESPECIE_PAGTO"
                strSQL = "ALTER TABLE FIN_ESPECIE_PAGTO" & sInc & sAP
                ''=====================================================================================
                strSQL = strSQL & "IdAnexoSimNaoDoc " & fTpDado(3, 0, False, 2)
                strSQL = strSQL & sFP

                GoSubStack.Push(34)
                GoTo ExecutaSQL
            End If
        End If

Retorno34:
        ' Set to 100 directly because the per-statement shares only add up to 100 when all 34
        ' statements ran. With 20 executed, for example, the bar stood at 20 × 100/34 ≈ 58.8
        ' before this call.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty return also follows any errors the user chose to skip in TrataErro. It means
        ' the end was reached, not that every statement succeeded.
        fSvcPack503 = ""

Saida:
        ' Shared exit for a completed run and for the No answer in TrataErro. It ends the progress
        ' window before leaving.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Joins Err.Number, Err.Description, the current step label and the last built statement
        ' with line breaks, so the user can see which table and which SQL failed.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sLocalErr & vbCrLf & strSQL
        ' The question is appended directly after the message. Yes keeps the update going and No
        ' stops it.
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues at the statement after the one that failed. When Execute fails
            ' inside ExecutaSQL, this still runs the follow-up, counts the step on the progress
            ' bar and pops the stack, so the update moves on to the next step.
            Resume Next
        End If
        ' On No, the full message becomes the return value, which a caller can tell apart from the
        ' empty string of a completed run.
        fSvcPack503 = sMsg
        ' Leaves the error state and ends the progress window through the normal Saida path.
        Resume Saida

' Shared executor, reached by the GoTo that follows each push. It never returns on its own: it
' jumps to whichever label number is on top of GoSubStack.
ExecutaSQL:
        ' The statement goes to AtualizaPostgres first and is then run by mHdlADO.Execute. An
        ' error in either one is handled by TrataErro.
        AtualizaPostgres(strSQL)
        mHdlADO.Execute(strSQL)
        ' Only when mClasseBD is 0: after a CREATE, the new table's name is taken from strSQL and
        ' passed on. ALTER statements do not contain the CREATE prefix, so InStr returns 0 for
        ' them and they skip this part.
        If mClasseBD = 0 Then
            lPos1 = InStr(strSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPos1 <> 0 Then
                ' lPos2 is the first "(" in the statement, which marks the end of the table name.
                lPos2 = InStr(strSQL, "(")
                ' Takes characters from just after the prefix up to just before the "(". With a
                ' 20-character prefix at position 1 and the "(" at 35, Mid starts at 21 and takes
                ' 35 − 1 − 20 = 14 characters, positions 21 to 34. Trim then removes the spaces
                ' around the name.
                sTabela = Trim(Mid(strSQL, lPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - lPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Called after Execute, including when Execute failed and the user chose to
                ' continue.
                sSetPermiteStrNula(sTabela)
            End If
        End If
        ' Counted only when a statement reaches this point, so skipped steps leave gaps. After 10
        ' executed statements the bar shows 10 × 100/34 ≈ 29.4.
        iPasso = iPasso + 1
        ' The caption is the step's sLocalErr, shown after the statement has run. lPos1 only
        ' absorbs the return value here.
        lPos1 = oProg.CR_SetProgresso(sLocalErr, iPasso * dPercent)
        ' Lets the progress window repaint between statements.
        VB6Methods.DoEvents6()
        ' An empty stack means ExecutaSQL was entered without a push. Raising error 3 sends that
        ' case to TrataErro instead of letting Pop throw.
        If GoSubStack.Count = 0 Then Err.Raise(3)
        ' Maps each pushed number back to its label. A new step needs a Case here as well as its
        ' push number and its label, and the 34 in dPercent has to be raised to the new count of
        ' statements.
        Select Case GoSubStack.Pop()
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
            Case 29 : GoTo Retorno29
            Case 30 : GoTo Retorno30
            Case 31 : GoTo Retorno31
            Case 32 : GoTo Retorno32
            Case 33 : GoTo Retorno33
            Case 34 : GoTo Retorno34
        End Select

    End Function

End Module
