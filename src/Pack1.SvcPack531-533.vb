' Three schema update routines each bring the database up to one level: they test whether a table
' or column exists, build a CREATE TABLE or ALTER TABLE statement, and run it through a shared Msg
' block. Each step pushes a return code on the local mModulo stack and jumps to Msg. Msg passes
' the SQL to AtualizaPostgres and mHdlADO, applies sSetPermiteStrNula to new tables when mClasseBD
' is 0, and advances the oProg progress bar. It then pops the code to jump back to the next step.
' fSvcPack532 and fSvcPack533 skip any step whose checked object already exists, while fSvcPack531
' rebuilds its table on every call. Each routine returns an empty string on success or the error
' text when the user stops after a failure.
Imports VBLibrary

Partial Module Pack1
' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
Private Const tpDadoInteiro As Short = 3
Private Const tpDadoLong As Short = 4
Private Const tpDadoDecimal As Short = 7
Private Const tpDadoData As Short = 8
Private Const tpDadoCaracter As Short = 10
' Return codes pushed on mModulo; each must differ, since the Select Case on the popped code
' picks the label to go back to.
Private Const vbFunctionCode1 As Integer = 1
Private Const vbFunctionCode2 As Integer = 2
Private Const vbFunctionCode3 As Integer = 3
Private Const vbFunctionCode4 As Integer = 4
Private Const vbFunctionCode5 As Integer = 5
Private Const vbFunctionCode6 As Integer = 6
Private Const vbFunctionCode7 As Integer = 7
Private Const vbFunctionCode8 As Integer = 8
Private Const vbFunctionCode9 As Integer = 9
Private Const vbFunctionCode10 As Integer = 10

