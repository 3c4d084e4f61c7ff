' Runs schema update steps 736 and 738 to 742, one String function each, returning "" on success
' or an error text, on a database whose class is given by mClasseBD. Each function sets up the
' oProg progress window and, for class 1 without tablespace names, asks for them through
' SPTablespace. Each step then builds one SQL statement in sCmdSQL and jumps to
' Executa_Atualizacao. A local GoSubStack stands in for GoSub/Return: a step pushes its number
' before the jump, and Executa_Atualizacao executes the statement, advances progress and pops that
' number to pick the next step. Schema steps are guarded by fSeJaExisteTabela or
' fSeJaExisteColuna, while the data steps of 736 run on every call, and failures go to ROT_ERRO.
Imports VBLibrary.VB6Methods

Partial Module Pack2


    ''' <summary>
    ''' Rebuilds WEB_ANOT_SUBTIPO from WEB_ANOT in three statements: drop and recreate the table,
    ''' clear it, then insert one row per WEB_ANOT row with a text chosen from TipoSubItem. Returns
    ''' "" on success, the result of fSvcPack583 when that call fails, or the error text built in
    ''' ROT_ERRO.
    ''' </summary>
    Public Function fSvcPack736() As String
        'EMI-5742
        Dim GoSubStack As New Stack(Of Integer)
        ' From here on any failure, including a failed SQL statement, lands in ROT_ERRO.
        On Error GoTo ROT_ERRO
        Dim sCmdSQL As String = ""
        Dim i, j As Short
        Dim sNomeTabela As String = ""
        Dim sStr As String = ""
        Dim sSessao As String = ""
        Dim nSeq As Short
        Dim dPercent As Double
        Dim sTabela As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 736"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Three statements run, so each is worth a third; the first 'Verificação' mark already
        ' shows about 33.3 before any SQL runs.
        dPercent = 100 / 3
        nSeq = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1) : DoEvents6()

        ' Only class 1 appends tablespace clauses, so only it needs both names. If gfTSStatus is
        ' False after the modal form, the function closes the progress window itself and returns
        ' before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSessao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then : fSvcPack736 = "Tablespaces não informadas!" : oProg.CR_Termina() : Exit Function : End If
        End If
        '--------------------------------------------------------
        If mClasseBD = 1 Then
        End If

Processo_001:
        ' sTabela is shared by all three steps, so steps 2 and 3 target the table created here.
        sTabela = "WEB_ANOT_SUBTIPO"
        ' An existing table is dropped first, so the table is rebuilt on every run and the second
        ' existence check below normally finds it gone.
        If fSeJaExisteTabela(sTabela) Then
            mHdlADO.Execute("DROP TABLE " & sTabela)
        End If
        If Not (fSeJaExisteTabela(sTabela)) Then
            sSessao = "Criando " & sTabela
            sCmdSQL = "CREATE " & mTableComplemento & " TABLE " & sTabela & "("
            ' The column definitions are joined with no separator of their own, so the text
            ' returned by fTpDado is what separates each column from the next one and from the
            ' constraint.
            sCmdSQL = sCmdSQL & "wasCodAnot " & fTpDado(3, 0, True, 0)
            sCmdSQL = sCmdSQL & "wasCodSubTipo " & fTpDado(3, 0, True, 0)
            sCmdSQL = sCmdSQL & "wasDescSubTipo " & fTpDado(10, 100, True, 0)
            sCmdSQL = sCmdSQL & "Constraint PK_" & sTabela & " "
            sCmdSQL = sCmdSQL & "Primary Key(wasCodAnot, wasCodSubTipo)"
            ' Class 1 places the key index and the table in the chosen tablespaces, so its closing
            ' parenthesis comes before the TABLESPACE clause; other classes just close the column
            ' list.
            If mClasseBD = 1 Then
                sCmdSQL = sCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmdSQL = sCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sCmdSQL = sCmdSQL & ")"
            End If
            ' Pushing 1 makes Executa_Atualizacao come back to Processo_002.
            GoSubStack.Push(1) : GoTo ROT_WHILE
        Else
            GoTo ROT_ERRO
        End If
