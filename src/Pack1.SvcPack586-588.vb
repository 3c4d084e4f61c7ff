' Each of three schema update steps, numbered 586 to 588, brings the database forward by building
' DDL or DML text and running it through one execution block kept inside the same function. A step
' first sets up the progress window and asks for tablespaces when mClasseBD is 1 and none are
' known. It then tests whether a table or column already exists and builds SQL only for what is
' missing. Before jumping to the execution block it pushes a step number on tStack; the block runs
' the text, advances progress and pops that number to choose where to continue, so the stack acts
' as a return address. The function returns an empty string on success, or the error text when the
' user stops after a failure.
Imports ADODB
Imports VBLibrary.VB6Methods

Partial Module Pack1
    ' fTpDado type codes: 3 small integer, 4 long integer, 8 date, 10 VARCHAR(pTam).
    Private Const taShort As Short = 3
    Private Const taLong As Short = 4
    Private Const taDate As Short = 8
    Private Const taTexto As Short = 10

    ''' <summary>
    ''' Makes sure CST_VINCTRANSF has a CodLotacaoOrigem column by dropping the table if it exists
    ''' without that column and creating it again with the full column set. When the column is
    ''' already there it returns "" without running anything. Rows of the dropped table are not
    ''' copied into the new one by this code.
    ''' </summary>
    Public Function fSvcPack586() As String
        'Adição da coluna CODLOTACAOORIGEM
        Dim tStack As Stack(Of Integer) = New Stack(Of Integer) ' pilha para guardar os estados que precisam ser revisitados
        On Error GoTo Err_fSvcPack586
        Dim sSQL As String = ""
        Dim iCont As Short, iCont2 As Short
        Dim sMsg As String = ""
        Dim sResp As String = ""
        Dim sNomeTabela As String = ""
        Dim iItemCont As Short
        Dim iTotal As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""
        Dim sAP As String = ""


        ' CR_Termina closes this window on every way out: through fim after success or a stop, and
        ' on the tablespace exit.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 586"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' iTotal is the percentage per executed statement: 100 / 2 = 50. "Verificação" shows 50,
        ' then the drop and the create show 50 and 100; if only the create runs, the bar ends at
        ' 50.
        iTotal = 100 / 2
        iItemCont = 0
        oProg.CR_SetProgresso("Verificação", iTotal * 1)
        DoEvents6()

        'Controle de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Reached only when mClasseBD is 1 and either tablespace name is blank. A false
            ' gfTSStatus after the dialog ends the step before any SQL, because the CREATE built
            ' below for this database class needs both names.
            sMsg = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Alteração
        If Not fSeJaExisteColuna("CST_VINCTRANSF", "CodLotacaoOrigem") Then
            ' Column missing but table present: the DROP runs with state 1, whose pop jumps to
            ' proximo1 to create the table. Column missing and no table: control falls straight
            ' into proximo1. Column present: nothing runs.
            If fSeJaExisteTabela("CST_VINCTRANSF") Then
                'Remoção
                sMsg = "Removendo CST_VINCTRANSF"
                sSQL = "DROP TABLE CST_VINCTRANSF"
                tStack.Push(1)
                GoTo executa
            End If
        Else
            GoTo final
        End If

