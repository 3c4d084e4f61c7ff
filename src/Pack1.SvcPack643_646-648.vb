' Applies four numbered schema updates (643, 646, 647 and 648) through mHdlADO. Each update adds
' columns that are missing, creates lookup tables that are missing, and replaces fixed rows in
' TRN_ATRIBUTO and CARACTERISTICA_HEADER. Every function follows the same sequence. It sets up the
' oProg progress window and asks for tablespaces when mClasseBD = 1 and a tablespace global is
' empty. It then calls InicializaVariaveis to get the ALTER fragments and walks a chain of
' labelled steps. Each step builds one statement in sSQL, pushes a return code on a local stack
' and jumps to the shared Proximo block, which executes the statement and pops the code to jump to
' the next label. Failures go to TrataErro, which lets the user skip the failed statement or stop.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Runs update 643 as up to fifteen statements. It returns an empty string when the chain
    ''' reaches L14, or the error text when the user stops after a failure.
    ''' </summary>
    Public Function fSvcPack643() As String
        ' Holds the code of the label to jump to after Proximo. Each step pushes one code and
        ' Proximo pops it before jumping, so the stack never holds more than one entry.
        Dim aStk As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQL As String
        Dim iPosPrimeiro As Short
        Dim iPosSegundo As Short
        Dim sVerificando As String
        Dim sTabela As String
        Dim sAux As String
        Dim iReg As Short
        Dim dPctAnterior As Double
        Dim sFP As String
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String

        With oProg
            ' The progress window is made non-interruptible because the chain has no point where
            ' it could stop cleanly between statements.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 643"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There are fifteen push codes, so each executed step adds 100 / 15 ≈ 6.667. The first
        ' call already shows CShort(6.667) = 7, and after three executed steps the bar shows
        ' CShort(20.0) = 20.
        dPctAnterior = 100 / 15
        iReg = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPctAnterior * 1))
        VB6Methods.DoEvents6()

        ' Only when mClasseBD = 1 do the CREATE TABLE statements need gsTSDADOS and gsTSINDEX, so
        ' the prompt appears only then and only if either value is still empty.
        If mClasseBD = 1 And (gsTSDADOS = vbNullString Or gsTSINDEX = vbNullString) Then
            sVerificando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                ' This exits before any statement runs, so the schema is unchanged. The progress
                ' window must be closed here because this path skips Final.
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Fills sInc, sAP and sFP, which wrap every ALTER TABLE below. It must run
        ' before the first ALTER.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' Guarded step: the ALTER is built only if the column is missing. Otherwise control falls
        ' through to L0 without calling Proximo, so iReg is not incremented and the progress bar
        ' advances less than 100 / 15 per step.
        If (Not fSeJaExisteColuna("CRL_FORMACAO_ESCOLAR", "SitValidade")) Then
            sVerificando = "Alterando CRL_FORMACAO_ESCOLAR"
            sSQL = "ALTER TABLE CRL_FORMACAO_ESCOLAR" & sInc & sAP
            sSQL = sSQL & "SitValidade " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            ' Code 1 makes Proximo jump back to L0, the step that follows this one.
            aStk.Push(1)
            GoTo Proximo
        End If

L0:
        If (Not fSeJaExisteColuna("PESSOA_FUNC", "pfuActingManager")) Then
            sVerificando = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuActingManager " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(2)
            GoTo Proximo
        End If

L1:
        If (Not fSeJaExisteColuna("CRL_CONHEC_ESPECIF", "CodTPConhen")) Then
            sVerificando = "Alterando CRL_CONHEC_ESPECIF"
            sSQL = "ALTER TABLE CRL_CONHEC_ESPECIF" & sInc & sAP
            sSQL = sSQL & "CodTPConhen " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(3)
            GoTo Proximo
        End If

