' Brings the database schema up to several numbered update levels, one public function per level,
' each creating, altering or dropping a table only when a lookup says the change is still needed.
' Each function shares one internal pattern: it builds a statement in mvarSQL, pushes a resume
' number on a local stack, jumps to Atualiza_Versao to run it and advance the progress window,
' then pops the number to jump back to the step that follows. When mClasseBD is 1, tablespace
' names must be known before any DDL runs. The return value is empty on success, and otherwise
' holds the text that stopped the update.
Imports VBLibrary

Partial Module Pack2

  ''' <summary>
  ''' Creates CPA_AUDITA_ABONO if it is missing and returns an empty string, or returns the message
  ''' that ended the run.
  ''' </summary>
  Public Function fSvcPack729() As String
    ' Stands in for a return address: each step pushes the number of the label to resume at before
    ' jumping to the shared execute block, which pops it.
    Dim mSVPackExec_Proc As New Stack(Of Integer)
    ' Every failure from here on, including a failed Execute, goes to Erro_Verifica, where the
    ' user can skip the failing statement.
    On Error GoTo Erro_Verifica
    Dim mvarSQL As String = ""
    Dim vPosStart, vPosEnd As Short
    Dim mvarProcAtu As String = ""
    Dim mvarTabelaAtu As String = ""
    Dim mvarMensagem As String = ""
    Dim i As Short
    Dim vPercent As Double
    Dim mvarInc As String = "", mvarAlt As String = "", mvarAP As String = "", mvarFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 729"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' Progress per executed step is 100 divided by the number of steps, so a single step moves the
    ' bar straight to 100.
    vPercent = 100
    i = 0
    oProg.CR_SetProgresso("Verificação", vPercent * 1)
    VB6Methods.DoEvents6()

    ' Only when mClasseBD is 1 are the tablespace names needed for the CREATE suffix; if either is
    ' unset, the dialog asks for them and gfTSStatus reports whether they were given.
    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        mvarProcAtu = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack729 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    ' Fills the fragments placed around a column definition in ALTER statements. Only mvarAlt,
    ' mvarAP and mvarFP are used by the steps that follow.
    Call InicializaVariaveis(mvarAlt, mvarInc, mvarAP, mvarFP)

    ' Runs only when the table is absent, so calling this function again leaves an existing table
    ' untouched.
    If Not fSeJaExisteTabela("CPA_AUDITA_ABONO") Then
      mvarProcAtu = "Criando CPA_AUDITA_ABONO"
      mvarSQL = "CREATE " & mTableComplemento & " TABLE CPA_AUDITA_ABONO ("
      ' The columns passed True as the third argument are exactly the nine listed in the primary
      ' key below.
      mvarSQL = mvarSQL & "caaCodEmpresa " & fTpDado(10, 3, True, 0)
      mvarSQL = mvarSQL & "caaFilial " & fTpDado(4, 0, True, 0)
      mvarSQL = mvarSQL & "caaDataOper " & fTpDado(8, 0, True, 0)
      mvarSQL = mvarSQL & "caaHoraOper " & fTpDado(10, 8, True, 0)
      mvarSQL = mvarSQL & "caaDataAbonada " & fTpDado(8, 0, True, 0)
      mvarSQL = mvarSQL & "caaEstacao " & fTpDado(4, 0, True, 0)
      mvarSQL = mvarSQL & "caaCompetencia " & fTpDado(4, 0, True, 0)
      mvarSQL = mvarSQL & "caaIndex " & fTpDado(4, 0, True, 0)
      mvarSQL = mvarSQL & "caaCodUser " & fTpDado(10, 100, True, 0)
      mvarSQL = mvarSQL & "caaNomeUser " & fTpDado(10, 70, False, 0)
      mvarSQL = mvarSQL & "caaTpPessAbonado " & fTpDado(10, 2, False, 0)
      mvarSQL = mvarSQL & "caaMatriculaAbonado " & fTpDado(4, 0, False, 0)
      mvarSQL = mvarSQL & "caaNomeAbonado " & fTpDado(10, 70, False, 0)
      mvarSQL = mvarSQL & "caaCodEmpLotac " & fTpDado(10, 3, False, 0)
      mvarSQL = mvarSQL & "caaCodLotacao " & fTpDado(10, 17, False, 0)
      mvarSQL = mvarSQL & "caaDescLotacao " & fTpDado(10, 70, False, 0)
      mvarSQL = mvarSQL & "caaCodOcorrOrig " & fTpDado(4, 0, False, 0)
      mvarSQL = mvarSQL & "caaCodSindOcorrOrig " & fTpDado(10, 3, False, 0)
      mvarSQL = mvarSQL & "caaCodTpPessOcorrOrig " & fTpDado(10, 2, False, 0)
      mvarSQL = mvarSQL & "caaDescOcorrOrig " & fTpDado(10, 250, False, 0)
      mvarSQL = mvarSQL & "caaCodOcorrDest " & fTpDado(4, 0, False, 0)
      mvarSQL = mvarSQL & "caaDescOcorrDest " & fTpDado(10, 250, False, 0)
      mvarSQL = mvarSQL & "caaValorHora " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "caaValorHoraTexto " & fTpDado(10, 10, False, 0)
      mvarSQL = mvarSQL & "caaCodJustificativa " & fTpDado(4, 0, False, 0)
      mvarSQL = mvarSQL & "caaJustificativa " & fTpDado(10, 250, False, 0)
      mvarSQL = mvarSQL & "caaCodPessoa " & fTpDado(4, 0, False, 0)

      mvarSQL = mvarSQL & " CONSTRAINT PK_AUDABONO"
      mvarSQL = mvarSQL & " PRIMARY KEY (caaCodEmpresa, caaFilial, caaDataOper, caaHoraOper, caaDataAbonada, caaEstacao, caaCompetencia, caaIndex, caaCodUser)"

      ' With mClasseBD 1 the closing parenthesis goes after the index tablespace clause, and the
      ' table tablespace follows it; other classes just close the column list.
      If mClasseBD = 1 Then
        mvarSQL = mvarSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        mvarSQL = mvarSQL & ") TABLESPACE " & gsTSDADOS
      Else
        mvarSQL = mvarSQL & ")"
      End If
      ' Resume number 1 brings control back to Proximo1 once the statement has run.
      mSVPackExec_Proc.Push(1)
      GoTo Atualiza_Versao
    End If