proximo1:
        'Criação
        sMsg = "Criando CST_VINCTRANSF"
        ' Fragments are joined with no separator of their own, so the text relies on each fTpDado
        ' result to end its column definition. In this module True is passed exactly on the
        ' primary key columns.
        sSQL = "CREATE " & mTableComplemento & " TABLE CST_VINCTRANSF "
        sSQL = sSQL & "("
        sSQL = sSQL & "CodEmpresaOrigem " & fTpDado(taTexto, 3, True)
        sSQL = sSQL & "NroFilialOrigem " & fTpDado(taShort, 0, True)
        sSQL = sSQL & "CodLotacaoOrigem " & fTpDado(taTexto, 17, True)
        sSQL = sSQL & "CodEmpresaDestino " & fTpDado(taTexto, 3, True)
        sSQL = sSQL & "NroFilialDestino " & fTpDado(taShort, 0, True)
        sSQL = sSQL & "CodLotacaoDestino " & fTpDado(taTexto, 17, True)
        sSQL = sSQL & "TransfHabilitada " & fTpDado(taShort, 0, False)

        sSQL = sSQL & "CONSTRAINT PK_VINCTRANSF "
        sSQL = sSQL & "PRIMARY KEY(CodEmpresaOrigem, NroFilialOrigem, CodLotacaoOrigem, CodEmpresaDestino, NroFilialDestino, CodLotacaoDestino) "
        ' With mClasseBD 1 the key index and the table go into the tablespaces gathered above; the
        ' column list is closed before the TABLESPACE clause.
        If mClasseBD = 1 Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' State 2 makes the execution block jump to final after the CREATE.
        tStack.Push(2)
executa:
        ' Proximo sits after the error handler and is reached only by this GoTo.
        GoTo Proximo

final:
        fSvcPack586 = ""
fim:
        oProg.CR_Termina()
        Exit Function


Err_fSvcPack586:
        ' Joins the error number, its description, the step text in sMsg and the SQL being run.
        sResp = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sMsg & vbCrLf & sSQL
        'gi511ini usado para permitir atualização da última tabela decclusa 
        If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues after the failed statement. If that was Execute, the block
            ' still updates progress and pops the state, so the update moves on to the next step.
            Resume Next
        End If
        fSvcPack586 = sResp
        ' Stopping returns the error text and leaves through fim, so the progress window is still
        ' closed.
        Resume fim
        'gi511fim usado para permitir atualização da última tabela decclusa 