L2:
        ' This DELETE always runs, even on a rerun, and it must come before the INSERT at L3.
        ' Together they leave exactly one row with atrCodAtributo = 50 instead of failing or
        ' duplicating it.
        sSQL = "DELETE FROM TRN_ATRIBUTO WHERE atrCodAtributo=50"
        aStk.Push(4)
        GoTo Proximo

L3:
        ' The inserted row names CRL_CONHEC_ESPECIF and CodTPConhen, the column added in the L1
        ' step, so that step has to come first.
        sSQL = "INSERT INTO TRN_ATRIBUTO VALUES (50,'Conhecimento Específ.-Curríc.','CRL_CONHEC_ESPECIF','CodPessoa','CodTPConhen',0,10,0,'Tipo Conhecimento Específico',20,'PL s/ Car. Tipo Conhecimento Específico')"
        aStk.Push(5)
        GoTo Proximo

L4:
        ' CLASSIF, IDIOMAS and TPCONHEN are created with the same three-column layout keyed on
        ' cadCodDetAssunto. Each is created only if the table does not exist yet.
        If (Not fSeJaExisteTabela("CLASSIF")) Then
            sVerificando = "Criando CLASSIF"
            sSQL = "CREATE " & mTableComplemento & " TABLE CLASSIF ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_CLASSIF "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            ' For mClasseBD = 1 the primary-key index and the table are placed in the tablespaces
            ' gathered by the prompt above. Any other value only closes the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            aStk.Push(6)
            GoTo Proximo
        End If

L5:
        If (Not fSeJaExisteTabela("IDIOMAS")) Then
            sVerificando = "Criando IDIOMAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE IDIOMAS ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_IDIOMAS "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            aStk.Push(7)
            GoTo Proximo
        End If

L6:
        If (Not fSeJaExisteTabela("TPCONHEN")) Then
            sVerificando = "Criando TPCONHEN"
            sSQL = "CREATE " & mTableComplemento & " TABLE TPCONHEN ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPCONHEN "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            aStk.Push(8)
            GoTo Proximo
        End If

L7:
        ' Rows in CRL_IDIOMA are keyed by the pair CodPessoa and NroSequencial, so one CodPessoa
        ' can have several rows.
        If (Not fSeJaExisteTabela("CRL_IDIOMA")) Then
            sVerificando = "Criando CRL_IDIOMA"
            sSQL = "CREATE " & mTableComplemento & " TABLE CRL_IDIOMA ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodIdioma " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Nivel " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Certificacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "Pontuacao " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Classificacao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DtExpiracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Obs1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Obs2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Obs3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Obs4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_CRL_IDIOMA "
            sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            aStk.Push(9)
            GoTo Proximo
        End If

L8:
        sVerificando = "Atualizando Características..."
        ' Each CARACTERISTICA_HEADER key is replaced by a DELETE followed by an INSERT, as with
        ' TRN_ATRIBUTO. This covers CLASSIF here, IDIOMAS at L10 and TPCONHEN at L12, matching the
        ' three tables created above.
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CLASSIF'"
        aStk.Push(10)
        GoTo Proximo

L9:
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CLASSIF','Classificação Idiomas',1,NULL)"
        aStk.Push(11)
        GoTo Proximo

L10:
        sVerificando = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='IDIOMAS'"
        aStk.Push(12)
        GoTo Proximo

L11:
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('IDIOMAS','Idiomas',1,NULL)"
        aStk.Push(13)
        GoTo Proximo

L12:
        sVerificando = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPCONHEN'"
        aStk.Push(14)
        GoTo Proximo

L13:
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPCONHEN','Tipo Conhecimento',1,NULL)"
        aStk.Push(15)
        GoTo Proximo

L14:
        ' L14 is reached only by popping code 15. Setting 100 here fills the bar even when guarded
        ' steps were skipped.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack643 = ""

