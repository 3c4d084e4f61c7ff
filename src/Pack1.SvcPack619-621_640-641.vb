' Brings the database schema up to date in numbered steps, each a function that returns an empty
' string on success or the error message when the user chooses to stop. Steps 619, 620, 621 and
' 640 open the progress window through oProg, ask for tablespace names when mClasseBD is 1 and
' either name is blank, then build SQL text in sTabela and jump to a shared begin block that runs
' it on mHdlADO. Before each jump a code is pushed on oPilha, and begin pops it to pick the label
' to continue at, so one block serves several statements in sequence. Step 641 runs no SQL of its
' own and chains three other steps instead. Errors go to TrataErro, which lets the user continue
' or abort, and each exit path shown here calls CR_Termina.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Module Pack1

    ''' <summary>
    ''' Runs three earlier steps in order. It returns "" unless the user stops at an error prompt,
    ''' here or in one of those steps, whose message is then returned.
    ''' </summary>
    Public Function fSvcPack641() As String
        On Error GoTo TrataErro
        Dim sNomeTabela As String = ""
        Dim iInStr1 As Short, iInStr2 As Short
        Dim sTabela As String = ""
        Dim sTitulo As String = ""
        Dim stMsg As String = ""
        Dim I As Short
        Dim iPrc As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 641"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' iPrc is the percentage each executed statement adds to the progress bar; this step runs
        ' no statement itself, so the bar shows 100 at once.
        iPrc = 100
        I = 0

        Call oProg.CR_SetProgresso("Verificação", iPrc * 1)

        VB6Methods.DoEvents6()

        ' Tablespace names are asked for only with database class 1, the only class that appends
        ' TABLESPACE clauses. The form is shown modally (mode 1), and gfTSStatus is read after it
        ' closes; if it is False, the step ends before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack641 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The three steps run in order and the chain stops at the first one that returns a
        ' non-empty message, which becomes this function's result; for example, if fSvcPack593C
        ' returns a message, fSvcPack593D is never called.
        fSvcPack641 = fSvcPack593B()
        If fSvcPack641 = "" Then fSvcPack641 = fSvcPack593C()
        If fSvcPack641 = "" Then fSvcPack641 = fSvcPack593D()
        If fSvcPack641 <> "" Then GoTo EXIT_PROCEDURE

        ' Reached only when all three returned empty, so the result stays empty.
        fSvcPack641 = ""
EXIT_PROCEDURE:
        ' Closes the progress window on both the success path and the abort path from TrataErro.
        oProg.CR_Termina()
        Exit Function