''' <summary>
''' Always rebuilds CPA_IMAGEM_PONTO: an existing table is dropped along with its rows, then created
''' again with a key on CodPessoa, Competencia and Indice. With pcPercProg at 100, the single
''' executed step moves the bar straight to 100.
''' </summary>
Public Function fSvcPack531() As String
    ' Holds the return codes for the Msg block; being local, it starts empty on each call, and
    ' each code pushed here is popped once by the Select Case at the end of Msg.
    Dim mModulo As New Stack(Of Integer)
' From here any runtime error jumps to TrataErro, which lets the user resume at the statement
' after the failing one or stop with the error text as the result.
On Error GoTo TrataErro

    Dim vSQL As String = ""
    Dim piPosValor As Short
    Dim piPosIni As Short
    Dim psNomeTabela As String = ""
    Dim psMsgErro As String = ""
    Dim psProcesso As String = ""
    Dim piContador As Short
    Dim pcPercProg As Double
    Dim psInc As String = ""
    Dim psAlt As String = ""
    Dim psFP As String = ""
    Dim psAP As String = ""

    With oProg
        .CR_iAtivaGlobal = False
        .CR_iPermiteInterromper = False
        .CR_iTituloJanela = "Atualização 531"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    pcPercProg = 100
    piContador = 0
    ' pcPercProg * 1 shows the first unit for the check stage; in this routine that is already the
    ' full 100.
    Call oProg.CR_SetProgresso("Verificação", pcPercProg * 1)
    VB6Methods.DoEvents6()

    '*******************************************************************************
    ' Exemplo de create table
    '*******************************************************************************
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
        psProcesso = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
            Call oProg.CR_Termina()
            Return "Tablespaces não informadas!"
        End If
    End If

    ' Prepares psAlt, psInc, psAP and psFP, the pieces placed around ALTER TABLE column lists; the
    ' call comes before any statement is built.
    Call InicializaVariaveis(psAlt, psInc, psAP, psFP)

    ' The drop comes first so the CREATE below runs on every call. If the DROP fails and the user
    ' chooses to continue, the table still exists, the next test is False, and the routine reaches
    ' Fim without recreating it.
    If fSeJaExisteTabela("CPA_IMAGEM_PONTO") Then
        mHdlADO.Execute("DROP TABLE CPA_IMAGEM_PONTO")
    End If

    If Not fSeJaExisteTabela("CPA_IMAGEM_PONTO") Then
        psProcesso = "Criando CPA_IMAGEM_PONTO"
        ' The double space before the table name does not disturb the name extraction in Msg,
        ' which trims the text it cuts out.
        vSQL = "CREATE " & mTableComplemento & " TABLE  CPA_IMAGEM_PONTO ("
        ' Columns passing True as the third fTpDado argument are exactly the ones listed later in
        ' the primary key, here CodPessoa, Competencia and Indice.
        vSQL = vSQL & "CodPessoa " & fTpDado(tpDadoLong, 0, True)
        vSQL = vSQL & "Competencia " & fTpDado(tpDadoLong, 0, True)
        vSQL = vSQL & "Indice " & fTpDado(tpDadoInteiro, 0, True)
        vSQL = vSQL & "Processado " & fTpDado(tpDadoInteiro)
        vSQL = vSQL & "DataMarcada " & fTpDado(tpDadoData)
        vSQL = vSQL & "CodHorario " & fTpDado(tpDadoCaracter, 8)
        vSQL = vSQL & "T1Entrada " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "T1Saida " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "T2Entrada " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "T2Saida " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "TEEntrada " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "TESaida " & fTpDado(tpDadoCaracter, 4)
        vSQL = vSQL & "Controle " & fTpDado(tpDadoCaracter, 6)
        vSQL = vSQL & "Ciclo " & fTpDado(tpDadoInteiro)

        ' The constraint text is appended directly after the last column's fTpDado output, with no
        ' separator added here.
        vSQL = vSQL & "Constraint PK_IMG_PONTO "
        vSQL = vSQL & "Primary Key(CodPessoa,Competencia,Indice)"
        ' For mClasseBD 1, the key index and the table go into the tablespaces checked above; any
        ' other value gets only the closing parenthesis.
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        ' Code 1 makes Msg jump back to Fim once the statement has run.
        mModulo.Push(vbFunctionCode1)
        GoTo Msg
    End If

' Reached after the last step, or directly when there is nothing to do; it forces the bar to 100
' and reports success with an empty result.
Fim:
    Call oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack531 = ""
' Common exit for success and for a stop after an error, so CR_Termina runs once on either path.
Sair:
    Call oProg.CR_Termina()
    Exit Function
TrataErro:
    ' The message carries the error number, the step name and the full SQL text, so the failing
    ' statement shows in the prompt.
    psMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
       "Processo: " & psProcesso & vbCrLf & vSQL
    If VB6Methods.MsgBox6(psMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
        ' Resume Next continues at the statement after the one that failed, so a failed Execute
        ' inside Msg still reaches the stack pop and the routine goes on.
        Resume Next
    End If
    fSvcPack531 = psMsgErro
    ' Answering No keeps psMsgErro as the result and leaves through Sair, skipping Fim, so the
    ' caller gets the error text instead of an empty string.
    Resume Sair
' Entered only by GoTo after a return code is pushed, never by falling through, because the code
' above ends in Exit Function or a Resume.
Msg:
    Call AtualizaPostgres(vSQL)

    mHdlADO.Execute(vSQL)
    ' This runs only for mClasseBD = 0 and only for CREATE TABLE statements; ALTER statements find
    ' no match and skip it. The table name is cut from vSQL from the end of the prefix up to the first
    ' opening parenthesis, so the CREATE prefix must keep its current form.
    If mClasseBD = 0 Then
        piPosValor = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
        If piPosValor Then
            piPosIni = InStr(vSQL, "(")
            ' For example, if the prefix starts at position 1, is 14 characters long, and the
            ' first parenthesis is at 28, Mid starts at 15 and takes 28 - 1 - 14 = 13 characters.
            ' That is the name with its surrounding spaces, which Trim removes.
            psNomeTabela = Trim(Mid(vSQL, piPosValor + Len("CREATE " & mTableComplemento & " TABLE"), piPosIni - piPosValor - Len("CREATE " & mTableComplemento & " TABLE")))
            Call sSetPermiteStrNula(psNomeTabela)
        End If
    End If

    ' piContador counts only statements that ran, and the bar shows piContador * pcPercProg; here
    ' one run gives 1 * 100 = 100.
    piContador = piContador + 1
    ' piPosValor is reused only to receive the return of CR_SetProgresso; its search result is no
    ' longer needed at this point.
    piPosValor = oProg.CR_SetProgresso(psProcesso, piContador * pcPercProg)
    VB6Methods.DoEvents6()

    ' An empty stack means Msg was reached with no pushed code; raising an error sends that case
    ' to TrataErro instead of popping an empty stack.
    If mModulo.Count = 0 Then Err.Raise(3)

    ' Only code 1 is pushed in this routine, so the only way back is to Fim.
    Select Case mModulo.Pop()
       Case vbFunctionCode1 : GoTo Fim
    End Select
End Function
''' <summary>
''' Adds the DiasUteis integer column to BXD_BAIXADA when it is missing. If the column is present,
''' no SQL runs and the routine goes straight to Fim with an empty result.
''' </summary>
Public Function fSvcPack532() As String
    Dim mModulo As New Stack(Of Integer)
On Error GoTo TrataErro

    Dim vSQL As String = ""
    Dim piPosValor As Short
    Dim piPosIni As Short
    Dim psNomeTabela As String = ""
    Dim psMsgErro As String = ""
    Dim psProcesso As String = ""
    Dim piContador As Short
    Dim pcPercProg As Double
    Dim psInc As String = ""
    Dim psAlt As String = ""
    Dim psFP As String = ""
    Dim psAP As String = ""

    With oProg
        .CR_iAtivaGlobal = False
        .CR_iPermiteInterromper = False
        .CR_iTituloJanela = "Atualização 532"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    pcPercProg = 100
    piContador = 0
    Call oProg.CR_SetProgresso("Verificação", pcPercProg * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
        psProcesso = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
            Call oProg.CR_Termina()
            Return "Tablespaces não informadas!"
        End If
    End If

    Call InicializaVariaveis(psAlt, psInc, psAP, psFP)


    If Not fSeJaExisteColuna("BXD_BAIXADA", "DiasUteis") Then
        psProcesso = "Alterando BXD_BAIXADA"
        ' psInc and psAP open the column list and psFP closes it; their text comes from
        ' InicializaVariaveis, not from this routine.
        vSQL = "ALTER TABLE BXD_BAIXADA" & psInc & psAP
        ' This single added column passes 2 as the last fTpDado argument. The multi-column ALTERs
        ' in fSvcPack533 pass 3 for each column but the last, and 4 for the last.
        vSQL = vSQL & "DiasUteis " & fTpDado(tpDadoInteiro, 0, False, 2)
        vSQL = vSQL & psFP
        mModulo.Push(vbFunctionCode1)
        GoTo Msg
    End If

Fim:
    Call oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack532 = ""
Sair:
    Call oProg.CR_Termina()
    Exit Function
TrataErro:
    psMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
       "Processo: " & psProcesso & vbCrLf & vSQL
    If VB6Methods.MsgBox6(psMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
        Resume Next
    End If
    fSvcPack532 = psMsgErro
    Resume Sair
Msg:
    Call AtualizaPostgres(vSQL)

    mHdlADO.Execute(vSQL)
    If mClasseBD = 0 Then
        piPosValor = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
        If piPosValor Then
            piPosIni = InStr(vSQL, "(")
            psNomeTabela = Trim(Mid(vSQL, piPosValor + Len("CREATE " & mTableComplemento & " TABLE"), piPosIni - piPosValor - Len("CREATE " & mTableComplemento & " TABLE")))
            Call sSetPermiteStrNula(psNomeTabela)
        End If
    End If

    ' One executed step times a pcPercProg of 100 sets the bar to 100 before Fim sets it again.
    piContador = piContador + 1
    piPosValor = oProg.CR_SetProgresso(psProcesso, piContador * pcPercProg)
    VB6Methods.DoEvents6()

    If mModulo.Count = 0 Then Err.Raise(3)

    ' Code 1, the only one pushed here, returns to Fim.
    Select Case mModulo.Pop()
       Case vbFunctionCode1 : GoTo Fim
    End Select
End Function
''' <summary>
''' Runs ten steps in a fixed order. Three ALTERs add text columns to CPJ_ADVOGADO, CPJ_JUIZ and
''' CPJ_TIPO_FASE. Five CREATE TABLEs follow, then an ALTER on CPJ_PROCESSO and a last CREATE for
''' CPJ_PROCESSO_PRAZO. Each step checks one table or column and is skipped when that object exists.
''' </summary>
Public Function fSvcPack533() As String
    Dim mModulo As New Stack(Of Integer)
