' Four service-pack routines each run a fixed chain of earlier update functions, then record their
' own version tag in DB_VERSAO. Each routine sets up the shared oProg progress window and asks for
' tablespaces when mClasseBD is 1 and either tablespace name is blank. It then calls its chain,
' where each step runs only if the one before returned an empty string. A stack of integers stands
' in for GoSub: a code is pushed, control jumps to the Executa1 block that runs stSql and advances
' progress, and RetornaGoSub pops the code to pick the next label. An empty result means success;
' any other text is the message that stopped the update.
Imports VBLibrary

Partial Module Pack2


  ''' <summary>
  ''' Returns "" when the chain and the version record succeed. Otherwise it returns the first
  ''' non-empty chain message, the tablespace message, or the error text the user chose not to
  ''' continue past.
  ''' </summary>
  Public Function fSvcPack36() As String
    ' Return codes for the GoSub emulation: 1 resumes at InsereVersao and 2 resumes at SetaVersao.
    Dim stkGoSub As New Stack(Of Integer)
    On Error GoTo ErrorHandler
    Dim stSql As String = ""
    Dim stProcesso As String = ""
    Dim stTabela As String = ""
    Dim iProgIncrement As Short
    Dim dProgFactor As Double
    Dim stTabelaStringNula As String = ""
    Dim PosI As Short, PosF As Short
    Dim stErrMsg As String = ""
    Dim stInc As String = ""
    Dim stAlt As String = ""
    Dim stAP As String = ""
    Dim stFP As String = ""


    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #36"
      .CR_iTituloProcesso = "Atualizando tabelas..."

    End With

    ' Progress is the number of Executa1 runs times 10, capped at 100. Here the DELETE shows 10
    ' and the INSERT 20, then SetaVersao jumps to 100.
    dProgFactor = 10
    iProgIncrement = 0
    oProg.CR_SetProgresso("Verificação", dProgFactor * 1)
    VB6Methods.DoEvents6()

    ' Show(1, ...) opens the tablespace form modally, so gfTSStatus is read only after the form
    ' closes. A false status closes the progress window and returns before any SQL runs.
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      stProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)

      If Not gfTSStatus Then
        oProg.CR_Termina()
        Return "Tablespaces não informadas!"
      End If

    End If
    'Pegando valores de tipos de dados, funções de conversão e concatenação
    InicializaVariaveis(stAlt, stInc, stAP, stFP)

    ' Each chained call runs only while the result is still empty. The first non-empty message
    ' skips the remaining calls and also skips the DB_VERSAO update.
    fSvcPack36 = fSvcPack812()
    If fSvcPack36 = "" Then fSvcPack36 = fSvcPack814()
    If fSvcPack36 = "" Then fSvcPack36 = fSvcPack816()
    If fSvcPack36 = "" Then fSvcPack36 = fSvcPack817()
    If fSvcPack36 <> "" Then GoTo Final

    stProcesso = "Alterando DB_VERSAO"
    ' Deleting the tag first means a rerun replaces the row instead of adding a second one for the
    ' same version.
    stSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP36'"
    stkGoSub.Push(1)
    GoTo Executa1

InsereVersao:
    stSql = "INSERT INTO DB_VERSAO VALUES("
    ' Today's date is formatted as day/month/year and passed with mClasseBD to
    ' oLib.CR_fFormatDataEdit. Its result becomes the row's second value.
    stSql = stSql & "'7770SP36'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    stkGoSub.Push(2)
    GoTo Executa1

SetaVersao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack36 = ""

' Every path after the tablespace check ends here, so the progress window is closed.
Final:
    oProg.CR_Termina()
    Exit Function

' Answering Yes resumes at the statement after the one that raised, for example the progress
' update when mHdlADO.Execute fails inside Executa1. Answering No returns the error number,
' description, stProcesso and the SQL text.
ErrorHandler:
    stErrMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & stProcesso & vbNewLine & stSql
    If VB6Methods.MsgBox6(stErrMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack36 = stErrMsg
    Resume Final

Executa1:

    ' Each statement passes through AtualizaPostgres before it is executed on mHdlADO.
    AtualizaPostgres(stSql)
    mHdlADO.Execute(stSql)
    If mClasseBD = 0 Then
      ' For mClasseBD 0, the name of a created table lies between the end of "CREATE
      ' <mTableComplemento> TABLE" and the first "(". With mTableComplemento "T", "CREATE T TABLE
      ' Cli (x int)" gives PosI 1, phrase length 14 and PosF 20. Mid then takes 5 characters from
      ' position 15, " Cli ", which is trimmed to "Cli".
      PosI = InStr(stSql, "CREATE " & mTableComplemento & " TABLE")
      If PosI <> 0 Then
        PosF = InStr(stSql, "(")
        stTabelaStringNula = Trim(Mid(stSql, PosI + Len("CREATE " & mTableComplemento & " TABLE"), PosF - PosI - Len("CREATE " & mTableComplemento & " TABLE")))
        sSetPermiteStrNula(stTabelaStringNula)
      End If
    End If

    iProgIncrement += 1
    PosI = oProg.CR_SetProgresso(stProcesso, If(iProgIncrement * dProgFactor > 100, 100, iProgIncrement * dProgFactor))
    VB6Methods.DoEvents6()

    GoTo RetornaGoSub

RetornaGoSub:
    ' An empty stack means a return with no pending call, so error 3 is raised and goes to
    ' ErrorHandler.
    If stkGoSub.Count = 0 Then
      Err.Raise(3)
    End If
    Select Case stkGoSub.Pop()
      Case 1
        GoTo InsereVersao
      Case 2
        GoTo SetaVersao
    End Select

  End Function

  ''' <summary>
  ''' Follows the same flow as fSvcPack36, with its own chain and the tag 7770SP37.
  ''' </summary>
  Public Function fSvcPack37() As String
    Dim stkGoSub As New Stack(Of Integer)
    On Error GoTo ErrorHandler
    Dim stSql As String = ""
    Dim stProcesso As String = ""
    Dim stTabela As String = ""
    Dim iProgIncrement As Short
    Dim dProgFactor As Double
    Dim stTabelaStringNula As String = ""
    Dim PosI As Short, PosF As Short
    Dim stErrMsg As String = ""
    Dim stInc As String = ""
    Dim stAlt As String = ""
    Dim stAP As String = ""
    Dim stFP As String = ""


    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #37"
      .CR_iTituloProcesso = "Atualizando tabelas..."

    End With

    dProgFactor = 10
    iProgIncrement = 0
    oProg.CR_SetProgresso("Verificação", dProgFactor * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      stProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)

      If Not gfTSStatus Then
        oProg.CR_Termina()
        Return "Tablespaces não informadas!"
      End If

    End If
    'Pegando valores de tipos de dados, funções de conversão e concatenação
    InicializaVariaveis(stAlt, stInc, stAP, stFP)

    ' The chain runs fSvcPack822 through fSvcPack825 in that order and stops at the first
    ' non-empty result.
    fSvcPack37 = fSvcPack822()
    If fSvcPack37 = "" Then fSvcPack37 = fSvcPack823()
    If fSvcPack37 = "" Then fSvcPack37 = fSvcPack824()
    If fSvcPack37 = "" Then fSvcPack37 = fSvcPack825()
    If fSvcPack37 <> "" Then GoTo Final

    stProcesso = "Alterando DB_VERSAO"
    ' Removing any existing 7770SP37 row first keeps a single row after the INSERT.
    stSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP37'"
    stkGoSub.Push(1)
    GoTo Executa1

