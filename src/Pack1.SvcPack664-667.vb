' Schema update steps 664 to 667 each add missing columns or drop and re-create tables, then
' return an empty string on success or an error text on abort. Every step builds one SQL statement
' in ssql, pushes a numeric return code on the local iGoTo stack and jumps to the shared
' LabExecSQL block. That block runs the statement, advances the progress bar, pops the code and
' jumps back to the label after the step, which works like a subroutine call inside one function.
' Oracle tablespace names must be known before any CREATE is built. Errors go to TrataErro, where
' the user chooses to continue or stop.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.CommandTypeEnum
Imports ADODB.ParameterDirectionEnum
Imports ADODB.DataTypeEnum
Imports VBLibrary.VB6Methods

Partial Module Pack1

' Database classes (mClasseBD): 0 Access, 1 Oracle.
Private Enum tBD
    prAccess = 0
    prOracle = 1
End Enum

' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
Private Enum tDados
    InteiroCurto = 3
    Inteiro = 4
    [Decimal] = 7
    Data = 8
    Texto = 10
End Enum

''' <summary>
''' Adds depIdFalecimento and depDtFalecimento to DEPENDENTE in one ALTER statement, but only if
''' depIdFalecimento is absent. The second column is not tested on its own.
''' </summary>
Function fSvcPack664() As String

  'Declaração de variáveis
    Dim ssql As String
    Dim SPos As Short, SPos_parenteses As Short
    Dim sProcesso As String
    Dim sTabela As String
    Dim sResp As String
    Dim mProg As Short
    Dim mProgStep As Double
    Dim sAlt As String, sInc As String, sAP As String, sFP As String
    ' Holds the label code each step pushes before jumping to LabExecSQL. A step pushes exactly
    ' one code, and LabExecSQL pops exactly one, so the stack is empty again after every
    ' statement.
    Dim iGoTo As New Stack(Of Integer) 'Pilha do GoTo

    On Error GoTo TrataErro

    'Inicializando barra de progresso
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 664"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' One statement at most, so a step of 100 fills the bar in a single increment. The
    ' verification call below already shows 100 before anything runs.
    mProgStep = 100
    mProg = 0
    oProg.CR_SetProgresso("Verificação", mProgStep * 1)
    DoEvents6()

    'SetaTablespaces

    If mClasseBD = tBD.prOracle And
  (gsTSDADOS = "" Or gsTSINDEX = "") Then
      ' On Oracle, both tablespace names are needed for CREATE statements. If either is empty, the
      ' modal SPTablespace form asks for them and reports the outcome through gfTSStatus.
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
      ' Without tablespaces the update stops before any SQL runs. The returned message tells the
      ' caller it did not complete.
      If Not (gfTSStatus) Then
        fSvcPack664 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    ' Fills sInc to sFP, which wrap the column list of the ALTER statements. It must run before
    ' those strings are built.
    InicializaVariaveis(sAlt, sInc, sAP, sFP)

'     Atualização de Tabela Existente

    If fSeJaExisteColuna("DEPENDENTE", "depIdFalecimento") = False Then

      sProcesso = "Alterando DEPENDENTE"

            ' The column fragments sit between the sInc and sAP prefix and the sFP suffix, so
            ' those three strings must already hold the values set by InicializaVariaveis.
            ssql = "ALTER TABLE DEPENDENTE" & sInc & sAP
            ssql = ssql & "depIdFalecimento " & fTpDado(tDados.InteiroCurto, 0, False, 3)
            ssql = ssql & "depDtFalecimento " & fTpDado(tDados.Data, 0, False, 4)
            ssql = ssql & sFP

            ' Code 1 sends control back to LabFim, because this is the only step.
            iGoTo.Push(1)
            GoTo LabExecSQL
    End If

' Reached in two ways: by the return jump after the ALTER, or by falling through when the column
' already exists. In both cases the update counts as done.
LabFim:

    'Setando esta atualização como executada
    oProg.CR_SetProgresso("Setando Versão", 100)

    ' An empty result means success to the caller. Any other value is the text of the failure.
    fSvcPack664 = ""

' Every exit path that has started the progress window passes through here, so CR_Termina always
' closes it.
LabSaida:

    oProg.CR_Termina()
    Exit Function