On Error GoTo TrataErro

    Dim vSQL As String = ""
    Dim piPosValor As Short
    Dim piPosIni As Short
    Dim psNomeTabela As String = ""
    Dim psMsgErro As String = ""
    Dim psProcesso As String = ""
    Dim piContador As Short
    Dim pcPercProg As Double
    Dim psInc As String = ""
    Dim psAlt As String = ""
    Dim psFP As String = ""
    Dim psAP As String = ""

    With oProg
        .CR_iAtivaGlobal = False
        .CR_iPermiteInterromper = False
        .CR_iTituloJanela = "Atualização 533"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' pcPercProg is 100 / 10 = 10, one tenth of the bar per step. Verificação shows 10, and if,
    ' for instance, three steps run, the bar reaches 30 before Fim sets 100.
    pcPercProg = 100 / 10
    piContador = 0
    Call oProg.CR_SetProgresso("Verificação", pcPercProg * 1)
    VB6Methods.DoEvents6()

    '*******************************************************************************
    ' Exemplo de create table
    '*******************************************************************************
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
        psProcesso = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
            Call oProg.CR_Termina()
            Return "Tablespaces não informadas!"
        End If
    End If

    Call InicializaVariaveis(psAlt, psInc, psAP, psFP)

    '*********************************
    'SBN 808980
    If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Observacao1") Then
        psProcesso = "Alterando CPJ_ADVOGADO"
        vSQL = "ALTER TABLE CPJ_ADVOGADO" & psInc & psAP
        vSQL = vSQL & "Observacao1 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao2 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao3 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao4 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao5 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao6 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao7 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao8 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao9 " & fTpDado(tpDadoCaracter, 250, False, 3)
        ' The last column passes 4 where the others pass 3, a pattern every multi-column ALTER in
        ' this routine follows.
        vSQL = vSQL & "Observacao10 " & fTpDado(tpDadoCaracter, 250, False, 4)
        vSQL = vSQL & psFP
        ' Code 1 brings Msg back to Passo1; each step pushes the code whose label follows it.
        mModulo.Push(vbFunctionCode1)
        GoTo Msg
    End If