' Builds the prompt from the error number, its description, the current sTitulo and the SQL held
' in sTabela; error 3, for example, gives text starting "(3)-". Yes resumes at the statement after
' the failing one, and No makes the message the result and leaves through EXIT_PROCEDURE.
TrataErro:
        stMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sTitulo & vbNewLine & _
                sTabela

        If VB6Methods.MsgBox6(stMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack641 = stMsg
            Resume EXIT_PROCEDURE
        End If

    End Function

    Public Function fSvcPack640() As String
        ' oPilha holds return codes in the manner of GoSub and Return: the code pushed before each
        ' GoTo begin names the label to continue at once that statement has run.
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sNomeTabela As String = ""
        Dim iInStr1 As Short, iInStr2 As Short
        Dim sTabela As String = ""
        Dim sTitulo As String = ""
        Dim stMsg As String = ""
        Dim I As Short
        Dim iPrc As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 640"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iPrc = 100
        I = 0

        Call oProg.CR_SetProgresso("Verificação", iPrc * 1)

        VB6Methods.DoEvents6()

        ' Must come before any CREATE text is built, because the class 1 branch below appends
        ' gsTSINDEX and gsTSDADOS.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack640 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The table is created only when absent, so running the step again changes nothing; when
        ' the table already exists, flow falls through to JUMP_OVER and returns empty.
        If Not fSeJaExisteTabela("CST_FICHAFREQ") Then
            sTitulo = "Criando CST_FICHAFREQ"

            ' mTableComplemento sits between CREATE and TABLE. The Access branch in begin searches
            ' for this same prefix to recover the table name.
            sTabela = "CREATE " & mTableComplemento & " TABLE CST_FICHAFREQ ("
            sTabela = sTabela & "NroEstacao " & fTpDado(4, 0, True, 0) '____________ 4, 0, Obrigatório -> Identificação da Estação que o evento teve origem 
            sTabela = sTabela & "CodPessoa " & fTpDado(4, 0, True, 0) '____________ 4, 0, Obrigatório -> Codigo da pessoa -> chave primária 
            sTabela = sTabela & "Data " & fTpDado(8, 0, True, 0) '_________________ 8, 0, Obrigatório -> Data da possivel alteração, ja que não eh controle de horário. Chave Primaria 
            sTabela = sTabela & "Evento " & fTpDado(10, 200, False, 0) '__ 10, 200 -> evento , tamanho -> deve conter o tamanho maximo de caracteres
            ' The key allows at most one row per station, person and date.
            sTabela = sTabela & "Primary Key(NroEstacao, CodPessoa, Data)"
            ' For class 1 the primary key index and the table data go into the tablespaces
            ' collected above; other classes only close the column list.
            If mClasseBD = 1 Then
                sTabela = sTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sTabela = sTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sTabela = sTabela & ")"
            End If

            ' Code 1 sends begin on to JUMP_OVER after the CREATE runs.
            oPilha.Push(1)

            GoTo begin
        End If

JUMP_OVER:
        ' Reached after the CREATE, or directly when the table already exists.
        fSvcPack640 = ""
EXIT_PROCEDURE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        stMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sTitulo & vbNewLine & _
                sTabela

        If VB6Methods.MsgBox6(stMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack640 = stMsg
            Resume EXIT_PROCEDURE
        End If
' Shared execution block, reachable only by GoTo, since both branches of TrataErro end in Resume
' and never fall through to it. sTabela is passed to AtualizaPostgres before mHdlADO executes it.
begin:
        Call AtualizaPostgres(sTabela)

        mHdlADO.Execute(sTabela)

        ' Only CREATE statements contain the searched prefix; for any other SQL, InStr returns 0
        ' and the sSetPermiteStrNula call is skipped.
        If mClasseBD = 0 Then 'Access
            iInStr1 = InStr(sTabela, "CREATE " & mTableComplemento & " TABLE")
            If iInStr1 <> 0 Then
                iInStr2 = InStr(sTabela, "(")
                ' The name is cut from the end of the matched CREATE ... TABLE text up to just
                ' before the first "(". Trim removes surrounding spaces. It follows the length of
                ' the text before the name.
                sNomeTabela = Trim(Mid(sTabela, iInStr1 + Len("CREATE " & mTableComplemento & " TABLE"), iInStr2 - iInStr1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        I = I + 1
        ' iInStr1 is reused to receive the return value of CR_SetProgresso once the name
        ' extraction is done.
        iInStr1 = oProg.CR_SetProgresso(sTitulo, I * iPrc)

        VB6Methods.DoEvents6()
        ' Stack.Pop throws on an empty stack, so the count is checked first, and error 3 is raised
        ' instead, the VB number for Return without GoSub, which lands in TrataErro.
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Only code 1 is pushed in this function, so the only continuation is JUMP_OVER.
        Select Case oPilha.Pop
            Case 1
                GoTo JUMP_OVER
        End Select

    End Function

    Public Function fSvcPack619() As String
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sNomeTabela As String = ""
        Dim iInStr1 As Short, iInStr2 As Short
        Dim sTabela As String = ""
        Dim sTitulo As String = ""
        Dim stMsg As String = ""
        Dim I As Short
        Dim iPrc As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 619"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iPrc = 100
        I = 0

        Call oProg.CR_SetProgresso("Verificação", iPrc * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack619 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Created only when missing, just as in the step above; rows are unique per person,
        ' supervisor and change date through the named constraint PK_HISTCHF.
        If Not fSeJaExisteTabela("HIST_CHEFIAS") Then
            sTitulo = "Criando HIST_CHEFIAS"

            sTabela = "CREATE " & mTableComplemento & " TABLE HIST_CHEFIAS ("
            sTabela = sTabela & "CodPessoa " & fTpDado(4, 0, True, 0) '___________ 4, 0, Not Null -> identificador do colaborador
            sTabela = sTabela & "CodPessoaSuperv " & fTpDado(4, 0, True, 0) '______ 4, 0, Not Null -> identificador da pessoa superior
            sTabela = sTabela & "DataAlteracao " & fTpDado(8, 0, True, 0) '________ 8, 0, Not Null -> Data da mudança, pois não se tem controle dentro do soc_pessoa 
            sTabela = sTabela & "CodEmpresaSuperv " & fTpDado(10, 3, False, 0) '_ 10, 3, chave estrangeira -> chave estrangeira para controle dqa Empresa
            sTabela = sTabela & "NroFilialSuperv " & fTpDado(4, 0, False, 0) '______ 4, 0, chave estrangeira -> chave estrangeira para controle de lotação
            sTabela = sTabela & " CONSTRAINT PK_HISTCHF "
            sTabela = sTabela & " Primary Key(CodPessoa,CodPessoaSuperv,DataAlteracao)"
            ' Same tablespace placement as above. Other database classes get a plain closing
            ' parenthesis.
            If mClasseBD = 1 Then
                sTabela = sTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sTabela = sTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sTabela = sTabela & ")"
            End If

            ' Code 1 returns to JUMP_OVER after the CREATE.
            oPilha.Push(1)

            GoTo begin
        End If

JUMP_OVER:
        fSvcPack619 = ""
EXIT_PROCEDURE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        stMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sTitulo & vbNewLine & _
                sTabela

        If VB6Methods.MsgBox6(stMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack619 = stMsg
            Resume EXIT_PROCEDURE
        End If
begin:
        Call AtualizaPostgres(sTabela)

        mHdlADO.Execute(sTabela)

        If mClasseBD = 0 Then 'Access
            iInStr1 = InStr(sTabela, "CREATE " & mTableComplemento & " TABLE")
            If iInStr1 <> 0 Then
                iInStr2 = InStr(sTabela, "(")
                ' Worked example: if the matched prefix is 14 characters long and starts at
                ' position 1, the text continues " HIST_CHEFIAS (" with "(" at position 29. Mid
                ' then takes 29 - 1 - 14 = 14 characters from position 15, giving " HIST_CHEFIAS
                ' ", and Trim leaves HIST_CHEFIAS.
                sNomeTabela = Trim(Mid(sTabela, iInStr1 + Len("CREATE " & mTableComplemento & " TABLE"), iInStr2 - iInStr1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' With one statement and iPrc at 100, the bar reaches 100 after the CREATE.
        I = I + 1
        iInStr1 = oProg.CR_SetProgresso(sTitulo, I * iPrc)

        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case oPilha.Pop
            Case 1
                GoTo JUMP_OVER
        End Select

    End Function

    Public Function fSvcPack620() As String
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sNomeTabela As String = ""
        Dim iInStr1 As Short, iInStr2 As Short
        Dim sTabela As String = ""
        Dim sTitulo As String = ""
        Dim stMsg As String = ""
        Dim I As Short
        Dim iPrc As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 620"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Three statements are planned (CREATE, DELETE, INSERT), so each adds a third, and the bar
        ' reads about 33.3, 66.7 and 100 after each one. The initial Verificação call already
        ' shows the first third.
        iPrc = 100 / 3
        I = 0

        Call oProg.CR_SetProgresso("Verificação", iPrc * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack620 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' When the table already exists, flow goes straight to JUMP_OVER, so the DELETE and INSERT
        ' on SIS_CONTROLE_SERVICO run only in the call that creates the table.
        If Not fSeJaExisteTabela("CST_LOTACAO_SINDICATO_MO") Then
            sTitulo = "Criando CST_LOTACAO_SINDICATO_MO"

            sTabela = "CREATE " & mTableComplemento & " TABLE CST_LOTACAO_SINDICATO_MO "
            sTabela = sTabela & "("
            sTabela = sTabela & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0) '_ 10, 3, Obrigatório-> Chave estrangeira para empresas.
            sTabela = sTabela & "CodLotacao " & fTpDado(10, 17, True, 0) '______ 10, 17, Obrigatório-> Chave Estrangeira para lotação administrativa
            sTabela = sTabela & "CodSindicato " & fTpDado(10, 3, True, 0) '_____ 10, 3, Obrigatório-> Chave Estrangeira para sindicatos
            sTabela = sTabela & "CodMO " & fTpDado(10, 2, True, 0) '____________ 10, 02, Obrigatório-> Chave Estrangeira para mao de obra
            sTabela = sTabela & "CONSTRAINT PK_LOT_SDT_MO "
            sTabela = sTabela & "PRIMARY KEY(CodEmpresaLotacao, CodLotacao, CodSindicato, CodMO)"
            If mClasseBD = 1 Then
                sTabela = sTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sTabela = sTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sTabela = sTabela & ")"
            End If

            ' Chain of codes: 1 leads to JUMP_OVER0 (DELETE), 2 to JUMP_OVER1 (INSERT) and 3 to
            ' JUMP_OVER (finish).
            oPilha.Push(1)

            GoTo begin
        Else
            GoTo JUMP_OVER
        End If

JUMP_OVER0:
        ' Removing any row for version '7770' and service 620 first keeps the INSERT below from
        ' adding a second row with that pair. sTitulo is not changed for this statement or the
        ' INSERT, so the progress text and any error text still show the CREATE title.
        sTabela = "DELETE FROM SIS_CONTROLE_SERVICO " & _
                  "WHERE Versao = '7770' AND NroServico = 620"
        oPilha.Push(2)
        GoTo begin
JUMP_OVER1:
        ' No column list is given, so the values fill the table's columns by position: version
        ' text, service number, then the date.
        sTabela = "INSERT INTO SIS_CONTROLE_SERVICO"
        sTabela = sTabela & " VALUES "
        sTabela = sTabela & "("
        sTabela = sTabela & "'7770'"
        sTabela = sTabela & ",620"
        ' Today is formatted as day/month/year and passed to oLib together with mClasseBD to build
        ' the date value for the row.
        sTabela = sTabela & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sTabela = sTabela & ")"
        oPilha.Push(3)
        GoTo begin
JUMP_OVER:
        ' Sets 100 explicitly, which also covers the path that skipped all three statements and
        ' left the bar at the first third.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack620 = ""
EXIT_PROCEDURE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        stMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sTitulo & vbNewLine & _
                sTabela

        If VB6Methods.MsgBox6(stMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack620 = stMsg
            Resume EXIT_PROCEDURE
        End If
begin:
        Call AtualizaPostgres(sTabela)

        mHdlADO.Execute(sTabela)

        If mClasseBD = 0 Then 'Access
            iInStr1 = InStr(sTabela, "CREATE " & mTableComplemento & " TABLE")
            If iInStr1 <> 0 Then
                iInStr2 = InStr(sTabela, "(")
                sNomeTabela = Trim(Mid(sTabela, iInStr1 + Len("CREATE " & mTableComplemento & " TABLE"), iInStr2 - iInStr1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        I = I + 1
        iInStr1 = oProg.CR_SetProgresso(sTitulo, I * iPrc)

        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped code picks the next statement; only codes 1 to 3 are ever pushed here.
        Select Case oPilha.Pop
            Case 1
                GoTo JUMP_OVER0
            Case 2
                GoTo JUMP_OVER1
            Case 3
                GoTo JUMP_OVER
        End Select
    End Function

    Public Function fSvcPack621() As String
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sNomeTabela As String = ""
        Dim iInStr1 As Short, iInStr2 As Short
        Dim sTabela As String = ""
        Dim sTitulo As String = ""
        Dim stMsg As String = ""
        Dim I As Short
        Dim iPrc As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 621"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Two statements (DROP, then CREATE), so each adds 50.
        iPrc = 100 / 2
        I = 0

        Call oProg.CR_SetProgresso("Verificação", iPrc * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack621 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The DROP runs on every call, so any rows already in the table are discarded before it is
        ' rebuilt with the columns below. If the DROP fails, for example because the table is
        ' absent, the error prompt appears; answering Yes resumes after Execute inside begin, and
        ' the stack still leads to JUMP_OVER.
        sTitulo = "Removendo PES_SOLICITACAO_MOVIMENTO"
        sTabela = "DROP TABLE PES_SOLICITACAO_MOVIMENTO "
        oPilha.Push(1)

        GoTo begin
JUMP_OVER:
        ' After a successful DROP the table is absent and the CREATE runs. If the DROP failed and
        ' the table still exists, flow goes to JUMP_OVER2 without recreating it.
        If Not fSeJaExisteTabela("PES_SOLICITACAO_MOVIMENTO") Then
            sTitulo = "Criando PES_SOLICITACAO_MOVIMENTO"

            sTabela = "CREATE " & mTableComplemento & " TABLE PES_SOLICITACAO_MOVIMENTO "
            sTabela = sTabela & "("
            sTabela = sTabela & "CodSolicitante " & fTpDado(4, 0, True, 0) '___________ 4, 0, Obrigatório -> Chave Estrangeira com SOC_PESSOA -> identifica quem cadastrou a solicitação
            sTabela = sTabela & "CodPessoaMov " & fTpDado(4, 0, True, 0) '_____________ 4, 0, Obrigatório -> Chave Estrangeira com SOC_PESSOA -> identifica o colaborador que terá a movimentação
            sTabela = sTabela & "NroSolicitacao " & fTpDado(4, 0, True, 0) '__________ 4, 0, Obrigatório -> Numero sequencial da solicitação, controlado pelo sis_numerador, 
            sTabela = sTabela & "DataInclusao " & fTpDado(8, 0, False, 0) '_______________ 8, 0, Data da criação da solicitação (Gerada automaticamente)
            sTabela = sTabela & "Justificativa1 " & fTpDado(10, 250, False, 0) '_____ 10,250, Justificativa de criação da movimentação
            sTabela = sTabela & "Justificativa2 " & fTpDado(10, 250, False, 0) '_____ 10,250, Justificativa de criação da movimentação
            sTabela = sTabela & "Justificativa3 " & fTpDado(10, 250, False, 0) '_____ 10,250, Justificativa de criação da movimentação
            sTabela = sTabela & "Justificativa4 " & fTpDado(10, 250, False, 0) '_____ 10, 250, Justificativa de criação da movimentação 
            sTabela = sTabela & "OrigemSolicitacao " & fTpDado(3, 0, False, 0) '________ 3, 0, identifica a origem da solicitação
            sTabela = sTabela & "ObservacaoSolic1 " & fTpDado(10, 250, False, 0) '__ 10, 250, Obsevação da origem da solicitação
            sTabela = sTabela & "ObservacaoSolic2 " & fTpDado(10, 250, False, 0) '__ 10, 250, Obsevação da origem da solicitação
            sTabela = sTabela & "ObservacaoSolic3 " & fTpDado(10, 250, False, 0) '__ 10, 250, Obsevação da origem da solicitação
            sTabela = sTabela & "ObservacaoSolic4 " & fTpDado(10, 250, False, 0) '__ 10, 250, Obsevação da origem da solicitação
            sTabela = sTabela & "CodAprovador " & fTpDado(4, 0, False, 0) '______ 4, 0, Chave Estrangeira -> com soc_pessoa pessoa que aprovaou
            sTabela = sTabela & "DataAprovacao " & fTpDado(8, 0, False, 0) '_____ 8, 0, Data da confirmação das movimentacoes
            sTabela = sTabela & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0) '__ 10, 250, Caso haja informações sobre a aprovação
            sTabela = sTabela & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0) '__ 10, 250, Caso haja informações sobre a aprovação
            sTabela = sTabela & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0) '__ 10, 250, Observação sobre a aprovação
            sTabela = sTabela & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0) '__ 10, 250, Observação sobre a aprovação
            sTabela = sTabela & "Situacao " & fTpDado(3, 0, False, 0) '_________ 3, 0, Determina em qual situação dentro do fluxo de aprovação se encontra (Cadastrado, Aprovado, Enviado, erros)
            sTabela = sTabela & "CodEmpresaDestino " & fTpDado(10, 3, False, 0) '___ 10, 3
            sTabela = sTabela & "NroFilialDestino " & fTpDado(3, 0, False, 0) ' 3, 0
            sTabela = sTabela & "CodLotacDestino " & fTpDado(10, 17, False, 0) ' 10, 17
            sTabela = sTabela & "CodHorarioDestino " & fTpDado(10, 8, False, 0) '10, 8
            sTabela = sTabela & "CodGPRSDestino " & fTpDado(3, 0, False, 0) '_____ 3, 0
            sTabela = sTabela & "CONSTRAINT PK_SOLICMOV "
            ' The key combines requester, person moved and request number.
            sTabela = sTabela & "PRIMARY KEY(CodSolicitante, CodPessoaMov, NroSolicitacao)"
            ' Class 1 places the key index and the data in the tablespaces asked for at the start.
            If mClasseBD = 1 Then
                sTabela = sTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sTabela = sTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sTabela = sTabela & ")"
            End If

            ' Code 2 sends begin on to JUMP_OVER2 after the CREATE runs.
            oPilha.Push(2)

            GoTo begin
        Else
            GoTo JUMP_OVER2
        End If

JUMP_OVER2:
        ' Forces 100 also on the path that skipped the CREATE, where only the DROP's 50 had been
        ' shown.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack621 = ""
EXIT_PROCEDURE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        stMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sTitulo & vbNewLine & _
                sTabela

        If VB6Methods.MsgBox6(stMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            ' An abort returns the message with the failing SQL, so the caller can tell whether
            ' the DROP or the CREATE stopped.
            fSvcPack621 = stMsg
            Resume EXIT_PROCEDURE
        End If
begin:
        Call AtualizaPostgres(sTabela)

        mHdlADO.Execute(sTabela)

        If mClasseBD = 0 Then 'Access
            iInStr1 = InStr(sTabela, "CREATE " & mTableComplemento & " TABLE")
            If iInStr1 <> 0 Then
                iInStr2 = InStr(sTabela, "(")
                ' Runs only for the CREATE; the DROP text has no CREATE prefix, so InStr returns 0
                ' for it.
                sNomeTabela = Trim(Mid(sTabela, iInStr1 + Len("CREATE " & mTableComplemento & " TABLE"), iInStr2 - iInStr1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        I = I + 1
        iInStr1 = oProg.CR_SetProgresso(sTitulo, I * iPrc)

        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 follows the DROP and code 2 follows the CREATE.
        Select Case oPilha.Pop
            Case 1
                GoTo JUMP_OVER
            Case 2
                GoTo JUMP_OVER2
        End Select
    End Function

End Module