TrataErro:

    ' Builds the message from the error number, the description, the current step name and the
    ' last statement text. The same text becomes the return value if the user declines.
    sResp = "(" & ERR.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      ' Continues with the statement after the one that failed. If Execute fails, for example, the
      ' Access block, progress update and return jump still run, so the update moves on to its
      ' next step.
      Resume Next
    Else
      fSvcPack664 = sResp
      ' Jumps to LabSaida rather than LabFim, so the version step is skipped and the error text is
      ' kept as the result.
      Resume LabSaida
    End If

' Shared by every step, and reached only by GoTo: log the statement, run it, set Access
' permissions, advance progress, then return through the pushed code. The statement is logged
' before it runs, so it is recorded even when Execute fails.
LabExecSQL:
    
    'Registrando log da execução
    AtualizaPostgres(sSQL)
            
    'Executando comando SQL
    mHdlADO.Execute(sSQL)
    
    ' Only CREATE statements contain the searched prefix. For ALTER or DROP statements InStr
    ' returns 0 and this block does nothing.
    If mClasseBD = tBD.prAccess Then
  'Caso Access - setando as permissões
        SPos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
        If SPos Then
            SPos_parenteses = InStr(ssql, "(")
            ' Takes the text from just after the "CREATE … TABLE" prefix up to the first "(" and
            ' trims it. For the CREATE built in fSvcPack666, this yields CES_QL_EXISTENTE_DET_ENC.
            sTabela = Trim(Mid(ssql, SPos + Len("CREATE " & mTableComplemento & " TABLE"), SPos_parenteses - SPos - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If

    'Atualizando barra de progresso
    mProg = mProg + 1
    ' The position is mProg times mProgStep, so the bar reaches 100 only when every possible step
    ' has run.
    SPos = oProg.CR_SetProgresso(sProcesso, mProg * mProgStep)
    DoEvents6()

    'Redirecionando o processo (anti GoTo)
    If iGoTo.Count = 0 Then
    ' An empty stack means LabExecSQL was reached without a pending return code. The raised error
    ' sends control to TrataErro instead of falling out of the function.
    Err.Raise(3)
    End If
        ' Each pushed code maps to exactly one return label. A code with no Case would let control
        ' reach End Function with no result assigned.
        Select Case iGoTo.Pop()
            Case 1
                GoTo LabFim
        End Select

End Function

''' <summary>
''' Adds the Status column to RGL_HISTORICO_HORARIO when it is missing. Flow, progress and error
''' handling are the same as in step 664.
''' </summary>
Function fSvcPack665() As String

  'Declaração de variáveis
    Dim ssql As String
    Dim SPos As Short, SPos_parenteses As Short
    Dim sProcesso As String
    Dim sTabela As String
    Dim sResp As String
    Dim mProg As Short
    Dim mProgStep As Double
    Dim sAlt As String, sInc As String, sAP As String, sFP As String
    Dim iGoTo As New Stack(Of Integer) 'Pilha do GoTo

    On Error GoTo TrataErro

    'Inicializando barra de progresso
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 665"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' Again a single statement, so one increment of 100 completes the bar.
    mProgStep = 100
    mProg = 0
    oProg.CR_SetProgresso("Verificação", mProgStep * 1)
    DoEvents6()

    'SetaTablespaces

    If mClasseBD = tBD.prOracle And
  (gsTSDADOS = "" Or gsTSINDEX = "") Then
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
      If Not (gfTSStatus) Then
        fSvcPack665 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    InicializaVariaveis(sAlt, sInc, sAP, sFP)

'     Atualização de Tabela Existente

    If fSeJaExisteColuna("RGL_HISTORICO_HORARIO", "Status") = False Then

      sProcesso = "Alterando RGL_HISTORICO_HORARIO"

            ' A single-column ALTER, wrapped by the same sInc, sAP and sFP strings that
            ' InicializaVariaveis fills.
            ssql = "ALTER TABLE RGL_HISTORICO_HORARIO" & sInc & sAP
            ssql = ssql & "Status " & fTpDado(tDados.InteiroCurto, 0, False, 4)
            ssql = ssql & sFP

            ' The only return code, which leads to LabFim after the ALTER runs.
            iGoTo.Push(1)
            GoTo LabExecSQL
    End If

LabFim:

    'Setando esta atualização como executada
    oProg.CR_SetProgresso("Setando Versão", 100)

    fSvcPack665 = ""

LabSaida:

    oProg.CR_Termina()
    Exit Function

TrataErro:

    sResp = "(" & ERR.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    Else
      fSvcPack665 = sResp
      Resume LabSaida
    End If

LabExecSQL:
    
    'Registrando log da execução
    AtualizaPostgres(sSQL)
            
    'Executando comando SQL
    mHdlADO.Execute(sSQL)
    
    If mClasseBD = tBD.prAccess Then
  'Caso Access - setando as permissões
        SPos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
        If SPos Then
            SPos_parenteses = InStr(ssql, "(")
            sTabela = Trim(Mid(ssql, SPos + Len("CREATE " & mTableComplemento & " TABLE"), SPos_parenteses - SPos - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If

    'Atualizando barra de progresso
    mProg = mProg + 1
    SPos = oProg.CR_SetProgresso(sProcesso, mProg * mProgStep)
    DoEvents6()

    'Redirecionando o processo (anti GoTo)
    If iGoTo.Count = 0 Then
    Err.Raise(3)
    End If
        Select Case iGoTo.Pop()
            Case 1
                GoTo LabFim
        End Select

End Function

''' <summary>
''' Replaces three tables with the same ten-column key. Each one is dropped if present and then
''' created, and the third table gets one extra value column. Six statements can run at most: three
''' DROPs and three CREATEs.
''' </summary>
Function fSvcPack666() As String

  'Declaração de variáveis
    Dim ssql As String
    Dim SPos As Short, SPos_parenteses As Short
    Dim sProcesso As String
    Dim sTabela As String
    Dim sResp As String
    Dim mProg As Short
    Dim mProgStep As Double
    Dim sAlt As String, sInc As String, sAP As String, sFP As String
    Dim iGoTo As New Stack(Of Integer) 'Pilha do GoTo

    On Error GoTo TrataErro

    'Inicializando barra de progresso
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 666"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' Six possible statements give steps of about 16.67. After two statements the bar shows about
    ' 33.3, and after all six it shows 100. A table skipped in either phase leaves the bar short
    ' of 100 until the version step sets it.
    mProgStep = 100 / 6
    mProg = 0
    oProg.CR_SetProgresso("Verificação", mProgStep * 1)
    DoEvents6()

    'SetaTablespaces

    If mClasseBD = tBD.prOracle And
  (gsTSDADOS = "" Or gsTSINDEX = "") Then
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
      If Not (gfTSStatus) Then
        fSvcPack666 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    InicializaVariaveis(sAlt, sInc, sAP, sFP)

'     Atualização de Tabela Existente

    'Excluindo tabela existente
    If fSeJaExisteTabela("CES_QL_EXISTENTE_DET_ENC") Then

      sProcesso = "Removendo CES_QL_EXISTENTE_DET_ENC"
      ' Dropping first means a table present at start-up is checked again just below. Once it is
      ' gone, it is created with the definition that follows. If the DROP fails and the user
      ' continues, the check still finds the table and the CREATE is skipped.
      ssql = "DROP TABLE CES_QL_EXISTENTE_DET_ENC"
                   
    ' PARA retornar em determinado ponto
    iGoTo.Push(1)

    'Executando DROP para depois, criar a tabela.
    GoTo LabExecSQL
            
        'Controle de retorno
LabDrop1:
  
    End If

'Criando tabela se não existir
    If fSeJaExisteTabela("CES_QL_EXISTENTE_DET_ENC") = False Then

      sProcesso = "Criando CES_QL_EXISTENTE_DET_ENC"

        ' Oracle puts the tablespace clause after the closing parenthesis, so the parenthesis is
        ' not closed here. The Oracle/Access branch below closes it.
        ssql = "CREATE " & mTableComplemento & " TABLE CES_QL_EXISTENTE_DET_ENC ("

        ' The columns passed True as the third argument are exactly the ten columns listed in the
        ' primary key below. ValorEncargo is the only column without it.
        ssql = ssql & "Competencia " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresa " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "NroFilial " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresaLotacao " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodLotacao " & fTpDado(tDados.Texto, 17, True)
        ssql = ssql & "TipoPessoa " & fTpDado(tDados.Texto, 2, True)
        ssql = ssql & "CodEmpresacargo " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodCargo " & fTpDado(tDados.Texto, 8, True)
        ssql = ssql & "Origem " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEncargo " & fTpDado(tDados.Texto, 10, True)
        ssql = ssql & "ValorEncargo " & fTpDado(tDados.Decimal, 0)


        ssql = ssql & "Constraint PK_QL_REAL_DET "
        ssql = ssql & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"

        ' gsTSINDEX and gsTSDADOS are non-empty on Oracle at this point, because the prompt at the
        ' start aborts otherwise.
        If mClasseBD = tBD.prOracle Then
            ssql = ssql & " USING INDEX TABLESPACE " & gsTSINDEX
            ssql = ssql & ") TABLESPACE " & gsTSDADOS
        Else
            ssql = ssql & ")"
        End If

        ' Code 2 returns to LabCriar1, which starts the second table.
        iGoTo.Push(2)
        GoTo LabExecSQL

    End If

' Reached after the CREATE returns, or directly when the first table already exists after the drop
' phase.
LabCriar1:

    'Excluindo tabela existente
    If fSeJaExisteTabela("CES_QL_PLANEJADO_DET_ENC") Then

      ' Same drop-then-create pattern for the planned-values table. The return codes are 3 and 4.
      ssql = "DROP TABLE CES_QL_PLANEJADO_DET_ENC"
                   
    ' PARA retornar em determinado ponto
    iGoTo.Push(3)

    'Executando DROP para depois, criar a tabela.
    GoTo LabExecSQL
            
        'Controle de retorno
LabDrop2:
  
    End If

'Criando tabela se não existir
    If fSeJaExisteTabela("CES_QL_PLANEJADO_DET_ENC") = False Then

      sProcesso = "Criando CES_QL_PLANEJADO_DET_ENC"

        ssql = "CREATE " & mTableComplemento & " TABLE CES_QL_PLANEJADO_DET_ENC ("

        ssql = ssql & "Competencia " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresa " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "NroFilial " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresaLotacao " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodLotacao " & fTpDado(tDados.Texto, 17, True)
        ssql = ssql & "TipoPessoa " & fTpDado(tDados.Texto, 2, True)
        ssql = ssql & "CodEmpresacargo " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodCargo " & fTpDado(tDados.Texto, 8, True)
        ssql = ssql & "Origem " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEncargo " & fTpDado(tDados.Texto, 10, True)
        ssql = ssql & "ValorEncargo " & fTpDado(tDados.Decimal, 0)


        ssql = ssql & "Constraint PK_QL_PLANEJ_DET "
        ssql = ssql & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"

        If mClasseBD = tBD.prOracle Then
            ssql = ssql & " USING INDEX TABLESPACE " & gsTSINDEX
            ssql = ssql & ") TABLESPACE " & gsTSDADOS
        Else
            ssql = ssql & ")"
        End If

        ' Code 4 returns to LabCriar2, which starts the third table.
        iGoTo.Push(4)
        GoTo LabExecSQL

    End If

' Third table: its DROP uses code 5 and its CREATE uses code 6.
LabCriar2:

    'Excluindo tabela existente
    If fSeJaExisteTabela("CES_QL_TEMPORARIO_DET_ENC") Then

      ssql = "DROP TABLE CES_QL_TEMPORARIO_DET_ENC"
                   
    ' PARA retornar em determinado ponto
    iGoTo.Push(5)

    'Executando DROP para depois, criar a tabela.
    GoTo LabExecSQL
            
        'Controle de retorno
LabDrop3:
  
    End If

'Criando tabela se não existir
    If fSeJaExisteTabela("CES_QL_TEMPORARIO_DET_ENC") = False Then

      sProcesso = "Criando CES_QL_TEMPORARIO_DET_ENC"

        ssql = "CREATE " & mTableComplemento & " TABLE CES_QL_TEMPORARIO_DET_ENC ("

        ssql = ssql & "Competencia " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresa " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "NroFilial " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEmpresaLotacao " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodLotacao " & fTpDado(tDados.Texto, 17, True)
        ssql = ssql & "TipoPessoa " & fTpDado(tDados.Texto, 2, True)
        ssql = ssql & "CodEmpresacargo " & fTpDado(tDados.Texto, 3, True)
        ssql = ssql & "CodCargo " & fTpDado(tDados.Texto, 8, True)
        ssql = ssql & "Origem " & fTpDado(tDados.Inteiro, 0, True)
        ssql = ssql & "CodEncargo " & fTpDado(tDados.Texto, 10, True)
        ssql = ssql & "ValorEncargo " & fTpDado(tDados.Decimal, 0)
        ' This table carries one more value column than the other two, outside the primary key.
        ssql = ssql & "ValorEncargoPlanejados " & fTpDado(tDados.Decimal, 0)


        ssql = ssql & "Constraint PL_QL_TEMP_DET "
        ssql = ssql & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"

        If mClasseBD = tBD.prOracle Then
            ssql = ssql & " USING INDEX TABLESPACE " & gsTSINDEX
            ssql = ssql & ") TABLESPACE " & gsTSDADOS
        Else
            ssql = ssql & ")"
        End If

        ' Code 6 leads to LabCriar3, which sits right before LabFim, so this finishes the update.
        iGoTo.Push(6)
        GoTo LabExecSQL

    End If

' An empty label, so control passes straight on to LabFim.
LabCriar3:

LabFim:

    'Setando esta atualização como executada
    oProg.CR_SetProgresso("Setando Versão", 100)

    fSvcPack666 = ""

LabSaida:

    oProg.CR_Termina()
    Exit Function

TrataErro:

    sResp = "(" & ERR.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    Else
      fSvcPack666 = sResp
      Resume LabSaida
    End If

LabExecSQL:
    
    'Registrando log da execução
    AtualizaPostgres(sSQL)
            
    'Executando comando SQL
    mHdlADO.Execute(sSQL)
    
    If mClasseBD = tBD.prAccess Then
  'Caso Access - setando as permissões
        SPos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
        If SPos Then
            SPos_parenteses = InStr(ssql, "(")
            sTabela = Trim(Mid(ssql, SPos + Len("CREATE " & mTableComplemento & " TABLE"), SPos_parenteses - SPos - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If

    'Atualizando barra de progresso
    mProg = mProg + 1
    SPos = oProg.CR_SetProgresso(sProcesso, mProg * mProgStep)
    DoEvents6()

    'Redirecionando o processo (anti GoTo)
    If iGoTo.Count = 0 Then
    Err.Raise(3)
    End If
        ' Pairs each pushed code with its return label. Odd codes resume after a DROP, and even
        ' codes resume after a CREATE.
        Select Case iGoTo.Pop()
        Case 1
          GoTo LabDrop1
        Case 2
          GoTo LabCriar1
        Case 3
          GoTo LabDrop2
        Case 4
          GoTo LabCriar2
        Case 5
          GoTo LabDrop3
        Case 6
          GoTo LabCriar3
        End Select

End Function

''' <summary>
''' Replaces MOVTO_FOLHA_CAP by dropping it if present and then creating it. The primary key has
''' four columns. At most two statements run.
''' </summary>
Function fSvcPack667() As String

  'Declaração de variáveis
    Dim ssql As String
    Dim SPos As Short, SPos_parenteses As Short
    Dim sProcesso As String
    Dim sTabela As String
    Dim sResp As String
    Dim mProg As Short
    Dim mProgStep As Double
    Dim sAlt As String, sInc As String, sAP As String, sFP As String
    Dim iGoTo As New Stack(Of Integer) 'Pilha do GoTo

    On Error GoTo TrataErro

    'Inicializando barra de progresso
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 667"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' Two possible statements, the DROP and the CREATE, give steps of 50. The bar shows 50 after
    ' the first and 100 after the second.
    mProgStep = 100 / 2
    mProg = 0
    oProg.CR_SetProgresso("Verificação", mProgStep * 1)
    DoEvents6()

    'SetaTablespaces

    If mClasseBD = tBD.prOracle And
  (gsTSDADOS = "" Or gsTSINDEX = "") Then
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
      If Not (gfTSStatus) Then
        fSvcPack667 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    InicializaVariaveis(sAlt, sInc, sAP, sFP)

'     Atualização de Tabela Existente

    'Excluindo tabela existente
    If fSeJaExisteTabela("MOVTO_FOLHA_CAP") Then

      sProcesso = "Removendo MOVTO_FOLHA_CAP"
      ' After the DROP, code 1 returns just after it, so the creation check below runs next.
      ssql = "DROP TABLE MOVTO_FOLHA_CAP"
                   
    ' PARA retornar em determinado ponto
    iGoTo.Push(1)

    'Executando DROP para depois, criar a tabela.
    GoTo LabExecSQL
            
        'Controle de retorno
LabDrop1:
  
    End If

'Criando tabela se não existir
    If fSeJaExisteTabela("MOVTO_FOLHA_CAP ") = False Then

      sProcesso = "Criando MOVTO_FOLHA_CAP "

            ' The column list builds up in ssql, and the closing parenthesis is added by the
            ' Oracle/Access branch further down.
            ssql = "CREATE " & mTableComplemento & " TABLE MOVTO_FOLHA_CAP ("

            ' Columns passed True as the third argument are Cod_Empresa, Dat_Referencia,
            ' Cod_Evento and Cod_Fornecedor. These are the four key columns named in the primary
            ' key.
            ssql = ssql & "Cod_Empresa " & fTpDado(tDados.Texto, 2, True)
            ssql = ssql & "Num_Matricula " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Dat_Referencia " & fTpDado(tDados.Data, 0, True)
            ssql = ssql & "Cod_Tip_Proc " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Cod_Evento " & fTpDado(tDados.Inteiro, 10, True)
            ssql = ssql & "Tip_Benef_Evento " & fTpDado(tDados.Texto, 1)
            ssql = ssql & "Identif_Benef " & fTpDado(tDados.Texto, 15)
            ssql = ssql & "Num_Sequencia " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Dat_Pagto " & fTpDado(tDados.Data, 0)
            ssql = ssql & "Ies_Origem " & fTpDado(tDados.Texto, 1)
            ssql = ssql & "Ies_Forma_Pagto " & fTpDado(tDados.Texto, 1)
            ssql = ssql & "Cod_Banco_Cor " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Num_Agencia_Cor " & fTpDado(tDados.Texto, 5)
            ssql = ssql & "Num_Conta_Cor " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Dig_Conta_Cor " & fTpDado(tDados.Texto, 2)
            ssql = ssql & "Val_Evento " & fTpDado(tDados.Decimal, 0)
            ssql = ssql & "Dat_Recolhim " & fTpDado(tDados.Data, 0)
            ssql = ssql & "Num_Ad " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Dat_Integr_Cap " & fTpDado(tDados.Data, 0)
            ssql = ssql & "Cod_Fornecedor " & fTpDado(tDados.Texto, 15, True)
            ssql = ssql & "Tip_Despesa_Cap " & fTpDado(tDados.Inteiro, 0)
            ssql = ssql & "Cod_Uni_Funcio " & fTpDado(tDados.Texto, 10)
            ssql = ssql & "Dat_Processamento " & fTpDado(tDados.Data, 0)
            ssql = ssql & "Cod_Funcao  " & fTpDado(tDados.Texto, 8)
            ssql = ssql & "Nom_Usuario " & fTpDado(tDados.Texto, 8)


            ssql = ssql & "Constraint PK_FOLHA_CAP "
            ' A composite key of four columns. The remaining columns are not part of it.
            ssql = ssql & "Primary Key(Cod_Empresa,Dat_Referencia,Cod_Evento,Cod_Fornecedor)"

            If mClasseBD = tBD.prOracle Then
                ssql = ssql & " USING INDEX TABLESPACE " & gsTSINDEX
                ssql = ssql & ") TABLESPACE " & gsTSDADOS
            Else
                ssql = ssql & ")"
            End If

            ' Code 2 returns to LabCriar1, which falls through to LabFim.
            iGoTo.Push(2)
            GoTo LabExecSQL


        End If

' An empty return point. Execution continues into LabFim and the version step.
LabCriar1:

LabFim:

    'Setando esta atualização como executada
    oProg.CR_SetProgresso("Setando Versão", 100)

    fSvcPack667 = ""

LabSaida:

    oProg.CR_Termina()
    Exit Function

TrataErro:

    sResp = "(" & ERR.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If MsgBox6(sResp & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    Else
      fSvcPack667 = sResp
      Resume LabSaida
    End If

LabExecSQL:
    
    'Registrando log da execução
    AtualizaPostgres(sSQL)
            
    'Executando comando SQL
    mHdlADO.Execute(sSQL)
    
    If mClasseBD = tBD.prAccess Then
  'Caso Access - setando as permissões
        SPos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
        If SPos Then
            SPos_parenteses = InStr(ssql, "(")
            sTabela = Trim(Mid(ssql, SPos + Len("CREATE " & mTableComplemento & " TABLE"), SPos_parenteses - SPos - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If

    'Atualizando barra de progresso
    mProg = mProg + 1
    SPos = oProg.CR_SetProgresso(sProcesso, mProg * mProgStep)
    DoEvents6()

    'Redirecionando o processo (anti GoTo)
    If iGoTo.Count = 0 Then
    Err.Raise(3)
    End If
        ' Code 1 resumes after the DROP and code 2 after the CREATE. These are the only two codes
        ' this function pushes.
        Select Case iGoTo.Pop()
        Case 1
          GoTo LabDrop1
        Case 2
          GoTo LabCriar1
        End Select

End Function

End Module