' Each Passo label is both the fall-through point when the previous object already exists and the
' target Msg jumps to after running the previous step.
Passo1:
    If Not fSeJaExisteColuna("CPJ_JUIZ", "Observacao1") Then
        psProcesso = "Alterando CPJ_JUIZ"
        vSQL = "ALTER TABLE CPJ_JUIZ" & psInc & psAP
        vSQL = vSQL & "Observacao1 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao2 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao3 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao4 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao5 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao6 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao7 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao8 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao9 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao10 " & fTpDado(tpDadoCaracter, 250, False, 4)
        vSQL = vSQL & psFP
        mModulo.Push(vbFunctionCode2)
        GoTo Msg
    End If

Passo2:
    ' Only CodInstancia is checked, though the statement also adds ten Observacao columns.
    If Not fSeJaExisteColuna("CPJ_TIPO_FASE", "CodInstancia") Then
        psProcesso = "Alterando CPJ_TIPO_FASE"
        vSQL = "ALTER TABLE CPJ_TIPO_FASE" & psInc & psAP
        vSQL = vSQL & "CodInstancia " & fTpDado(tpDadoCaracter, 10, False, 3)
        vSQL = vSQL & "Observacao1 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao2 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao3 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao4 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao5 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao6 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao7 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao8 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao9 " & fTpDado(tpDadoCaracter, 250, False, 3)
        vSQL = vSQL & "Observacao10 " & fTpDado(tpDadoCaracter, 250, False, 4)
        vSQL = vSQL & psFP
        mModulo.Push(vbFunctionCode3)
        GoTo Msg
    End If

Passo3:
    If Not fSeJaExisteTabela("PROCPED") Then
        psProcesso = "Criando PROCPED"
        vSQL = "CREATE " & mTableComplemento & " TABLE PROCPED ("
        ' cadCodDetAssunto alone forms the key. PROCPED, INSTFASE, PRAZOSPD and STATUSPD share
        ' this layout, except that PROCPED's cadDenominacao is 100 rather than 50 and PRAZOSPD
        ' adds cadPrazo.
        vSQL = vSQL & "cadCodDetAssunto " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "cadDenominacao " & fTpDado(tpDadoCaracter, 100)
        vSQL = vSQL & "cadReserva " & fTpDado(tpDadoCaracter, 20)
        vSQL = vSQL & "Constraint PK_PROCPED "
        vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        mModulo.Push(vbFunctionCode4)
        GoTo Msg
    End If