InsereVersao:
    stSql = "INSERT INTO DB_VERSAO VALUES("
    stSql = stSql & "'7770SP37'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    stkGoSub.Push(2)
    GoTo Executa1

SetaVersao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack37 = ""

Final:
    oProg.CR_Termina()
    Exit Function

ErrorHandler:
    stErrMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & stProcesso & vbNewLine & stSql
    If VB6Methods.MsgBox6(stErrMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack37 = stErrMsg
    Resume Final

Executa1:

    AtualizaPostgres(stSql)
    mHdlADO.Execute(stSql)
    If mClasseBD = 0 Then
      ' The DELETE and INSERT built in this function never contain "CREATE", so this branch is
      ' skipped for them.
      PosI = InStr(stSql, "CREATE " & mTableComplemento & " TABLE")
      If PosI <> 0 Then
        PosF = InStr(stSql, "(")
        stTabelaStringNula = Trim(Mid(stSql, PosI + Len("CREATE " & mTableComplemento & " TABLE"), PosF - PosI - Len("CREATE " & mTableComplemento & " TABLE")))
        sSetPermiteStrNula(stTabelaStringNula)
      End If
    End If

    iProgIncrement += 1
    PosI = oProg.CR_SetProgresso(stProcesso, If(iProgIncrement * dProgFactor > 100, 100, iProgIncrement * dProgFactor))
    VB6Methods.DoEvents6()

    GoTo RetornaGoSub

RetornaGoSub:
    ' Only codes 1 and 2 are pushed, each once, so the stack is empty again after SetaVersao is
    ' chosen.
    If stkGoSub.Count = 0 Then
      Err.Raise(3)
    End If
    Select Case stkGoSub.Pop()
      Case 1
        GoTo InsereVersao
      Case 2
        GoTo SetaVersao
    End Select

  End Function


  ''' <summary>
  ''' Follows the same flow with a six-step chain. fSvcPack825 is also the last step of fSvcPack37,
  ''' so running both routines calls it twice.
  ''' </summary>
  Public Function fSvcPack38() As String
    Dim stkGoSub As New Stack(Of Integer)
    On Error GoTo ErrorHandler
    Dim stSql As String = ""
    Dim stProcesso As String = ""
    Dim stTabela As String = ""
    Dim iProgIncrement As Short
    Dim dProgFactor As Double
    Dim stTabelaStringNula As String = ""
    Dim PosI As Short, PosF As Short
    Dim stErrMsg As String = ""
    Dim stInc As String = ""
    Dim stAlt As String = ""
    Dim stAP As String = ""
    Dim stFP As String = ""


    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #38"
      .CR_iTituloProcesso = "Atualizando tabelas..."

    End With

    dProgFactor = 10
    iProgIncrement = 0
    oProg.CR_SetProgresso("Verificação", dProgFactor * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      stProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)

      If Not gfTSStatus Then
        oProg.CR_Termina()
        Return "Tablespaces não informadas!"
      End If

    End If
    'Pegando valores de tipos de dados, funções de conversão e concatenação
    InicializaVariaveis(stAlt, stInc, stAP, stFP)

    ' A non-empty result at any of the six steps leaves the later steps uncalled.
    fSvcPack38 = fSvcPack825()
    If fSvcPack38 = "" Then fSvcPack38 = fSvcPack828()
    If fSvcPack38 = "" Then fSvcPack38 = fSvcPack830()
    If fSvcPack38 = "" Then fSvcPack38 = fSvcPack835()
    If fSvcPack38 = "" Then fSvcPack38 = fSvcPack838()
    If fSvcPack38 = "" Then fSvcPack38 = fSvcPack843()
    If fSvcPack38 <> "" Then GoTo Final

    stProcesso = "Alterando DB_VERSAO"
    stSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP38'"
    stkGoSub.Push(1)
    GoTo Executa1

InsereVersao:
    stSql = "INSERT INTO DB_VERSAO VALUES("
    stSql = stSql & "'7770SP38'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    stkGoSub.Push(2)
    GoTo Executa1

SetaVersao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack38 = ""

Final:
    oProg.CR_Termina()
    Exit Function

ErrorHandler:
    ' The message keeps stSql, so a failure in the INSERT shows the full statement including the
    ' formatted date.
    stErrMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & stProcesso & vbNewLine & stSql
    If VB6Methods.MsgBox6(stErrMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack38 = stErrMsg
    Resume Final

Executa1:

    AtualizaPostgres(stSql)
    mHdlADO.Execute(stSql)
    If mClasseBD = 0 Then
      PosI = InStr(stSql, "CREATE " & mTableComplemento & " TABLE")
      If PosI <> 0 Then
        PosF = InStr(stSql, "(")
        stTabelaStringNula = Trim(Mid(stSql, PosI + Len("CREATE " & mTableComplemento & " TABLE"), PosF - PosI - Len("CREATE " & mTableComplemento & " TABLE")))
        sSetPermiteStrNula(stTabelaStringNula)
      End If
    End If

    iProgIncrement += 1
    ' With two statements the counter reaches 2, giving 20. The cap at 100 would apply only from
    ' the eleventh statement on.
    PosI = oProg.CR_SetProgresso(stProcesso, If(iProgIncrement * dProgFactor > 100, 100, iProgIncrement * dProgFactor))
    VB6Methods.DoEvents6()

    GoTo RetornaGoSub

RetornaGoSub:
    If stkGoSub.Count = 0 Then
      Err.Raise(3)
    End If
    Select Case stkGoSub.Pop()
      Case 1
        GoTo InsereVersao
      Case 2
        GoTo SetaVersao
    End Select

  End Function

  ''' <summary>
  ''' Follows the same flow with a three-step chain and the tag 7770SP39.
  ''' </summary>
  Public Function fSvcPack39() As String
    Dim stkGoSub As New Stack(Of Integer)
    On Error GoTo ErrorHandler
    Dim stSql As String = ""
    Dim stProcesso As String = ""
    Dim stTabela As String = ""
    Dim iProgIncrement As Short
    Dim dProgFactor As Double
    Dim stTabelaStringNula As String = ""
    Dim PosI As Short, PosF As Short
    Dim stErrMsg As String = ""
    Dim stInc As String = ""
    Dim stAlt As String = ""
    Dim stAP As String = ""
    Dim stFP As String = ""


    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #39"
      .CR_iTituloProcesso = "Atualizando tabelas..."

    End With

    dProgFactor = 10
    iProgIncrement = 0
    oProg.CR_SetProgresso("Verificação", dProgFactor * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      stProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)

      If Not gfTSStatus Then
        oProg.CR_Termina()
        Return "Tablespaces não informadas!"
      End If

    End If
    'Pegando valores de tipos de dados, funções de conversão e concatenação
    InicializaVariaveis(stAlt, stInc, stAP, stFP)

    ' The steps run as fSvcPack871, fSvcPack872 and then fSvcPack851, not in numeric order.
    fSvcPack39 = fSvcPack871()
    If fSvcPack39 = "" Then fSvcPack39 = fSvcPack872()
    If fSvcPack39 = "" Then fSvcPack39 = fSvcPack851()
    If fSvcPack39 <> "" Then GoTo Final

    stProcesso = "Alterando DB_VERSAO"
    stSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP39'"
    stkGoSub.Push(1)
    GoTo Executa1

InsereVersao:
    stSql = "INSERT INTO DB_VERSAO VALUES("
    ' The version tag is the first value and the converted date the second, so DB_VERSAO is filled
    ' by column position.
    stSql = stSql & "'7770SP39'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    stkGoSub.Push(2)
    GoTo Executa1

SetaVersao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack39 = ""

Final:
    oProg.CR_Termina()
    Exit Function

ErrorHandler:
    ' Err.Number and Err.Description are captured before the message box, so the text reflects the
    ' error that reached this handler.
    stErrMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & stProcesso & vbNewLine & stSql
    If VB6Methods.MsgBox6(stErrMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack39 = stErrMsg
    Resume Final

Executa1:

    AtualizaPostgres(stSql)
    mHdlADO.Execute(stSql)
    If mClasseBD = 0 Then
      ' InStr returns 0 when the phrase is absent, which leaves stTabelaStringNula untouched and
      ' skips sSetPermiteStrNula.
      PosI = InStr(stSql, "CREATE " & mTableComplemento & " TABLE")
      If PosI <> 0 Then
        PosF = InStr(stSql, "(")
        stTabelaStringNula = Trim(Mid(stSql, PosI + Len("CREATE " & mTableComplemento & " TABLE"), PosF - PosI - Len("CREATE " & mTableComplemento & " TABLE")))
        sSetPermiteStrNula(stTabelaStringNula)
      End If
    End If

    iProgIncrement += 1
    PosI = oProg.CR_SetProgresso(stProcesso, If(iProgIncrement * dProgFactor > 100, 100, iProgIncrement * dProgFactor))
    VB6Methods.DoEvents6()

    GoTo RetornaGoSub

RetornaGoSub:
    If stkGoSub.Count = 0 Then
      Err.Raise(3)
    End If
    ' A popped value other than 1 or 2 would match no case and fall through to End Function,
    ' returning whatever fSvcPack39 holds at that point.
    Select Case stkGoSub.Pop()
      Case 1
        GoTo InsereVersao
      Case 2
        GoTo SetaVersao
    End Select

  End Function

End Module