Final:
        ' Final is reached both on success and after the user declines to continue, so the
        ' progress window is closed on either path.
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The message combines the error number and description, the current sVerificando stage
        ' and the failing SQL text.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sVerificando & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues at the statement after the one that failed. If Execute in
            ' Proximo fails, the rest of Proximo still runs and pops the return code, so only that
            ' statement is skipped.
            Resume Next
        End If
        fSvcPack643 = sAux
        ' Leaves the error handler and jumps to Final, returning the error text in sAux.
        Resume Final

Proximo:
        ' AtualizaPostgres receives each statement before mHdlADO.Execute runs it.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' The created table's name is extracted and passed to sSetPermiteStrNula only when
        ' mClasseBD = 0. ALTER, DELETE and INSERT statements do not match the CREATE prefix, so
        ' they skip this block.
        If mClasseBD = 0 Then
            iPosPrimeiro = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosPrimeiro Then
                ' Example: let P be the length of the "CREATE … TABLE" prefix, which starts at
                ' position 1, with " CLASSIF (" after it. Then "(" is at P + 10, and Mid takes
                ' nine characters from P + 1, which gives " CLASSIF ". Trim then yields CLASSIF.
                iPosSegundo = InStr(sSQL, "(")
                ' The cut starts after the "CREATE ... TABLE" opening. The
                ' table name must be the last word before the first "(".
                sTabela = Trim(Mid(sSQL, iPosPrimeiro + Len("CREATE " & mTableComplemento & " TABLE"), iPosSegundo - iPosPrimeiro - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' iReg counts only the statements that actually reach Proximo.
        iReg = iReg + 1
        ' With dPctAnterior = 100 / 15, each executed step adds one fifteenth, so the value stays
        ' within 100.
        iPosPrimeiro = oProg.CR_SetProgresso(sVerificando, CShort(iReg * dPctAnterior))
        VB6Methods.DoEvents6()

        ' Arriving here with nothing pushed would leave no label to jump to, so error 3 is raised
        ' into TrataErro instead.
        If aStk.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code n jumps to label L(n − 1), the step right after the one that pushed it.
        Select Case aStk.Pop
            Case 1 : GoTo L0
            Case 2 : GoTo L1
            Case 3 : GoTo L2
            Case 4 : GoTo L3
            Case 5 : GoTo L4
            Case 6 : GoTo L5
            Case 7 : GoTo L6
            Case 8 : GoTo L7
            Case 9 : GoTo L8
            Case 10 : GoTo L9
            Case 11 : GoTo L10
            Case 12 : GoTo L11
            Case 13 : GoTo L12
            Case 14 : GoTo L13
            Case 15 : GoTo L14
        End Select

    End Function

    ''' <summary>
    ''' Runs update 646 as up to six statements. It repeats the CodTPConhen column, the TRN_ATRIBUTO
    ''' row 50, the TPCONHEN table and its CARACTERISTICA_HEADER row from update 643, using the same
    ''' existence checks and delete-before-insert pairs.
    ''' </summary>
    Public Function fSvcPack646() As String
        Dim aStk As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQL As String
        Dim iPosPrimeiro As Short
        Dim iPosSegundo As Short
        Dim sVerificando As String
        Dim sTabela As String
        Dim sAux As String
        Dim iReg As Short
        Dim dPctAnterior As Double
        Dim sFP As String
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 646"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With six push codes, each executed step adds 100 / 6 ≈ 16.667, so after three steps
        ' CShort(50.0) = 50.
        dPctAnterior = 100 / 6
        iReg = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPctAnterior * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = vbNullString Or gsTSINDEX = vbNullString) Then
            sVerificando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' If update 643 already added CodTPConhen, this step is skipped and control passes
        ' straight to L0.
        If (Not fSeJaExisteColuna("CRL_CONHEC_ESPECIF", "CodTPConhen")) Then
            sVerificando = "Alterando CRL_CONHEC_ESPECIF"
            sSQL = "ALTER TABLE CRL_CONHEC_ESPECIF" & sInc & sAP
            sSQL = sSQL & "CodTPConhen " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(1)
            GoTo Proximo
        End If

L0:
        ' As in update 643, this DELETE must run before the INSERT at L1 so the fixed key 50 ends
        ' up in exactly one row.
        sSQL = "DELETE FROM TRN_ATRIBUTO WHERE atrCodAtributo=50"
        aStk.Push(2)
        GoTo Proximo

L1:
        sSQL = "INSERT INTO TRN_ATRIBUTO VALUES (50,'Conhecimento Específ.-Curríc.','CRL_CONHEC_ESPECIF','CodPessoa','CodTPConhen',0,10,0,'Tipo Conhecimento Específico',20,'PL s/ Car. Tipo Conhecimento Específico')"
        aStk.Push(3)
        GoTo Proximo


L2:
        ' TPCONHEN is created only if missing, with the same columns, primary-key constraint name
        ' and tablespace rule as in update 643.
        If (Not fSeJaExisteTabela("TPCONHEN")) Then
            sVerificando = "Criando TPCONHEN"
            sSQL = "CREATE " & mTableComplemento & " TABLE TPCONHEN ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPCONHEN "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            aStk.Push(4)
            GoTo Proximo
        End If

L3:
        sVerificando = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPCONHEN'"
        aStk.Push(5)
        GoTo Proximo

L4:
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPCONHEN','Tipo Conhecimento',1,NULL)"
        aStk.Push(6)
        GoTo Proximo

L5:
        ' Reached only by popping code 6. Setting 100 covers any guarded steps that were skipped.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack646 = ""

Final:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sVerificando & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' As in update 643, answering Yes skips only the failed statement and continues the
            ' chain.
            Resume Next
        End If
        fSvcPack646 = sAux
        Resume Final

Proximo:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            iPosPrimeiro = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosPrimeiro Then
                iPosSegundo = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosPrimeiro + Len("CREATE " & mTableComplemento & " TABLE"), iPosSegundo - iPosPrimeiro - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iReg = iReg + 1
        iPosPrimeiro = oProg.CR_SetProgresso(sVerificando, CShort(iReg * dPctAnterior))
        VB6Methods.DoEvents6()

        If aStk.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case aStk.Pop
            Case 1 : GoTo L0
            Case 2 : GoTo L1
            Case 3 : GoTo L2
            Case 4 : GoTo L3
            Case 5 : GoTo L4
            Case 6 : GoTo L5
        End Select

    End Function

    ''' <summary>
    ''' Runs update 647, a single guarded ALTER that adds DeParaLocalFilial to PRESTADOR_VINC_LOCAL.
    ''' </summary>
    Public Function fSvcPack647() As String
        Dim aStk As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQL As String
        Dim iPosPrimeiro As Short
        Dim iPosSegundo As Short
        Dim sVerificando As String
        Dim sTabela As String
        Dim sAux As String
        Dim iReg As Short
        Dim dPctAnterior As Double
        Dim sFP As String

        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 647"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There is only one push code, so the step size is the full 100. The first progress call
        ' already shows CShort(100 * 1) = 100.
        dPctAnterior = 100
        iReg = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPctAnterior * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = vbNullString Or gsTSINDEX = vbNullString) Then
            sVerificando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' If the column already exists, no statement runs and the function goes straight to L0,
        ' returning an empty string.
        If (Not fSeJaExisteColuna("PRESTADOR_VINC_LOCAL", "DeParaLocalFilial")) Then
            sVerificando = "Alterando PRESTADOR_VINC_LOCAL"
            sSQL = "ALTER TABLE PRESTADOR_VINC_LOCAL" & sInc & sAP
            sSQL = sSQL & "DeParaLocalFilial " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(1)
            GoTo Proximo
        End If

L0:

        ' L0 is reached either by popping code 1 or by falling through when the column exists.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack647 = ""

Final:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sVerificando & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Answering Yes here also skips only the failed statement and continues with the
            ' dispatch in Proximo.
            Resume Next
        End If
        fSvcPack647 = sAux
        Resume Final

Proximo:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            iPosPrimeiro = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosPrimeiro Then
                iPosSegundo = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosPrimeiro + Len("CREATE " & mTableComplemento & " TABLE"), iPosSegundo - iPosPrimeiro - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iReg = iReg + 1
        iPosPrimeiro = oProg.CR_SetProgresso(sVerificando, CShort(iReg * dPctAnterior))
        VB6Methods.DoEvents6()

        If aStk.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case aStk.Pop
            Case 1 : GoTo L0
        End Select

    End Function

    ''' <summary>
    ''' Runs update 648 as up to four guarded ALTERs: two integer-typed columns on CES_CARGO and two
    ''' on PESSOA_FUNC.
    ''' </summary>
    Public Function fSvcPack648() As String
        Dim aStk As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQL As String
        Dim iPosPrimeiro As Short
        Dim iPosSegundo As Short
        Dim sVerificando As String
        Dim sTabela As String
        Dim sAux As String
        Dim iReg As Short
        Dim dPctAnterior As Double
        Dim sFP As String
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 648"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With four push codes, each executed step adds 100 / 4 = 25.
        dPctAnterior = 100 / 4
        iReg = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPctAnterior * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = vbNullString Or gsTSINDEX = vbNullString) Then
            sVerificando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Each step runs only if its column is missing. A skipped step falls through to the next
        ' label without calling Proximo.
        If (Not fSeJaExisteColuna("CES_CARGO", "CES_CARGO")) Then
            sVerificando = "Alterando CES_CARGO"
            sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
            sSQL = sSQL & "CES_CARGO " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(1)
            GoTo Proximo
        End If