Processo_002:
        ' Step 3 reads WEB_ANOT, so when it is missing fSvcPack583 runs first; a non-empty result
        ' from it is returned unchanged through Rot_Final and the remaining steps are skipped.
        If Not fSeJaExisteTabela("WEB_ANOT") Then
            fSvcPack736 = fSvcPack583()
            If fSvcPack736 <> "" Then GoTo Rot_Final
        End If
        ' Clears the new table before the insert of step 3.
        sCmdSQL = "DELETE FROM " & sTabela & ";"
        GoSubStack.Push(2) : GoTo ROT_WHILE
Processo_003:
        ' Every class builds the INSERT that step 3 executes. Access SQL has no CASE, so class 0
        ' uses nested IIf with the same texts.
        Select Case mClasseBD
            Case 0
                sCmdSQL = "INSERT INTO " & sTabela & "(wasCodAnot, wasCodSubTipo, wasDescSubTipo) " &
                "select TipoAnotacao, TipoSubItem, IIf(TipoSubItem = 0, 'Administrativo', IIf(TipoSubItem = 1, 'Concreto', IIf(TipoSubItem = 2, 'Industrial', Null))) from WEB_ANOT;"
            ' A TipoSubItem other than 0, 1 or 2 gets NULL in both forms: the innermost IIf yields
            ' Null and the CASE has no ELSE.
            Case 1, 2, 3, 4
                sCmdSQL = "INSERT INTO " & sTabela & "(wasCodAnot, wasCodSubTipo, wasDescSubTipo) " &
                "select TipoAnotacao, TipoSubItem, case when TipoSubItem = 0 then 'Administrativo' when TipoSubItem = 1 then 'Concreto' when TipoSubItem = 2 then 'Industrial' end from WEB_ANOT;"
        End Select
        ' There is no jump here: control falls through ROT_WHILE into Executa_Atualizacao, which
        ' pops 3 and goes to Processo_Final.
        GoSubStack.Push(3)
ROT_WHILE:
        GoTo Executa_Atualizacao
Processo_Final:
        ' Reached only after the last step, so the bar is set to 100 whatever nSeq reached.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack736 = "" 'Retorno Normal
' Shared exit for success, the fSvcPack583 failure and errors; each of these paths closes the
' progress window before returning.
Rot_Final:
        oProg.CR_Termina()
        Return fSvcPack736

        'Tratamento de erro