' Reached either because the table already existed or after the CREATE ran.
Proximo1:

    oProg.CR_SetProgresso("Setando Versão", 100)
    ' An empty result tells the caller that the level finished.
    fSvcPack729 = ""
FINALIZAR:
    oProg.CR_Termina()
    Exit Function

' The message carries the error number, its description, the step in progress and the SQL being
' run, so the user sees which statement failed.
Erro_Verifica:
    mvarMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mvarProcAtu & vbCrLf & mvarSQL
    ' Yes continues with the statement after the one that failed; for a failed Execute, that means
    ' the progress and stack pop still run, so the next step is still attempted.
    If VB6Methods.MsgBox6(mvarMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    ' No ends the run, returns the message as the result and still closes the progress window
    ' through FINALIZAR.
    fSvcPack729 = mvarMensagem
    Resume FINALIZAR

Atualiza_Versao:
    ' Every step passes through here, so AtualizaPostgres receives each statement before mHdlADO
    ' executes it.
    Call AtualizaPostgres(mvarSQL)
    mHdlADO.Execute(mvarSQL)
    ' Only for mClasseBD 0, the table name is cut out of a CREATE statement and passed to
    ' sSetPermiteStrNula; ALTER and DROP statements fail the InStr test and skip it.
    If mClasseBD = 0 Then
      vPosStart = InStr(mvarSQL, "CREATE " & mTableComplemento & " TABLE")
      If vPosStart <> 0 Then
        vPosEnd = InStr(mvarSQL, "(")
        ' With P = "CREATE " & mTableComplemento & " TABLE" of length L, matched at position 1,
        ' and the first "(" at position 40, Mid starts at 1+L and takes 39-L characters, which is
        ' the text between P and the parenthesis; Trim removes the spaces around the name.
        mvarTabelaAtu = Trim(Mid(mvarSQL, vPosStart + Len("CREATE " & mTableComplemento & " TABLE"), vPosEnd - vPosStart - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(mvarTabelaAtu)
      End If
    End If

    ' i counts executed steps, so the bar shows i times vPercent; vPosStart is reused to hold the
    ' return value here and is recomputed before its next use.
    i = i + 1
    vPosStart = oProg.CR_SetProgresso(mvarProcAtu, i * vPercent)
    VB6Methods.DoEvents6()

    ' Reaching this block without a pushed number raises error 3, which is handled like any other
    ' failure in Erro_Verifica.
    If mSVPackExec_Proc.Count = 0 Then Err.Raise(3)
    ' The popped number picks the label to continue at, acting as a computed return.
    Select Case mSVPackExec_Proc.Pop
      Case 1
        GoTo Proximo1
    End Select
  End Function

  ''' <summary>
  ''' Creates BNF_BENEFICIO_RESUMO_DETALHE if it is missing, with the same flow and result rules as
  ''' the other levels.
  ''' </summary>
  Public Function fSvcPack737() As String
    Dim mSVPackExec_Proc As New Stack(Of Integer)
    On Error GoTo Erro_Verifica
    Dim mvarSQL As String = ""
    Dim vPosStart, vPosEnd As Short
    Dim mvarProcAtu As String = ""
    Dim mvarTabelaAtu As String = ""
    Dim mvarMensagem As String = ""
    Dim i As Short
    Dim vPercent As Double
    Dim mvarInc As String = "", mvarAlt As String = "", mvarAP As String = "", mvarFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 737"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    vPercent = 100
    i = 0
    oProg.CR_SetProgresso("Verificação", vPercent * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        mvarProcAtu = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack737 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    Call InicializaVariaveis(mvarAlt, mvarInc, mvarAP, mvarFP)

    ' Created only when absent; the six columns passed True as the third argument are the six key
    ' columns.
    If Not fSeJaExisteTabela("BNF_BENEFICIO_RESUMO_DETALHE") Then
      mvarProcAtu = "Criando BNF_BENEFICIO_RESUMO_DETALHE"
      mvarSQL = "CREATE " & mTableComplemento & " TABLE BNF_BENEFICIO_RESUMO_DETALHE ("
      mvarSQL = mvarSQL & "crrCodEmpresa " & fTpDado(10, 3, True, 0)
      mvarSQL = mvarSQL & "crrNroFilial " & fTpDado(3, 0, True, 0)
      mvarSQL = mvarSQL & "crrCodLotacao " & fTpDado(10, 17, True, 0)
      mvarSQL = mvarSQL & "crrCodCargo " & fTpDado(10, 8, True, 0)
      mvarSQL = mvarSQL & "crrCodPessoa " & fTpDado(4, 0, True, 0)
      mvarSQL = mvarSQL & "crrCodLinha " & fTpDado(3, 0, True, 0)
      mvarSQL = mvarSQL & "crrDenomGrupamento " & fTpDado(10, 50, False, 0)
      mvarSQL = mvarSQL & "crrValor1 " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "crrValor2 " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "crrValor3 " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "crrValor4 " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "crrValor5 " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "crrTaxa " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & " CONSTRAINT PK_BENEF_RESMDE"
      ' The PK constraint follows the last column directly; the tablespace clauses below then
      ' close the statement.
      mvarSQL = mvarSQL & " PRIMARY KEY (crrCodEmpresa, crrNroFilial, crrCodLotacao, crrCodCargo, crrCodPessoa, crrCodLinha)"
      If mClasseBD = 1 Then
        mvarSQL = mvarSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        mvarSQL = mvarSQL & ") TABLESPACE " & gsTSDADOS
      Else
        mvarSQL = mvarSQL & ")"
      End If
      ' The single step resumes at Proximo1, and its progress reaches 100 because vPercent is 100.
      mSVPackExec_Proc.Push(1)
      GoTo Atualiza_Versao
    End If
Proximo1:

    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack737 = ""
FINALIZAR:
    oProg.CR_Termina()
    Exit Function

Erro_Verifica:
    mvarMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mvarProcAtu & vbCrLf & mvarSQL
    If VB6Methods.MsgBox6(mvarMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack737 = mvarMensagem
    Resume FINALIZAR

Atualiza_Versao:
    Call AtualizaPostgres(mvarSQL)
    mHdlADO.Execute(mvarSQL)
    If mClasseBD = 0 Then
      vPosStart = InStr(mvarSQL, "CREATE " & mTableComplemento & " TABLE")
      If vPosStart <> 0 Then
        vPosEnd = InStr(mvarSQL, "(")
        mvarTabelaAtu = Trim(Mid(mvarSQL, vPosStart + Len("CREATE " & mTableComplemento & " TABLE"), vPosEnd - vPosStart - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(mvarTabelaAtu)
      End If
    End If

    i = i + 1
    vPosStart = oProg.CR_SetProgresso(mvarProcAtu, i * vPercent)
    VB6Methods.DoEvents6()

    If mSVPackExec_Proc.Count = 0 Then Err.Raise(3)
    Select Case mSVPackExec_Proc.Pop
      Case 1
        GoTo Proximo1
    End Select
  End Function

  ''' <summary>
  ''' Changes the definition of two existing INDICE_FATOR columns, but only for database classes
  ''' other than 0.
  ''' </summary>
  Public Function fSvcPack727() As String
    Dim mSVPackExec_Proc As New Stack(Of Integer)
    On Error GoTo Erro_Verifica
    Dim mvarSQL As String = ""
    Dim vPosStart, vPosEnd As Short
    Dim mvarProcAtu As String = ""
    Dim mvarTabelaAtu As String = ""
    Dim mvarMensagem As String = ""
    Dim i As Short
    Dim vPercent As Double
    Dim mvarInc As String = "", mvarAlt As String = "", mvarAP As String = "", mvarFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 727"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' Two possible steps, so each executed step adds 50; if only the second column exists, the bar
    ' shows 50 before the final 100.
    vPercent = 100 / 2
    i = 0
    oProg.CR_SetProgresso("Verificação", vPercent * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        mvarProcAtu = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack727 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    Call InicializaVariaveis(mvarAlt, mvarInc, mvarAP, mvarFP)

    ' For mClasseBD 0 both column changes are skipped by jumping straight to Proximo2.
    If mClasseBD <> 0 Then
      If fSeJaExisteColuna("INDICE_FATOR", "ifaFatorMultiplicacao") Then
        mvarProcAtu = "Alterando INDICE_FATOR"
        mvarSQL = "ALTER TABLE INDICE_FATOR" & mvarAlt & mvarAP
        ' The column definition sits between mvarAP and mvarFP, the fragments filled by
        ' InicializaVariaveis for an ALTER of an existing column.
        mvarSQL = mvarSQL & "ifaFatorMultiplicacao " & fTpDado(51, 0, False, 2)
        mvarSQL = mvarSQL & mvarFP
        mSVPackExec_Proc.Push(1)
        GoTo Atualiza_Versao
      End If
    Else
      GoTo Proximo2
    End If
Proximo1:
    ' Reached after the first change or when ifaFatorMultiplicacao is absent; each column is
    ' checked on its own, so a missing one does not block the other.
    If fSeJaExisteColuna("INDICE_FATOR", "ifaFatorDivisao") Then
      mvarProcAtu = "Alterando INDICE_FATOR"
      mvarSQL = "ALTER TABLE INDICE_FATOR" & mvarAlt & mvarAP
      mvarSQL = mvarSQL & "ifaFatorDivisao " & fTpDado(51, 0, False, 2)
      mvarSQL = mvarSQL & mvarFP
      ' Number 2 resumes at Proximo2, which skips past this step so it is not repeated.
      mSVPackExec_Proc.Push(2)
      GoTo Atualiza_Versao
    End If
Proximo2:

    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack727 = ""
FINALIZAR:
    oProg.CR_Termina()
    Exit Function

Erro_Verifica:
    mvarMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mvarProcAtu & vbCrLf & mvarSQL
    If VB6Methods.MsgBox6(mvarMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack727 = mvarMensagem
    Resume FINALIZAR

Atualiza_Versao:
    Call AtualizaPostgres(mvarSQL)
    mHdlADO.Execute(mvarSQL)
    If mClasseBD = 0 Then
      vPosStart = InStr(mvarSQL, "CREATE " & mTableComplemento & " TABLE")
      If vPosStart <> 0 Then
        vPosEnd = InStr(mvarSQL, "(")
        mvarTabelaAtu = Trim(Mid(mvarSQL, vPosStart + Len("CREATE " & mTableComplemento & " TABLE"), vPosEnd - vPosStart - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(mvarTabelaAtu)
      End If
    End If

    i = i + 1
    vPosStart = oProg.CR_SetProgresso(mvarProcAtu, i * vPercent)
    VB6Methods.DoEvents6()

    If mSVPackExec_Proc.Count = 0 Then Err.Raise(3)
    ' Two resume points: 1 continues with the second column and 2 goes to the end.
    Select Case mSVPackExec_Proc.Pop
      Case 1
        GoTo Proximo1
      Case 2
        GoTo Proximo2
    End Select

  End Function

  ''' <summary>
  ''' Changes the definition of two CST_SODEXHO_VINC_LINHA columns when mClasseBD is not 0,
  ''' following the same two-step layout as fSvcPack727.
  ''' </summary>
  Public Function fSvcPack730() As String
    Dim mSVPackExec_Proc As New Stack(Of Integer)
    On Error GoTo Erro_Verifica
    Dim mvarSQL As String = ""
    Dim vPosStart, vPosEnd As Short
    Dim mvarProcAtu As String = ""
    Dim mvarTabelaAtu As String = ""
    Dim mvarMensagem As String = ""
    Dim i As Short
    Dim vPercent As Double
    Dim mvarInc As String = "", mvarAlt As String = "", mvarAP As String = "", mvarFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 730"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    vPercent = 100 / 2
    i = 0
    oProg.CR_SetProgresso("Verificação", vPercent * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        mvarProcAtu = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack730 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    Call InicializaVariaveis(mvarAlt, mvarInc, mvarAP, mvarFP)

    ' With mClasseBD 0 neither column is touched and the level finishes at once.
    If mClasseBD <> 0 Then
      If fSeJaExisteColuna("CST_SODEXHO_VINC_LINHA", "CodOperadora") Then
        mvarProcAtu = "Alterando CST_SODEXHO_VINC_LINHA"
        mvarSQL = "ALTER TABLE CST_SODEXHO_VINC_LINHA" & mvarAlt & mvarAP
        ' Only the size argument to fTpDado differs between the two column changes of this level:
        ' 4 here and 5 for CodLinhaSodex.
        mvarSQL = mvarSQL & "CodOperadora " & fTpDado(10, 4, False, 2)
        mvarSQL = mvarSQL & mvarFP
        mSVPackExec_Proc.Push(1)
        GoTo Atualiza_Versao
      End If
    Else
      GoTo Proximo2
    End If
Proximo1:
    ' Checked whether or not the first change ran, because Proximo1 is also reached by falling
    ' through when CodOperadora is absent.
    If fSeJaExisteColuna("CST_SODEXHO_VINC_LINHA", "CodLinhaSodex") Then
      mvarProcAtu = "Alterando CST_SODEXHO_VINC_LINHA"
      mvarSQL = "ALTER TABLE CST_SODEXHO_VINC_LINHA" & mvarAlt & mvarAP
      mvarSQL = mvarSQL & "CodLinhaSodex " & fTpDado(10, 5, False, 2)
      mvarSQL = mvarSQL & mvarFP
      mSVPackExec_Proc.Push(2)
      GoTo Atualiza_Versao
    End If
Proximo2:

    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack730 = ""
FINALIZAR:
    oProg.CR_Termina()
    Exit Function

Erro_Verifica:
    mvarMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mvarProcAtu & vbCrLf & mvarSQL
    If VB6Methods.MsgBox6(mvarMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack730 = mvarMensagem
    Resume FINALIZAR

Atualiza_Versao:
    Call AtualizaPostgres(mvarSQL)
    mHdlADO.Execute(mvarSQL)
    If mClasseBD = 0 Then
      vPosStart = InStr(mvarSQL, "CREATE " & mTableComplemento & " TABLE")
      If vPosStart <> 0 Then
        vPosEnd = InStr(mvarSQL, "(")
        mvarTabelaAtu = Trim(Mid(mvarSQL, vPosStart + Len("CREATE " & mTableComplemento & " TABLE"), vPosEnd - vPosStart - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(mvarTabelaAtu)
      End If
    End If

    i = i + 1
    vPosStart = oProg.CR_SetProgresso(mvarProcAtu, i * vPercent)
    VB6Methods.DoEvents6()

    If mSVPackExec_Proc.Count = 0 Then Err.Raise(3)
    Select Case mSVPackExec_Proc.Pop
      Case 1
        GoTo Proximo1
      Case 2
        GoTo Proximo2
    End Select

  End Function

  ''' <summary>
  ''' Replaces PARAMETRO_ESOCIAL_GLOBAL when it has a column named paGloConteudoParam and creates it
  ''' when it is missing, using two steps of 50 each.
  ''' </summary>
  Public Function fSvcPack728() As String
    Dim mSVPackExec_Proc As New Stack(Of Integer)
    On Error GoTo Erro_Verifica
    Dim mvarSQL As String = ""
    Dim vPosStart, vPosEnd As Short
    Dim mvarProcAtu As String = ""
    Dim mvarTabelaAtu As String = ""
    Dim mvarMensagem As String = ""
    Dim i As Short
    Dim vPercent As Double
    Dim mvarInc As String = "", mvarAlt As String = "", mvarAP As String = "", mvarFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 728"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    vPercent = 100 / 2
    i = 0
    oProg.CR_SetProgresso("Verificação", vPercent * 1)
    VB6Methods.DoEvents6()

    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        mvarProcAtu = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack728 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    Call InicializaVariaveis(mvarAlt, mvarInc, mvarAP, mvarFP)

    ' Dropping happens only when the table exists and has that column; an existing table without
    ' it is left as it is and the CREATE below is skipped.
    If fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL") Then
      If fSeJaExisteColuna("PARAMETRO_ESOCIAL_GLOBAL", "paGloConteudoParam") Then
        mvarProcAtu = "Excluindo PARAMETRO_ESOCIAL_GLOBAL"
        ' Resume number 1 returns to Proximo0, so the CREATE check runs right after the drop and
        ' finds the table gone.
        mvarSQL = "DROP TABLE PARAMETRO_ESOCIAL_GLOBAL"
        mSVPackExec_Proc.Push(1)
        GoTo Atualiza_Versao
      End If
    End If
Proximo0:

    ' True both on a first install and right after the DROP above, so the table is rebuilt with
    ' the parGlo column names.
    If Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL") Then
      mvarProcAtu = "Criando PARAMETRO_ESOCIAL_GLOBAL"
      mvarSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_GLOBAL ("
      mvarSQL = mvarSQL & "parGloNroSequencial " & fTpDado(3, 0, True, 0)
      mvarSQL = mvarSQL & "parGloNomeParametro " & fTpDado(10, 70, False, 0)
      mvarSQL = mvarSQL & "parGloConteudoParam " & fTpDado(10, 250, False, 0)
      mvarSQL = mvarSQL & "parGloConteudoData " & fTpDado(8, 0, False, 0)
      mvarSQL = mvarSQL & "parGloConteudoValorInt " & fTpDado(4, 0, False, 0)
      mvarSQL = mvarSQL & "parGloConteudoValorDbl " & fTpDado(7, 0, False, 0)
      mvarSQL = mvarSQL & "Constraint PK_PARESGLOBAL "
      mvarSQL = mvarSQL & "Primary Key(parGloNroSequencial)"
      If mClasseBD = 1 Then
        mvarSQL = mvarSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        mvarSQL = mvarSQL & ") TABLESPACE " & gsTSDADOS
      Else
        mvarSQL = mvarSQL & ")"
      End If
      ' Number 2 resumes at Proximo1, past the create step, so the table is not built twice.
      mSVPackExec_Proc.Push(2)
      GoTo Atualiza_Versao
    End If
Proximo1:

    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack728 = ""
FINALIZAR:
    oProg.CR_Termina()
    Exit Function

Erro_Verifica:
    mvarMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mvarProcAtu & vbCrLf & mvarSQL
    If VB6Methods.MsgBox6(mvarMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
      Resume Next
    End If
    fSvcPack728 = mvarMensagem
    Resume FINALIZAR

Atualiza_Versao:
    Call AtualizaPostgres(mvarSQL)
    mHdlADO.Execute(mvarSQL)
    If mClasseBD = 0 Then
      vPosStart = InStr(mvarSQL, "CREATE " & mTableComplemento & " TABLE")
      If vPosStart <> 0 Then
        vPosEnd = InStr(mvarSQL, "(")
        mvarTabelaAtu = Trim(Mid(mvarSQL, vPosStart + Len("CREATE " & mTableComplemento & " TABLE"), vPosEnd - vPosStart - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(mvarTabelaAtu)
      End If
    End If

    i = i + 1
    vPosStart = oProg.CR_SetProgresso(mvarProcAtu, i * vPercent)
    VB6Methods.DoEvents6()

    If mSVPackExec_Proc.Count = 0 Then Err.Raise(3)
    ' Unlike the other levels, resume point 1 is Proximo0, which sits between the drop step and
    ' the create step.
    Select Case mSVPackExec_Proc.Pop
      Case 1
        GoTo Proximo0
      Case 2
        GoTo Proximo1
    End Select

  End Function

End Module
