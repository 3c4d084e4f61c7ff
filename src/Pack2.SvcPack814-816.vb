' Three schema-update routines, for service packs 814, 815 and 816, each bring the database to a
' set structure and return an empty string on success or a message for the caller. Each runs a
' chain of checks against the catalog. When a check finds work, it builds one statement in lsSQL,
' pushes the number of the step to continue at onto hStak, and jumps to the function's Exec_SQL
' block. That block executes the statement, advances the oProg bar and pops the number to jump
' back, which emulates GoSub/Return. Each pack ends by deleting and reinserting its row in
' SIS_CONTROLE_SERVICO, and mClasseBD selects the Oracle tablespace clauses (1) or the PostgreSQL
' post-create call (0).
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Applies pack 814. It creates HIST_MULT_AMB_TRAB, drops SAU_LOT_CARGO_RISCO_EQUIP_PESS when
    ''' it holds no rows, recreates that table when absent, and adds two columns to it if they are
    ''' missing. It returns "" when done, the error text if the user stops after a failure, or the
    ''' tablespace message.
    ''' </summary>
    Function fSvcPack814() As String

        Dim vPercentual As Double

        Dim lsSQL As String
        Dim vPasso As String
        Dim rsADODB As ADODB.Recordset

        ' Return stack for the GoSub emulation. Each step pushes the code of the label to continue
        ' at before jumping to Exec_SQL, and L_SWITCH_Passos_814 pops it, so each push is matched
        ' by one pop.
        Dim hStak As System.Collections.Generic.Stack(Of Integer) = New System.Collections.Generic.Stack(Of Integer) '29/11/2016 - Migração para Framework 4

        ' Any runtime error goes to L_fSvcPack814_Erro, where the user either continues after the
        ' failing statement or aborts with the error text as the result.
        On Error GoTo L_fSvcPack814_Erro

        Dim lsTexto As String = ""

        Dim lsTabela As String = ""
        Dim liInStr As Short
        Dim liInstr2 As Short
        Dim liContador As Short

        Dim lsAlt As String = ""
        Dim lsInc As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""


        lsSQL = ""
        vPasso = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #814"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        liContador = 0

        'Setando Progresso
        vPercentual = 100 / 7
        ' vPercentual is 100 divided by the seven statements this pack can execute at most:
        ' create, drop, create, two alters, delete and insert. After all seven, liContador *
        ' vPercentual reaches 100, and this first call shows one share of about 14.29.
        oProg.CR_SetProgresso("Verificação", vPercentual * 1)
        VB6Methods.DoEvents6()

        ' Oracle needs both tablespace names for the CREATE clauses below. If either is empty,
        ' SPTablespace is shown modally, and if gfTSStatus is still False the pack ends before
        ' touching the database.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vPasso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Fills lsInc, lsAP and lsFP, the fragments the ALTER TABLE steps place around the column
        ' definition; lsAlt is filled too but not read here.
        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        If Not fSeJaExisteTabela("HIST_MULT_AMB_TRAB") Then

            vPasso = "Criando HIST_MULT_AMB_TRAB"

            ' Column definitions are appended with nothing between them, so the separator has to
            ' come from the fTpDado result; the third argument is True for each primary-key
            ' column.
            lsSQL = "CREATE " & mTableComplemento & " TABLE HIST_MULT_AMB_TRAB ("

            lsSQL = lsSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            lsSQL = lsSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "HistDtInicio " & fTpDado(8, 0, True, 0)
            lsSQL = lsSQL & "HistDtFim " & fTpDado(8, 0, False, 0)
            lsSQL = lsSQL & "CodLotacao " & fTpDado(10, 30, False, 0)
            lsSQL = lsSQL & "CodCargo " & fTpDado(10, 30, False, 0)
            lsSQL = lsSQL & "CodGPS " & fTpDado(3, 0, False, 0)

            lsSQL = lsSQL & "Constraint PK_HISTMAT "
            lsSQL = lsSQL & "Primary Key(CodEmpresa, NroFilial, CodAmbiente, CodPessoa, HistDtInicio)"

            ' On Oracle the primary key index and the table go into the tablespaces chosen above;
            ' other classes just close the column list.
            If mClasseBD = 1 Then 'Oracle
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Code 1 returns to L_fSvcPack814_001 after the CREATE runs; when the table already
            ' exists, control falls through to that label directly.
            hStak.Push(1)
            GoTo Fim_SWITCH_Passos_814
        End If