ROT_ERRO:
        ' The message carries the error number and text, the step label from sSessao and the
        ' failing SQL. It is shown to the user and, if they decline, returned.
        sStr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSessao & vbNewLine & sCmdSQL
        ' Yes resumes at the statement after the one that failed. Inside Executa_Atualizacao this
        ' skips a failed Execute and still advances progress and pops the stack, so the remaining
        ' steps run.
        If MsgBox6(sStr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack736 = sStr 'Retorno de erro
        Resume Rot_Final

' Common tail of every step. It runs sCmdSQL, applies the class 0 adjustment to CREATE TABLE
' texts, advances progress and returns to the step whose number is on top of GoSubStack.
' AtualizaPostgres receives the statement before mHdlADO.Execute runs it.
Executa_Atualizacao:
        AtualizaPostgres(sCmdSQL)

        mHdlADO.Execute(sCmdSQL)

        'Acerto para Access
        If mClasseBD = 0 Then

            ' The Access adjustment applies only to CREATE TABLE statements. It passes the table
            ' name found between the prefix and the first "(" to sSetPermiteStrNula.
            i = InStr(sCmdSQL, "CREATE " & mTableComplemento & " TABLE")

            If i > 0 Then
                ' j is the first '(' in the statement, which in these CREATE texts opens the
                ' column list. For 'CREATE <c> TABLE WEB_ANOT_SUBTIPO(' the slice after the prefix
                ' is ' WEB_ANOT_SUBTIPO', and Trim leaves WEB_ANOT_SUBTIPO.
                j = InStr(sCmdSQL, "(")
                ' The start follows the length of the CREATE prefix. Trim strips the surrounding
                ' spaces.
                sNomeTabela = Trim(Mid$(sCmdSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)

            End If
        End If

        nSeq = nSeq + 1
        ' Progress is nSeq times dPercent (100 / 3). For example, it is about 67 after the second
        ' executed statement. The return value only overwrites i.
        i = oProg.CR_SetProgresso(sSessao, nSeq * dPercent)
        DoEvents6()
        ' An empty stack means the tail was entered without a pushed return point. Error 3, the
        ' runtime's 'Return without GoSub' code, then goes to ROT_ERRO instead of leaving the
        ' function.
        If GoSubStack.Count = 0 Then Err.Raise(3)

        ' Maps each pushed number to the step after it: 1 to step 2, 2 to step 3 and 3 to the end.
        Select Case GoSubStack.Pop()
            Case 1 : GoTo Processo_002
            Case 2 : GoTo Processo_003
            Case 3 : GoTo Processo_Final
        End Select
    End Function

    ''' <summary>
    ''' Adds sasCodMotivo to SOLIC_ALTERACAO_SALARIO and to WEB_SOLIC_ALTERACAO_SALARIO, each only
    ''' where the column is missing. Returns "" on success or the error text.
    ''' </summary>
    Public Function fSvcPack738() As String
        'EMI-5797
        Dim GoSubStack As New Stack(Of Integer)
        On Error GoTo ROT_ERRO
        Dim sCmdSQL As String = ""
        Dim i, j As Short
        Dim sNomeTabela As String = ""
        Dim sStr As String = ""
        Dim sSessao As String = ""
        Dim nSeq As Short
        Dim dPercent As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 738"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' There are two possible statements, so each is worth 50. When only one runs, the bar
        ' shows 50 until Processo_Final sets 100.
        dPercent = 100 / 2
        nSeq = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1) : DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSessao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then : fSvcPack738 = "Tablespaces não informadas!" : oProg.CR_Termina() : Exit Function : End If
        End If
        '--------------------------------------------------------

        'Variáveis para controle de GRANT, Primary Key, Foreign Key e Validations
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

Processo_001:
        ' When the column already exists nothing is pushed and control falls into Processo_002, so
        ' each table is checked on its own.
        If Not fSeJaExisteColuna("SOLIC_ALTERACAO_SALARIO", "sasCodMotivo") Then
            sSessao = "Alterando SOLIC_ALTERACAO_SALARIO"
            ' sInc and sAP sit between the table name and the column definition, and
            ' sFP follows it. The final ALTER text therefore depends on what
            ' InicializaVariaveis puts in them.
            sCmdSQL = "ALTER TABLE SOLIC_ALTERACAO_SALARIO" & sInc & sAP
            sCmdSQL = sCmdSQL & "sasCodMotivo " & fTpDado(10, 2, False, 2)
            sCmdSQL = sCmdSQL & sFP
            GoSubStack.Push(1) : GoTo ROT_WHILE
        End If
Processo_002:
        ' When this column already exists, the Else branch jumps straight to Processo_Final.
        ' Without that jump, control would fall into ROT_WHILE and re-run whatever sCmdSQL holds
        ' with nothing on GoSubStack, ending in error 3.
        If Not fSeJaExisteColuna("WEB_SOLIC_ALTERACAO_SALARIO", "sasCodMotivo") Then
            sSessao = "Alterando WEB_SOLIC_ALTERACAO_SALARIO"
            sCmdSQL = "ALTER TABLE WEB_SOLIC_ALTERACAO_SALARIO" & sInc & sAP
            sCmdSQL = sCmdSQL & "sasCodMotivo " & fTpDado(10, 2, False, 2)
            sCmdSQL = sCmdSQL & sFP
            GoSubStack.Push(2) : GoTo ROT_WHILE
        Else : GoTo Processo_Final
        End If
ROT_WHILE:
        GoTo Executa_Atualizacao
Processo_Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack738 = "" 'Retorno Normal
Rot_Final:
        oProg.CR_Termina()
        Return fSvcPack738

        'Tratamento de erro
ROT_ERRO:
        sStr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSessao & vbNewLine & sCmdSQL
        If MsgBox6(sStr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack738 = sStr 'Retorno de erro
        Resume Rot_Final


Executa_Atualizacao:
        AtualizaPostgres(sCmdSQL)

        mHdlADO.Execute(sCmdSQL)

        'Acerto para Access
        If mClasseBD = 0 Then

            i = InStr(sCmdSQL, "CREATE " & mTableComplemento & " TABLE")

            ' i is a Short, so any non-zero position counts as True. ALTER statements contain no
            ' CREATE prefix and skip the adjustment.
            If i Then
                j = InStr(sCmdSQL, "(")
                sNomeTabela = Trim(Mid$(sCmdSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nSeq = nSeq + 1
        i = oProg.CR_SetProgresso(sSessao, nSeq * dPercent)
        DoEvents6()
        If GoSubStack.Count = 0 Then Err.Raise(3)

        ' Step 1 returns into Processo_002; step 2 ends the function.
        Select Case GoSubStack.Pop()
            Case 1 : GoTo Processo_002
            Case 2 : GoTo Processo_Final

        End Select

    End Function

    ''' <summary>
    ''' Creates WEB_MENU_PORTAL_CONFIG, the per-company menu setting that later steps fill, if it is
    ''' missing. fSvcPack734 runs it after it rebuilds WEB_MENU_PORTAL. Returns "" on success.
    ''' </summary>
    Public Function fSvcPack740() As String
        ' There is only one step, so the stack holds at most the single return code 1.
        Dim GoSubStack As New Stack(Of Integer)
        On Error GoTo ROT_ERRO
        Dim sCmdSQL As String = ""
        Dim i, j As Short
        Dim sNomeTabela As String = ""
        Dim sStr As String = ""
        Dim sSessao As String = ""
        Dim nSeq As Short
        Dim dPercent As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 740"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' One statement, so dPercent is the whole 100 and the bar already reads 100 at
        ' 'Verificação'.
        dPercent = 100
        nSeq = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1) : DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSessao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then : fSvcPack740 = "Tablespaces não informadas!" : oProg.CR_Termina() : Exit Function : End If
        End If

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

Processo_001:
        ' Later steps insert (wmcCodEmp, wmcCodMenu, wmcExibe) rows, one per company and menu,
        ' after deleting the menu's old rows.
        If Not (fSeJaExisteTabela("WEB_MENU_PORTAL_CONFIG")) Then
            sSessao = "Criando WEB_MENU_PORTAL_CONFIG"
            ' Unlike the 736 text, a space precedes the '(' here; the Access adjustment trims it,
            ' so the extracted name is WEB_MENU_PORTAL_CONFIG.
            sCmdSQL = "CREATE " & mTableComplemento & " TABLE WEB_MENU_PORTAL_CONFIG ("
            sCmdSQL = sCmdSQL & "wmcCodEmp " & fTpDado(10, 3, True, 0)
            sCmdSQL = sCmdSQL & "wmcCodMenu " & fTpDado(4, 0, True, 0)
            sCmdSQL = sCmdSQL & "wmcExibe " & fTpDado(3, 0, False, 0)
            sCmdSQL = sCmdSQL & " CONSTRAINT PK_WEB_MENU_PORTAL_CONFIG"
            sCmdSQL = sCmdSQL & " PRIMARY KEY (wmcCodEmp, wmcCodMenu)"
            If mClasseBD = 1 Then
                sCmdSQL = sCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmdSQL = sCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sCmdSQL = sCmdSQL & ")"
            End If
            ' Jumps straight to Executa_Atualizacao, with no ROT_WHILE label, and the pushed 1
            ' brings control back to Processo_Final. If the table already exists, control falls
            ' through to Processo_Final with no SQL run.
            GoSubStack.Push(1) : GoTo Executa_Atualizacao
        End If

Processo_Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack740 = "" 'Retorno Normal
Rot_Final:
        oProg.CR_Termina()
        Return fSvcPack740

        'Tratamento de erro
ROT_ERRO:
        sStr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSessao & vbNewLine & sCmdSQL
        If MsgBox6(sStr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack740 = sStr 'Retorno de erro
        Resume Rot_Final

Executa_Atualizacao:
        AtualizaPostgres(sCmdSQL)

        mHdlADO.Execute(sCmdSQL)

        'Acerto para Access
        If mClasseBD = 0 Then

            i = InStr(sCmdSQL, "CREATE " & mTableComplemento & " TABLE")

            If i Then
                j = InStr(sCmdSQL, "(")
                sNomeTabela = Trim(Mid$(sCmdSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nSeq = nSeq + 1
        i = oProg.CR_SetProgresso(sSessao, nSeq * dPercent)
        DoEvents6()
        If GoSubStack.Count = 0 Then Err.Raise(3)

        ' The only return code leads to Processo_Final.
        Select Case GoSubStack.Pop()
            Case 1 : GoTo Processo_Final
        End Select

    End Function

    ''' <summary>
    ''' Creates WEB_GESTOR_SUBSTITUTO when it is missing and returns "" on success or the error
    ''' text. Its key is CodPessoa, CodPessoaSubst and DataInicio, so the same pair of persons may
    ''' have several rows if they start on different dates.
    ''' </summary>
    Public Function fSvcPack741() As String
        'EMI-4394
        Dim GoSubStack As New Stack(Of Integer)
        On Error GoTo ROT_ERRO
        Dim sCmdSQL As String = ""
        Dim i, j As Short
        Dim sNomeTabela As String = ""
        Dim sStr As String = ""
        Dim sSessao As String = ""
        Dim nSeq As Short
        Dim dPercent As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 741"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        dPercent = 100
        nSeq = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1) : DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSessao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then : fSvcPack741 = "Tablespaces não informadas!" : oProg.CR_Termina() : Exit Function : End If
        End If
        '--------------------------------------------------------

        'Variáveis para controle de GRANT, Primary Key, Foreign Key e Validations
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

Processo_001:
        If Not (fSeJaExisteTabela("WEB_GESTOR_SUBSTITUTO")) Then
            sSessao = "Criando WEB_GESTOR_SUBSTITUTO"
            sCmdSQL = "CREATE " & mTableComplemento & " TABLE WEB_GESTOR_SUBSTITUTO ("
            sCmdSQL = sCmdSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sCmdSQL = sCmdSQL & "CodPessoaSubst " & fTpDado(4, 0, True, 0)
            sCmdSQL = sCmdSQL & "DataInicio " & fTpDado(8, 0, True, 0)
            sCmdSQL = sCmdSQL & "DataFim " & fTpDado(8, 0, False, 0)
            sCmdSQL = sCmdSQL & " CONSTRAINT PK_PK_WGESTOR_SUBST"
            sCmdSQL = sCmdSQL & " PRIMARY KEY (CodPessoa, CodPessoaSubst, DataInicio)"
            If mClasseBD = 1 Then
                sCmdSQL = sCmdSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmdSQL = sCmdSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sCmdSQL = sCmdSQL & ")"
            End If
            ' The pushed 1 makes Executa_Atualizacao continue at Processo_Final; if the table
            ' exists, control falls through to it directly.
            GoSubStack.Push(1) : GoTo ROT_WHILE
        End If

Processo_Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack741 = "" 'Retorno Normal
Rot_Final:
        oProg.CR_Termina()
        Return fSvcPack741

        'Tratamento de erro
ROT_ERRO:
        sStr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSessao & vbNewLine & sCmdSQL
        If MsgBox6(sStr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack741 = sStr 'Retorno de erro
        Resume Rot_Final


        'Executa atualização
ROT_WHILE:
        ' ROT_WHILE only forwards to the shared tail, which here follows it immediately.
        GoTo Executa_Atualizacao
Executa_Atualizacao:
        AtualizaPostgres(sCmdSQL)

        mHdlADO.Execute(sCmdSQL)

        'Acerto para Access
        If mClasseBD = 0 Then

            i = InStr(sCmdSQL, "CREATE " & mTableComplemento & " TABLE")

            If i Then
                j = InStr(sCmdSQL, "(")
                sNomeTabela = Trim(Mid$(sCmdSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nSeq = nSeq + 1
        i = oProg.CR_SetProgresso(sSessao, nSeq * dPercent)
        DoEvents6()
        If GoSubStack.Count = 0 Then Err.Raise(3)

        Select Case GoSubStack.Pop()
            Case 1 : GoTo Processo_Final

        End Select

    End Function

    ''' <summary>
    ''' Adds hltObservacaoDocumento1 to HIST_LOTACAO when it is missing. Returns "" on success or
    ''' the error text.
    ''' </summary>
    Public Function fSvcPack742() As String
        'EMI-5614
        Dim GoSubStack As New Stack(Of Integer)
        On Error GoTo ROT_ERRO
        Dim sCmdSQL As String = ""
        Dim i, j As Short
        Dim sNomeTabela As String = ""
        Dim sStr As String = ""
        Dim sSessao As String = ""
        Dim nSeq As Short
        Dim dPercent As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 742"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        dPercent = 100
        nSeq = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1) : DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSessao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then : fSvcPack742 = "Tablespaces não informadas!" : oProg.CR_Termina() : Exit Function : End If
        End If
        '--------------------------------------------------------

        'Variáveis para controle de GRANT, Primary Key, Foreign Key e Validations
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

Processo_001:
        If Not fSeJaExisteColuna("HIST_LOTACAO", "hltObservacaoDocumento1") Then
            sSessao = "Alterando HIST_LOTACAO"
            ' Uses the same ALTER layout as 738: the table name, then sInc and sAP, the column,
            ' then sFP.
            sCmdSQL = "ALTER TABLE HIST_LOTACAO" & sInc & sAP
            sCmdSQL = sCmdSQL & "hltObservacaoDocumento1 " & fTpDado(10, 250, False, 4)
            sCmdSQL = sCmdSQL & sFP
            ' When the column exists, nothing is pushed and control falls to Processo_Final, so
            ' the shared tail is never entered without a return code.
            GoSubStack.Push(1) : GoTo Executa_Atualizacao
        End If

Processo_Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack742 = "" 'Retorno Normal
Rot_Final:
        oProg.CR_Termina()
        Return fSvcPack742

        'Tratamento de erro
ROT_ERRO:
        sStr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSessao & vbNewLine & sCmdSQL
        ' Yes continues after the failing statement; No returns the message through Rot_Final.
        If MsgBox6(sStr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack742 = sStr 'Retorno de erro
        Resume Rot_Final


Executa_Atualizacao:
        AtualizaPostgres(sCmdSQL)

        mHdlADO.Execute(sCmdSQL)

        'Acerto para Access
        If mClasseBD = 0 Then

            i = InStr(sCmdSQL, "CREATE " & mTableComplemento & " TABLE")

            If i Then
                j = InStr(sCmdSQL, "(")
                sNomeTabela = Trim(Mid$(sCmdSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nSeq = nSeq + 1
        i = oProg.CR_SetProgresso(sSessao, nSeq * dPercent)
        DoEvents6()
        If GoSubStack.Count = 0 Then Err.Raise(3)

        Select Case GoSubStack.Pop()
            ' The single step always returns here and the function ends at Processo_Final.
            Case 1 : GoTo Processo_Final

        End Select

    End Function


End Module