Proximo:

        ' An error here or in Execute goes to the handler with sSQL still holding the text for its
        ' message.
        AtualizaPostgres(sSQL)


        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            ' Only CREATE statements reach sSetPermiteStrNula. The start in Mid is taken from the
            ' length of the "CREATE " & mTableComplemento & " TABLE" prefix, so the name passed on
            ' follows that prefix.
            iCont = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iCont Then
                iCont2 = InStr(sSQL, "(")
                ' Example: with a 20-character prefix found at 1 and "(" at 37, Mid(sSQL, 21, 16)
                ' gives " CST_VINCTRANSF " and Trim leaves CST_VINCTRANSF.
                sNomeTabela = Trim(Mid(sSQL, iCont + Len("CREATE " & mTableComplemento & " TABLE"), iCont2 - iCont - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If


        'gi511ini usado para permitir atualização da última tabela decclusa 
        iItemCont = iItemCont + 1
        ' Progress counts statements actually executed, not steps checked, so skipped steps leave
        ' the bar short of 100.
        iCont = oProg.CR_SetProgresso(sMsg, iItemCont * iTotal)
        DoEvents6()
        'gi511fim usado para permitir atualização da última tabela decclusa 

        If tStack.Count = 0 Then Err.Raise(3)

        ' The popped number names the step that pushed it: 1 resumes at the create, 2 ends. An
        ' empty stack raises error 3 first, which the handler reports like any other failure.
        Select Case tStack.Pop
            Case 1
                GoTo proximo1
            Case 2
                GoTo final
        End Select

    End Function


    ''' <summary>
    ''' Adds fihUltSituacao and fihProcMeioMagto to FICHAFINANC_HEADER in one ALTER, then sets
    ''' fihProcMeioMagto to 0 on every row. Nothing runs when fihUltSituacao already exists, so that
    ''' one column guards both statements.
    ''' </summary>
    Public Function fSvcPack587() As String
        'novo campo FICHAFINANC_HEADER
        Dim tStack As Stack(Of Integer) = New Stack(Of Integer) ' pilha para guardar os estados que precisam ser revisitados
        On Error GoTo Err_fSvcPack587
        Dim sSQL As String = ""
        Dim iCont As Short, iCont2 As Short
        Dim sMsg As String = ""
        Dim sResp As String = ""
        Dim sNomeTabela As String = ""
        Dim iItemCont As Short
        Dim iTotal As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""
        Dim sAP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 587"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two possible statements at 50 each: the ALTER leaves the bar at 50 and the UPDATE brings
        ' it to 100.
        iTotal = 100 / 2
        iItemCont = 0
        oProg.CR_SetProgresso("Verificação", iTotal * 1)
        DoEvents6()

        'Controle de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sMsg = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Alteração
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihUltSituacao") Then
            sMsg = "Alterando FICHAFINANC_HEADER"
            ' sInc, sAP and sFP come from InicializaVariaveis and frame the column
            ' list in the form the current database expects. Every ALTER in this module uses all
            ' three.
            sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            'gi 511 msg 522
            sSQL = sSQL & "fihUltSituacao " & fTpDado(taTexto, 2)
            'gi 511 msg 523
            sSQL = sSQL & "fihProcMeioMagto " & fTpDado(taShort, 0, False, 2)
            ' sFP is appended only after the last column, so any new column must be added before
            ' this line.
            sSQL = sSQL & sFP
            ' State 1 brings the execution block back to proximo1 for the UPDATE, which needs the
            ' column the ALTER has just added.
            tStack.Push(1)
            GoTo executa
        Else
            GoTo final
        End If
proximo1:
        ' sMsg is left unchanged, so progress and any error message for the UPDATE still name the
        ' ALTER step. State 2 then leads to final.
        sSQL = "UPDATE FICHAFINANC_HEADER SET fihProcMeioMagto = 0"
        tStack.Push(2)
executa:
        GoTo Proximo
final:

        fSvcPack587 = ""
fim:
        oProg.CR_Termina()
        Exit Function


Err_fSvcPack587:
        ' If the ALTER fails and the user continues, the UPDATE is still attempted.
        sResp = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sMsg & vbCrLf & sSQL
        'gi511ini usado para permitir atualização da última tabela decclusa 
        If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack587 = sResp
        Resume fim
        'gi511fim usado para permitir atualização da última tabela decclusa 


Proximo:

        AtualizaPostgres(sSQL)


        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            ' Only ALTER and UPDATE texts arrive here in this function, so InStr returns 0 and
            ' sSetPermiteStrNula is not called.
            iCont = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iCont Then
                iCont2 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iCont + Len("CREATE " & mTableComplemento & " TABLE"), iCont2 - iCont - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If


        'gi511ini usado para permitir atualização da última tabela decclusa 
        iItemCont = iItemCont + 1
        iCont = oProg.CR_SetProgresso(sMsg, iItemCont * iTotal)
        DoEvents6()
        'gi511fim usado para permitir atualização da última tabela decclusa 

        If tStack.Count = 0 Then Err.Raise(3)

        ' 1 resumes at the UPDATE, 2 ends.
        Select Case tStack.Pop
            Case 1
                GoTo proximo1
            Case 2
                GoTo final
        End Select

    End Function


    ''' <summary>
    ''' Creates INTFUNPONTO, INTFUNPONTO_ESP, INTFUAPONTO and INTFUAPONTO_ESP when missing, then
    ''' adds a filial column to each table that lacks one. Each of the eight steps is checked on its
    ''' own, so a rerun does only what is still absent. The _ESP tables hold IFUN_DT_ADMISSAO,
    ''' IFUA_DT_INICIO and IFUA_DT_TERMINO as dates, where their pairs use 10-character text.
    ''' </summary>
    Public Function fSvcPack588() As String
        'Tabelas INTFUNPONTO e INTFUAPONTO e coluna de filial
        Dim tStack As Stack(Of Integer) = New Stack(Of Integer) ' pilha para guardar os estados que precisam ser revisitados
        On Error GoTo Err_fSvcPack588
        Dim sSQL As String = ""
        Dim iCont As Short, iCont2 As Short
        Dim sMsg As String = ""
        Dim sResp As String = ""
        Dim sNomeTabela As String = ""
        Dim iItemCont As Short
        Dim iTotal As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""
        Dim sAP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 588"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Eight possible statements give 12.5 each. After "Verificação" at 12.5, the bar reaches
        ' 100 only if all eight run.
        iTotal = 100 / 8
        iItemCont = 0
        oProg.CR_SetProgresso("Verificação", iTotal * 1)
        DoEvents6()

        'Controle de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sMsg = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Tabela
        If Not fSeJaExisteTabela("INTFUNPONTO") Then
            'Criação
            sMsg = "Criando INTFUNPONTO"

            ' Every step below has one shape: build the text, push the step's own number, then
            ' GoTo executa. When the object exists, the If is skipped and control falls into the
            ' next label without touching the stack.
            sSQL = "CREATE " & mTableComplemento & " TABLE INTFUNPONTO "

            sSQL = sSQL & "("

            sSQL = sSQL & "IFUN_CODPESSOA " & fTpDado(taLong, 0, True)
            sSQL = sSQL & "IFUN_DT_EVENTO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUN_CD_OPERACAO " & fTpDado(taTexto, 1, True)
            sSQL = sSQL & "IFUN_CD_CRACHA " & fTpDado(taTexto, 15)
            sSQL = sSQL & "IFUN_TX_NOME " & fTpDado(taTexto, 60)
            sSQL = sSQL & "IFUN_CD_EMPRESA " & fTpDado(taTexto, 5)
            sSQL = sSQL & "IFUN_CD_ORGAO " & fTpDado(taTexto, 20)
            sSQL = sSQL & "IFUN_DT_ADMISSAO " & fTpDado(taTexto, 10)
            sSQL = sSQL & "IFUN_CD_REGRA " & fTpDado(taTexto, 2)
            sSQL = sSQL & "IFUN_VL_CHCDIA " & fTpDado(taLong, 0)
            sSQL = sSQL & "IFUN_VL_CHCMES " & fTpDado(taLong, 0)
            sSQL = sSQL & "IFUN_CD_HORARIO " & fTpDado(taTexto, 4)
            sSQL = sSQL & "IFUN_TP_PAGAMENTO " & fTpDado(taTexto, 2)
            sSQL = sSQL & "IFUN_FUNATIVO " & fTpDado(taTexto, 1)
            sSQL = sSQL & "IFUN_PIS " & fTpDado(taTexto, 12)
            sSQL = sSQL & "IFUN_PORTARIA " & fTpDado(taTexto, 1)

            sSQL = sSQL & "CONSTRAINT PK_INTFUNPONTO "
            ' One row per person and IFUN_CD_OPERACAO value.
            sSQL = sSQL & "PRIMARY KEY(IFUN_CODPESSOA, IFUN_CD_OPERACAO) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            tStack.Push(1)
            GoTo executa
        End If
proximo1:

        'Tabela
        If Not fSeJaExisteTabela("INTFUNPONTO_ESP") Then
            'Criação
            sMsg = "Criando INTFUNPONTO_ESP"

            sSQL = "CREATE " & mTableComplemento & " TABLE INTFUNPONTO_ESP "

            sSQL = sSQL & "("

            sSQL = sSQL & "IFUN_CODPESSOA " & fTpDado(taLong, 0, True)
            sSQL = sSQL & "IFUN_DT_EVENTO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUN_CD_OPERACAO " & fTpDado(taTexto, 1, True)
            sSQL = sSQL & "IFUN_CD_CRACHA " & fTpDado(taTexto, 15)
            sSQL = sSQL & "IFUN_TX_NOME " & fTpDado(taTexto, 60)
            sSQL = sSQL & "IFUN_CD_EMPRESA " & fTpDado(taTexto, 5)
            sSQL = sSQL & "IFUN_CD_ORGAO " & fTpDado(taTexto, 20)
            sSQL = sSQL & "IFUN_DT_ADMISSAO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUN_CD_REGRA " & fTpDado(taTexto, 2)
            sSQL = sSQL & "IFUN_VL_CHCDIA " & fTpDado(taLong, 0)
            sSQL = sSQL & "IFUN_VL_CHCMES " & fTpDado(taLong, 0)
            sSQL = sSQL & "IFUN_CD_HORARIO " & fTpDado(taTexto, 4)
            sSQL = sSQL & "IFUN_TP_PAGAMENTO " & fTpDado(taTexto, 2)
            sSQL = sSQL & "IFUN_FUNATIVO " & fTpDado(taTexto, 1)
            sSQL = sSQL & "IFUN_PIS " & fTpDado(taTexto, 12)
            sSQL = sSQL & "IFUN_PORTARIA " & fTpDado(taTexto, 1)

            sSQL = sSQL & "CONSTRAINT PK_INTFUNPTOESP "
            sSQL = sSQL & "PRIMARY KEY(IFUN_CODPESSOA, IFUN_CD_OPERACAO) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            tStack.Push(2)
            GoTo executa
        End If
proximo2:


        'Tabela
        If Not fSeJaExisteTabela("INTFUAPONTO") Then
            'Criação
            sMsg = "Criando INTFUAPONTO"

            sSQL = "CREATE " & mTableComplemento & " TABLE INTFUAPONTO "

            sSQL = sSQL & "("

            sSQL = sSQL & "IFUA_CODPESSOA " & fTpDado(taLong, 0, True)
            sSQL = sSQL & "IFUA_DT_EVENTO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUA_CD_OPERACAO " & fTpDado(taTexto, 1, True)
            sSQL = sSQL & "IFUA_CD_CRACHA " & fTpDado(taTexto, 15)
            sSQL = sSQL & "IFUA_DT_INICIO " & fTpDado(taTexto, 10, True)
            sSQL = sSQL & "IFUA_DT_TERMINO " & fTpDado(taTexto, 10)
            sSQL = sSQL & "IFUA_CD_MOTIVO " & fTpDado(taTexto, 3, True)

            sSQL = sSQL & "CONSTRAINT PK_INTFUAPONTO "
            ' Four-column key, so one person and operation can hold several rows that differ by
            ' start and motive.
            sSQL = sSQL & "PRIMARY KEY(IFUA_CODPESSOA, IFUA_CD_OPERACAO, IFUA_DT_INICIO, IFUA_CD_MOTIVO) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            tStack.Push(3)
            GoTo executa
        End If
proximo3:

        'Tabela
        If Not fSeJaExisteTabela("INTFUAPONTO_ESP") Then
            'Criação
            sMsg = "Criando INTFUAPONTO_ESP"

            sSQL = "CREATE " & mTableComplemento & " TABLE INTFUAPONTO_ESP "

            sSQL = sSQL & "("

            sSQL = sSQL & "IFUA_CODPESSOA " & fTpDado(taLong, 0, True)
            sSQL = sSQL & "IFUA_DT_EVENTO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUA_CD_OPERACAO " & fTpDado(taTexto, 1, True)
            sSQL = sSQL & "IFUA_CD_CRACHA " & fTpDado(taTexto, 15)
            sSQL = sSQL & "IFUA_DT_INICIO " & fTpDado(taDate, 0, True)
            sSQL = sSQL & "IFUA_DT_TERMINO " & fTpDado(taDate, 0)
            sSQL = sSQL & "IFUA_CD_MOTIVO " & fTpDado(taTexto, 3, True)

            sSQL = sSQL & "CONSTRAINT PK_INTFUAPTOESP "
            sSQL = sSQL & "PRIMARY KEY(IFUA_CODPESSOA, IFUA_CD_OPERACAO, IFUA_DT_INICIO, IFUA_CD_MOTIVO) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            tStack.Push(4)
            GoTo executa
        End If
proximo4:

        'Alteração
        If Not fSeJaExisteColuna("INTFUNPONTO", "INTFUN_CD_FILIAL") Then
            sMsg = "Alterando INTFUNPONTO"
            ' The four ALTER steps test and change tables created by the steps above, either in
            ' this call or in an earlier one, so they must stay after them.
            sSQL = "ALTER TABLE INTFUNPONTO" & sInc & sAP

            sSQL = sSQL & "INTFUN_CD_FILIAL " & fTpDado(taTexto, 5, False, 4)

            sSQL = sSQL & sFP
            tStack.Push(5)
            GoTo executa
        End If
proximo5:

        'Alteração
        If Not fSeJaExisteColuna("INTFUNPONTO_ESP", "INTFUN_CD_FILIAL") Then
            sMsg = "Alterando INTFUNPONTO_ESP"
            sSQL = "ALTER TABLE INTFUNPONTO_ESP" & sInc & sAP

            sSQL = sSQL & "INTFUN_CD_FILIAL " & fTpDado(taTexto, 5, False, 4)

            sSQL = sSQL & sFP
            tStack.Push(6)
            GoTo executa
        End If
proximo6:

        'Alteração
        If Not fSeJaExisteColuna("INTFUAPONTO", "INTFUA_CD_FILIAL") Then
            sMsg = "Alterando INTFUAPONTO"
            sSQL = "ALTER TABLE INTFUAPONTO" & sInc & sAP

            sSQL = sSQL & "INTFUA_CD_FILIAL " & fTpDado(taTexto, 5, False, 4)

            sSQL = sSQL & sFP
            tStack.Push(7)
            GoTo executa
        End If
proximo7:

        'Alteração
        If Not fSeJaExisteColuna("INTFUAPONTO_ESP", "INTFUA_CD_FILIAL") Then
            sMsg = "Alterando INTFUAPONTO_ESP"
            sSQL = "ALTER TABLE INTFUAPONTO_ESP" & sInc & sAP

            sSQL = sSQL & "INTFUA_CD_FILIAL " & fTpDado(taTexto, 5, False, 4)

            sSQL = sSQL & sFP
            ' No GoTo is needed because executa follows directly. When the column exists, GoTo
            ' final skips the block; earlier steps have already run and returned through their own
            ' labels.
            tStack.Push(8)
        Else
            GoTo final
        End If

executa:
        ' All eight steps enter the execution block here; the first seven jump in explicitly.
        GoTo Proximo
final:

        fSvcPack588 = ""
fim:
        oProg.CR_Termina()
        Exit Function


Err_fSvcPack588:
        ' Continuing after a failure still pops that step's number, so the remaining existence
        ' checks run in order.
        sResp = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sMsg & vbCrLf & sSQL
        'gi511ini usado para permitir atualização da última tabela decclusa 
        If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack588 = sResp
        Resume fim
        'gi511fim usado para permitir atualização da última tabela decclusa 


Proximo:

        AtualizaPostgres(sSQL)


        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            ' Only the four CREATE steps match here; the ALTER texts make InStr return 0.
            iCont = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iCont Then
                iCont2 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iCont + Len("CREATE " & mTableComplemento & " TABLE"), iCont2 - iCont - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If


        'gi511ini usado para permitir atualização da última tabela decclusa 
        iItemCont = iItemCont + 1
        ' With all eight run, iItemCont reaches 8 and 8 * 12.5 = 100.
        iCont = oProg.CR_SetProgresso(sMsg, iItemCont * iTotal)
        DoEvents6()
        'gi511fim usado para permitir atualização da última tabela decclusa 

        If tStack.Count = 0 Then Err.Raise(3)

        ' Numbers 1 to 7 return to the check after the step that pushed them; 8 ends.
        Select Case tStack.Pop
            Case 1
                GoTo proximo1
            Case 2
                GoTo proximo2
            Case 3
                GoTo proximo3
            Case 4
                GoTo proximo4
            Case 5
                GoTo proximo5
            Case 6
                GoTo proximo6
            Case 7
                GoTo proximo7
            Case 8
                GoTo final
        End Select

    End Function


End Module