L_fSvcPack814_001:
        lsSQL = "SELECT * FROM SAU_LOT_CARGO_RISCO_EQUIP_PESS"

        ' The table is dropped only when it exists and the SELECT is at EOF at once. A table with
        ' rows is kept, and since it then exists, step 002 leaves it alone.
        If fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_EQUIP_PESS") Then
            rsADODB = mHdlADO.Execute(lsSQL, , 0)

            If rsADODB.EOF Then
                rsADODB.Close()

                lsSQL = "DROP TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS"

                ' After the DROP, code 2 resumes at step 002, which now finds the table missing
                ' and recreates it with the current layout.
                hStak.Push(2)

                GoTo Fim_SWITCH_Passos_814
            End If
            rsADODB.Close()
        End If

L_fSvcPack814_002:
        ' Creates the table on a database that lacks it or right after the empty copy was dropped;
        ' the primary key spans nine columns.
        If Not fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_EQUIP_PESS") Then
            vPasso = "Criando SAU_LOT_CARGO_RISCO_EQUIP_PESS"

            lsSQL = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS ("

            lsSQL = lsSQL & "sreCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "sreNroFilial " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "sreCodLotacao " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "sreCodCargo " & fTpDado(10, 8, True, 0)
            lsSQL = lsSQL & "sreCodGrupoRisco " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "sreCodRisco " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "sreDataRegistro " & fTpDado(8, 0, True, 0)
            lsSQL = lsSQL & "sreCodPessoa " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "sreCodEquipamento " & fTpDado(10, 10, True, 0)
            lsSQL = lsSQL & "sreNroCaEpi " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "sreESReqEPIMedProtecao " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "sreESReqEPICodFuncionamento " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "sreESReqEPIPrazoValidade " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "sreESReqEPIPeriodoTroca " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "sreESReqEPIHigienizacao " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "sreESEficaciaEpiEpc " & fTpDado(3, 0, False, 0)

            lsSQL = lsSQL & "Constraint PK_SLCRSEXPESS "
            lsSQL = lsSQL & "Primary Key(sreCodEmpresa, sreNroFilial, sreCodLotacao, sreCodCargo, sreCodGrupoRisco,sreCodRisco,sreDataRegistro,sreCodPessoa,sreCodEquipamento)"

            If mClasseBD = 1 Then 'Oracle
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            hStak.Push(3)
            GoTo Fim_SWITCH_Passos_814
        End If

L_fSvcPack814_003:
        ' Steps 003 and 004 each add one column only if the catalog lacks it. The last fTpDado
        ' argument is 4 here, against 0 in the CREATE statements.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP_PESS", "sreESReqEPIManutencao") Then
            vPasso = "Alterando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
            lsSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS" & lsInc & lsAP
            lsSQL = lsSQL & "sreESReqEPIManutencao " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP

            hStak.Push(4)
            GoTo Fim_SWITCH_Passos_814
        End If

L_fSvcPack814_004:
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP_PESS", "sreESReqEPIUsoIninterrupto") Then
            vPasso = "Alterando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
            lsSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS" & lsInc & lsAP
            lsSQL = lsSQL & "sreESReqEPIUsoIninterrupto " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP

            hStak.Push(5)
            GoTo Fim_SWITCH_Passos_814
        End If

L_fSvcPack814_Apaga:
        ' Deleting before inserting keeps one control row for version '7770' and service 814, even
        ' when the pack is run again.
        lsSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 814"
        hStak.Push(6)
        GoTo Fim_SWITCH_Passos_814


L_fSvcPack814_Insert:
        ' The INSERT names no columns, so its values must follow the table's column order: '7770',
        ' 814, then today's date formatted as dd/mm/yyyy and passed with mClasseBD to
        ' CR_fFormatDataEdit.
        lsSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        lsSQL = lsSQL & " VALUES "
        lsSQL = lsSQL & "("
        lsSQL = lsSQL & "'7770'"
        lsSQL = lsSQL & ",814"
        lsSQL = lsSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        lsSQL = lsSQL & ")"
        ' Code 7 sends control to L_fSvcPack814_Fim once the insert has run, which is the normal
        ' completion path.
        hStak.Push(7)

Fim_SWITCH_Passos_814:

        ' Labels are scoped to their procedure, so this Exec_SQL belongs to fSvcPack814 alone.
        GoTo Exec_SQL

L_fSvcPack814_Fim:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Reaching here means every step either ran or was skipped, and the empty string reports
        ' success.
        fSvcPack814 = ""

Fim_fSvcPack814:
        oProg.CR_Termina()
        Exit Function

L_fSvcPack814_Erro:
        lsTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                            "Processo: " & vPasso & vbCrLf & _
                            lsSQL

        ' Yes resumes at the statement after the one that failed. A failed mHdlADO.Execute
        ' therefore still advances progress and pops the pending code. No returns a message
        ' holding the error number, description, the step in vPasso and the SQL.
        If VB6Methods.MsgBox6(lsTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Continua o processo.
            Resume Next
        Else
            'Mostra o erro.
            fSvcPack814 = lsTexto
            ' Resuming at Fim_fSvcPack814 closes the progress window before the function exits.
            Resume Fim_fSvcPack814
        End If

' Shared block reached by every step. It runs the statement in lsSQL and then falls into the
' dispatcher below.
Exec_SQL:

        '29/12/2014 - Se for PostegreSQL, montar de forma adequada para leitura
        'Caso NOT NULL, então trata como CHAR - Versão padrão
        AtualizaPostgres(lsSQL)

        'Executa comando SQL
        mHdlADO.Execute(lsSQL)


        '29/12/2014 - Se for PostegreSQL, setar para permite que a GPS permita campos nulos.
        If mClasseBD = 0 Then
            ' Only PostgreSQL table creations match this prefix; ALTER, DROP, DELETE and INSERT
            ' give 0.
            liInStr = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liInStr <> 0 Then
                liInstr2 = InStr(lsSQL, "(")
                ' The table name lies between the end of the prefix and the first "(". With the
                ' prefix at 1, a prefix length of 20 and "(" at 40, Mid takes 19 characters from
                ' position 21, and Trim removes the spaces around the name.
                lsTabela = Trim(Mid(lsSQL, liInStr + Len("CREATE " & mTableComplemento & " TABLE"), liInstr2 - liInStr - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lsTabela)
            End If
        End If

L_SWITCH_Passos_814:

        ' liContador counts executed statements only, so skipped steps leave the bar short of 100
        ' until L_fSvcPack814_Fim sets it.
        liContador = liContador + 1
        liInStr = oProg.CR_SetProgresso(vPasso, liContador * vPercentual)
        VB6Methods.DoEvents6()

        ' An empty stack means Exec_SQL was reached with no pending step; error 3 then goes
        ' through the handler like any other failure.
        If hStak.Count = 0 Then
            Err.Raise(3) 'Não pode ter Return sem um GOSUB
        End If

        ' Pops the code pushed by the step just executed and continues with the step after it.
        Select Case hStak.Pop
            Case 1 : GoTo L_fSvcPack814_001
            Case 2 : GoTo L_fSvcPack814_002
            Case 3 : GoTo L_fSvcPack814_003
            Case 4 : GoTo L_fSvcPack814_004
            Case 5 : GoTo L_fSvcPack814_Apaga
            Case 6 : GoTo L_fSvcPack814_Insert
            Case 7 : GoTo L_fSvcPack814_Fim
        End Select

    End Function

    ''' <summary>
    ''' Applies pack 815. It creates ESO_INTEGRA_SST with an index on idEventoTerc, creates
    ''' ESO_INTEGRA_SST_LOG, and records the service row; return values follow the same scheme as
    ''' fSvcPack814.
    ''' </summary>
    Function fSvcPack815() As String

        Dim vPercentual As Double

        Dim lsSQL As String
        Dim vPasso As String
        Dim hStak As System.Collections.Generic.Stack(Of Integer) = New System.Collections.Generic.Stack(Of Integer) '29/11/2016 - Migração para Framework 4

        On Error GoTo L_fSvcPack815_Erro

        Dim lsTexto As String = ""

        Dim lsTabela As String = ""
        Dim liInStr As Short
        Dim liInstr2 As Short
        Dim liContador As Short
        Dim lsAlt As String = ""
        Dim lsInc As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""

        lsSQL = ""
        vPasso = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #815"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        liContador = 0

        'Setando Progresso
        vPercentual = 100 / 5
        ' Five statements at most (table, index, log table, delete, insert), so each executed one
        ' adds 20 percent.
        oProg.CR_SetProgresso("Verificação", vPercentual * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vPasso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        If Not fSeJaExisteTabela("ESO_INTEGRA_SST") Then

            vPasso = "Criando ESO_INTEGRA_SST"

            lsSQL = "CREATE " & mTableComplemento & " TABLE ESO_INTEGRA_SST ("

            lsSQL = lsSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            lsSQL = lsSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "idEvento " & fTpDado(10, 50, True, 0)
            lsSQL = lsSQL & "Evento " & fTpDado(10, 6, False, 0)
            lsSQL = lsSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "procEmi " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "verProc " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "matricula " & fTpDado(10, 30, False, 0)
            lsSQL = lsSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            lsSQL = lsSQL & "idEventoTerc " & fTpDado(10, 50, False, 0)
            lsSQL = lsSQL & "nroRecibo " & fTpDado(10, 50, False, 0)

            lsSQL = lsSQL & "Constraint PK_ESOSST "
            lsSQL = lsSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, idEvento)"

            If mClasseBD = 1 Then 'Oracle
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Code 1 resumes at step 001, which creates the index right after the new table.
            hStak.Push(1)

            GoTo Fim_SWITCH_Passos_815

        Else

            ' When the table already exists, the index step is skipped, so IDX_IntSST is created
            ' only together with a new table and is never checked on its own.
            GoTo L_fSvcPack815_002

        End If

L_fSvcPack815_001:
        vPasso = "Criando Indice ID de ESO_INTEGRA_SST"

        lsSQL = "CREATE INDEX IDX_IntSST ON ESO_INTEGRA_SST(idEventoTerc)"

        ' On Oracle the index goes into the index tablespace chosen at the start.
        If mClasseBD = 1 Then 'Oracle
            lsSQL = lsSQL & " TABLESPACE " & gsTSINDEX
        End If


        ' Code 2 continues with the log table check.
        hStak.Push(2)

        GoTo Fim_SWITCH_Passos_815

L_fSvcPack815_002:
        If Not fSeJaExisteTabela("ESO_INTEGRA_SST_LOG") Then

            vPasso = "Criando ESO_INTEGRA_SST_LOG"

            lsSQL = "CREATE " & mTableComplemento & " TABLE ESO_INTEGRA_SST_LOG ("

            lsSQL = lsSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            lsSQL = lsSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' Because indexSeq is in the key, several rows may share the same first four key
            ' values.
            lsSQL = lsSQL & "indexSeq " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "textoLog " & fTpDado(10, 250, False, 0)

            lsSQL = lsSQL & "Constraint PK_ESOSSTLOG "
            lsSQL = lsSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, indexSeq)"

            If mClasseBD = 1 Then 'Oracle
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            hStak.Push(3)
            GoTo Fim_SWITCH_Passos_815

        End If

L_fSvcPack815_Apaga:
        ' Same delete-then-insert scheme as pack 814, keyed on service 815.
        lsSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 815"
        hStak.Push(4)
        GoTo Fim_SWITCH_Passos_815


L_fSvcPack815_Insert:
        lsSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        lsSQL = lsSQL & " VALUES "
        lsSQL = lsSQL & "("
        lsSQL = lsSQL & "'7770'"
        lsSQL = lsSQL & ",815"
        lsSQL = lsSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        lsSQL = lsSQL & ")"
        ' Code 5 leads to L_fSvcPack815_Fim after the insert runs.
        hStak.Push(5)

Fim_SWITCH_Passos_815:
        GoTo Exec_SQL
L_fSvcPack815_Fim:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack815 = ""

Fim_fSvcPack815:
        oProg.CR_Termina()
        Exit Function

L_fSvcPack815_Erro:
        lsTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                            "Processo: " & vPasso & vbCrLf & _
                            lsSQL

        ' Same choice as in fSvcPack814: continue after the failing statement, or return the
        ' message through Fim_fSvcPack815.
        If VB6Methods.MsgBox6(lsTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Continua o processo.
            Resume Next
        Else
            'Mostra o erro.
            fSvcPack815 = lsTexto
            Resume Fim_fSvcPack815
        End If

Exec_SQL:

        '29/12/2014 - Se for PostegreSQL, montar de forma adequada para leitura
        'Caso NOT NULL, então trata como CHAR - Versão padrão
        AtualizaPostgres(lsSQL)

        'Executa comando SQL
        mHdlADO.Execute(lsSQL)


        '29/12/2014 - Se for PostegreSQL, setar para permite que a GPS permita campos nulos.
        If mClasseBD = 0 Then
            ' Both table creations in this pack match here and reach sSetPermiteStrNula; the
            ' CREATE INDEX statement does not contain the prefix.
            liInStr = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liInStr <> 0 Then
                liInstr2 = InStr(lsSQL, "(")
                lsTabela = Trim(Mid(lsSQL, liInStr + Len("CREATE " & mTableComplemento & " TABLE"), liInstr2 - liInStr - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lsTabela)
            End If
        End If


L_SWITCH_Passos_815:

        ' The divisor of 5 matches this pack's maximum, so a full run reaches 100 on the insert.
        liContador = liContador + 1
        liInStr = oProg.CR_SetProgresso(vPasso, liContador * vPercentual)

        VB6Methods.DoEvents6()


        ' Error 3 here reaches L_fSvcPack815_Erro like any other failure.
        If hStak.Count = 0 Then
            Err.Raise(3) 'Não pode ter Return sem um GOSUB
        End If

        ' Codes 1 to 5 lead to index, log table, delete, insert and finish, in that order.
        Select Case hStak.Pop

            Case 1 : GoTo L_fSvcPack815_001
            Case 2 : GoTo L_fSvcPack815_002
            Case 3 : GoTo L_fSvcPack815_Apaga
            Case 4 : GoTo L_fSvcPack815_Insert
            Case 5 : GoTo L_fSvcPack815_Fim


        End Select
    End Function


    ''' <summary>
    ''' Applies pack 816. It adds hafESDescrSitExerc to HIST_AFASTAMENTO when the column is missing
    ''' and records the service row.
    ''' </summary>
    Function fSvcPack816() As String

        Dim vPercentual As Double

        Dim lsSQL As String
        Dim vPasso As String

        Dim hStak As System.Collections.Generic.Stack(Of Integer) = New System.Collections.Generic.Stack(Of Integer) '29/11/2016 - Migração para Framework 4

        On Error GoTo L_fSvcPack816_Erro

        Dim lsTexto As String = ""

        Dim lsTabela As String = ""
        Dim liInStr As Short
        Dim liInstr2 As Short
        Dim liContador As Short
        Dim lsAlt As String = ""
        Dim lsInc As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""

        lsSQL = ""
        vPasso = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #816"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        liContador = 0

        'Setando Progresso
        vPercentual = 100 / 3
        ' Three possible statements (the ALTER, the delete and the insert), about 33.33 percent
        ' each.
        oProg.CR_SetProgresso("Verificação", vPercentual * 1)
        VB6Methods.DoEvents6()

        ' Cancelling the Oracle tablespace prompt ends this pack too, before the column check.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vPasso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        ' When the column exists, the ALTER is skipped and control falls to L_fSvcPack816_Apaga.
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESDescrSitExerc") Then
            vPasso = "Alterando HIST_AFASTAMENTO"
            lsSQL = "ALTER TABLE HIST_AFASTAMENTO" & lsInc & lsAP
            lsSQL = lsSQL & "hafESDescrSitExerc " & fTpDado(10, 255, False, 4)
            lsSQL = lsSQL & lsFP
            hStak.Push(1)
            GoTo Fim_SWITCH_Passos_816
        End If

L_fSvcPack816_Apaga:
        ' Same delete-then-insert scheme, keyed on service 816.
        lsSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 816"
        hStak.Push(2)
        GoTo Fim_SWITCH_Passos_816


L_fSvcPack816_Insert:
        lsSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        lsSQL = lsSQL & " VALUES "
        lsSQL = lsSQL & "("
        lsSQL = lsSQL & "'7770'"
        lsSQL = lsSQL & ",816"
        lsSQL = lsSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        lsSQL = lsSQL & ")"
        ' Code 3 leads to L_fSvcPack816_Fim after the insert.
        hStak.Push(3)

Fim_SWITCH_Passos_816:
        GoTo Exec_SQL
L_fSvcPack816_Fim:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack816 = ""

Fim_fSvcPack816:
        oProg.CR_Termina()
        Exit Function

L_fSvcPack816_Erro:
        lsTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                            "Processo: " & vPasso & vbCrLf & _
                            lsSQL

        ' Same choice as the other packs: continue after the failure, or return the message
        ' through Fim_fSvcPack816.
        If VB6Methods.MsgBox6(lsTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Continua o processo.
            Resume Next
        Else
            'Mostra o erro.
            fSvcPack816 = lsTexto
            Resume Fim_fSvcPack816
        End If


Exec_SQL:

        '29/12/2014 - Se for PostegreSQL, montar de forma adequada para leitura
        'Caso NOT NULL, então trata como CHAR - Versão padrão
        AtualizaPostgres(lsSQL)

        'Executa comando SQL
        mHdlADO.Execute(lsSQL)


        '29/12/2014 - Se for PostegreSQL, setar para permite que a GPS permita campos nulos.
        If mClasseBD = 0 Then
            liInStr = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liInStr <> 0 Then
                liInstr2 = InStr(lsSQL, "(")
                lsTabela = Trim(Mid(lsSQL, liInStr + Len("CREATE " & mTableComplemento & " TABLE"), liInstr2 - liInStr - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lsTabela)
            End If
        End If


L_SWITCH_Passos_816:

        ' With the ALTER skipped, only two statements pass here, so the bar stops near 66.67 until
        ' L_fSvcPack816_Fim sets 100.
        liContador = liContador + 1
        liInStr = oProg.CR_SetProgresso(vPasso, liContador * vPercentual)

        VB6Methods.DoEvents6()


        ' Error 3 here reaches L_fSvcPack816_Erro like any other failure.
        If hStak.Count = 0 Then
            Err.Raise(3) 'Não pode ter Return sem um GOSUB
        End If

        ' Codes 1 to 3 lead to delete, insert and finish, in that order.
        Select Case hStak.Pop
            Case 1 : GoTo L_fSvcPack816_Apaga
            Case 2 : GoTo L_fSvcPack816_Insert
            Case 3 : GoTo L_fSvcPack816_Fim
        End Select
    End Function

End Module