L0:
        If (Not fSeJaExisteColuna("CES_CARGO", "IdSecretaria")) Then
            sVerificando = "Alterando CES_CARGO"
            sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
            sSQL = sSQL & "IdSecretaria " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            aStk.Push(2)
            GoTo Proximo
        End If

L1:
        ' fTpDado is called with 4 as its first argument here, where the CES_CARGO columns above
        ' use 3.
        If (Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria1")) Then
            sVerificando = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuCodSecretaria1 " & fTpDado(4, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            aStk.Push(3)
            GoTo Proximo
        End If

L2:
        ' Unlike the earlier steps, this one does not jump to Proximo from inside the If. It
        ' pushes code 4 and falls through to L3, which makes the jump. When the column already
        ' exists, control goes straight to L4 and no statement runs.
        If (Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria2")) Then
            sVerificando = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuCodSecretaria2 " & fTpDado(4, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            aStk.Push(4)
        Else
            GoTo L4
        End If

L3:
        ' L3 is reached only by falling through from the step above with code 4 already pushed. No
        ' popped code leads to L3.
        GoTo Proximo

L4:
        ' Reached either by popping code 4 or directly when pfuCodSecretaria2 already exists.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack648 = ""

Final:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sVerificando & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack648 = sAux
        ' Leaves the error handler and returns the error text, as in the other three updates.
        Resume Final

Proximo:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            iPosPrimeiro = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosPrimeiro Then
                iPosSegundo = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosPrimeiro + Len("CREATE " & mTableComplemento & " TABLE"), iPosSegundo - iPosPrimeiro - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iReg = iReg + 1
        iPosPrimeiro = oProg.CR_SetProgresso(sVerificando, CShort(iReg * dPctAnterior))
        VB6Methods.DoEvents6()

        If aStk.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case aStk.Pop
            Case 1 : GoTo L0
            Case 2 : GoTo L1
            Case 3 : GoTo L2
            ' Code 4 jumps to L4 rather than L3, because L3 holds only the jump into Proximo and
            ' would run the last statement a second time.
            Case 4 : GoTo L4
        End Select

    End Function

End Module