Passo4:
    If Not fSeJaExisteTabela("INSTFASE") Then
        psProcesso = "Criando INSTFASE"
        vSQL = "CREATE " & mTableComplemento & " TABLE INSTFASE ("
        vSQL = vSQL & "cadCodDetAssunto " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "cadDenominacao " & fTpDado(tpDadoCaracter, 50)
        vSQL = vSQL & "cadReserva " & fTpDado(tpDadoCaracter, 20)
        vSQL = vSQL & "Constraint PK_INSTFASE "
        vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        mModulo.Push(vbFunctionCode5)
        GoTo Msg
    End If

Passo5:
    If Not fSeJaExisteTabela("CPJ_PROCESSO_PEDIDO") Then
        psProcesso = "Criando CPJ_PROCESSO_PEDIDO"
        vSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_PEDIDO ("
        ' Processo and codPedido both pass True and form the two-column key declared below.
        vSQL = vSQL & "Processo " & fTpDado(tpDadoCaracter, 30, True)
        vSQL = vSQL & "codPedido " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "ValorEstimado " & fTpDado(tpDadoDecimal)
        vSQL = vSQL & "Status " & fTpDado(tpDadoCaracter, 10)
        vSQL = vSQL & "Observacao1 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao2 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao3 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao4 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao5 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao6 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao7 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao8 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao9 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Observacao10 " & fTpDado(tpDadoCaracter, 250)
        vSQL = vSQL & "Constraint PK_PROC_PED "
        vSQL = vSQL & "Primary Key(Processo, codPedido)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        mModulo.Push(vbFunctionCode6)
        GoTo Msg
    End If

Passo6:
    If Not fSeJaExisteTabela("PRAZOSPD") Then
        psProcesso = "Criando PRAZOSPD"
        vSQL = "CREATE " & mTableComplemento & " TABLE PRAZOSPD ("
        vSQL = vSQL & "cadCodDetAssunto " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "cadDenominacao " & fTpDado(tpDadoCaracter, 50)
        vSQL = vSQL & "cadReserva " & fTpDado(tpDadoCaracter, 20)
        vSQL = vSQL & "cadPrazo " & fTpDado(tpDadoCaracter, 10)
        vSQL = vSQL & "Constraint PK_PRAZOSPD "
        vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        mModulo.Push(vbFunctionCode7)
        GoTo Msg
    End If

Passo7:
    If Not fSeJaExisteTabela("STATUSPD") Then
        psProcesso = "Criando STATUSPD"
        vSQL = "CREATE " & mTableComplemento & " TABLE STATUSPD ("
        vSQL = vSQL & "cadCodDetAssunto " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "cadDenominacao " & fTpDado(tpDadoCaracter, 50)
        vSQL = vSQL & "cadReserva " & fTpDado(tpDadoCaracter, 20)
        vSQL = vSQL & "Constraint PK_STATUSPD "
        vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        mModulo.Push(vbFunctionCode8)
        GoTo Msg
    End If

    '*********************************
    'SBN 818673
Passo8:
    ' Only TipoSituacao is checked before all five columns are added; ValorEstimPedido, the
    ' decimal one, ends the list and carries the 4.
    If Not fSeJaExisteColuna("CPJ_PROCESSO", "TipoSituacao") Then
        psProcesso = "Alterando CPJ_PROCESSO"
        vSQL = "ALTER TABLE CPJ_PROCESSO" & psInc & psAP
        vSQL = vSQL & "TipoSituacao " & fTpDado(tpDadoInteiro, 0, False, 3)
        vSQL = vSQL & "TipoProbabilidade " & fTpDado(tpDadoInteiro, 0, False, 3)
        vSQL = vSQL & "TipoIntegracao " & fTpDado(tpDadoInteiro, 0, False, 3)
        vSQL = vSQL & "EventoFuturo " & fTpDado(tpDadoInteiro, 0, False, 3)
        vSQL = vSQL & "ValorEstimPedido " & fTpDado(tpDadoDecimal, 0, False, 4)
        vSQL = vSQL & psFP
        mModulo.Push(vbFunctionCode9)
        GoTo Msg
    End If

    'SBN 858936
Passo9:
    ' Unlike the steps above, this one pushes code 10 and then reaches the GoTo Msg after the If.
    ' An existing table goes straight to Fim instead.
    If Not fSeJaExisteTabela("CPJ_PROCESSO_PRAZO") Then
        psProcesso = "Criando CPJ_PROCESSO_PRAZO"
        vSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_PRAZO ("
        vSQL = vSQL & "CodProcesso " & fTpDado(tpDadoCaracter, 30, True)
        vSQL = vSQL & "TipoFase " & fTpDado(tpDadoInteiro, 0, True)
        vSQL = vSQL & "DataFase " & fTpDado(tpDadoData, 0, True)
        vSQL = vSQL & "CodigoPrazo " & fTpDado(tpDadoCaracter, 10, True)
        vSQL = vSQL & "DataPublicacao " & fTpDado(tpDadoData, 0, True)
        vSQL = vSQL & "DataVencimento " & fTpDado(tpDadoData)
        vSQL = vSQL & "DataProtocolo " & fTpDado(tpDadoData)
        vSQL = vSQL & "Constraint PK_PROC_PRAZO "
        ' The key covers all five columns created with True; DataVencimento and DataProtocolo stay
        ' outside it.
        vSQL = vSQL & "Primary Key(CodProcesso, TipoFase, DataFase, CodigoPrazo, DataPublicacao)"
        If mClasseBD = 1 Then
            vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
        Else
            vSQL = vSQL & ")"
        End If
        ' Code 10 sends Msg to Fim, ending the routine after this statement.
        mModulo.Push(vbFunctionCode10)
    Else
        GoTo Fim
    End If

    'Chegou aqui o SBN foi modificado
    'Ex: campo adicionado a uma tabela, criação de uma tabela, etc
    GoTo Msg

' Reached from Passo9 when CPJ_PROCESSO_PRAZO already exists, or from Msg after code 10.
Fim:
    Call oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack533 = ""
Sair:
    Call oProg.CR_Termina()
    Exit Function
TrataErro:
    psMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
       "Processo: " & psProcesso & vbCrLf & vSQL
    If VB6Methods.MsgBox6(psMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
        ' Continuing after a failed step still counts it on the bar and pops its code, so the next
        ' Passo label is tried.
        Resume Next
    End If
    fSvcPack533 = psMsgErro
    Resume Sair
Msg:
    Call AtualizaPostgres(vSQL)

    mHdlADO.Execute(vSQL)
    ' Of the ten statements, only the six CREATE TABLE ones pass this search and have their name
    ' handed to sSetPermiteStrNula when mClasseBD is 0.
    If mClasseBD = 0 Then
        piPosValor = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
        If piPosValor Then
            piPosIni = InStr(vSQL, "(")
            psNomeTabela = Trim(Mid(vSQL, piPosValor + Len("CREATE " & mTableComplemento & " TABLE"), piPosIni - piPosValor - Len("CREATE " & mTableComplemento & " TABLE")))
            Call sSetPermiteStrNula(psNomeTabela)
        End If
    End If

    piContador = piContador + 1
    piPosValor = oProg.CR_SetProgresso(psProcesso, piContador * pcPercProg)
    VB6Methods.DoEvents6()

    If mModulo.Count = 0 Then Err.Raise(3)

    ' Each popped code maps to the label after the step that pushed it, and code 10 maps to Fim.
    Select Case mModulo.Pop()
        Case vbFunctionCode1 : GoTo Passo1
        Case vbFunctionCode2 : GoTo Passo2
        Case vbFunctionCode3 : GoTo Passo3
        Case vbFunctionCode4 : GoTo Passo4
        Case vbFunctionCode5 : GoTo Passo5
        Case vbFunctionCode6 : GoTo Passo6
        Case vbFunctionCode7 : GoTo Passo7
        Case vbFunctionCode8 : GoTo Passo8
        Case vbFunctionCode9 : GoTo Passo9
        Case vbFunctionCode10 : GoTo Fim
    End Select
End Function
End Module
