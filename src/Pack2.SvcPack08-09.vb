' Applies schema updates 8 and 9 to the database behind mHdlADO, adding missing columns and tables
' and then writing a version row in DB_VERSAO. Each step builds one SQL statement, pushes a
' numeric code onto a local stack and jumps to a shared block. That block runs the statement,
' records nullable-string settings for new tables when mClasseBD is 0, advances the oProg window,
' and pops the code to jump to the next step. Checks with fSeJaExisteColuna and fSeJaExisteTabela
' skip most steps already applied. Each function returns an empty string on success or an error
' text.
Partial Module Pack2

  ''' <summary>
  ''' Returns one of four things: an empty string, the tablespace notice, mMsgErro from a failed
  ''' LOTACAO_MDO conversion phase, or the error text when the user stops after a failure.
  ''' </summary>
  Public Function fSvcPack08() As String

    Dim sSql As String, sFase As String, sTabela As String, sErro As String
    Dim dPercent As Double, iProg As Short, iRetorno As Short
    Dim iPosIni As Short, iPosFim As Short
    Dim mAlt As String = "", mInc As String = "", mAP As String = "", mFP As String = ""

    ' Holds the code of the step to resume after the shared block at Label15, emulating a call and
    ' return. Each step pushes one code and the block pops it at once, so the stack holds at most
    ' one entry between steps.
    Dim tSTC As New System.Collections.Generic.Stack(Of Integer)

    ' Any runtime error, including a failing Execute, jumps to TrataErro, which reports sFase and
    ' sSql, so each step sets them before jumping to Label15.
    On Error GoTo TrataErro

    sSql = ""
    sFase = ""
    sTabela = ""
    sErro = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #8"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' Splits the bar into eleven shares of about 9.09; the check phase shows one share before any
    ' statement runs.
    dPercent = 100 / 11
    iProg = 0

    oProg.CR_SetProgresso("Verificação", dPercent * 1)
    VBLibrary.VB6Methods.DoEvents6()

    ' For mClasseBD 1 every CREATE below appends USING INDEX TABLESPACE and TABLESPACE clauses, so
    ' both names must be set. Show(1, ...) opens the form modally, and gfTSStatus tells whether
    ' the user supplied them.
    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        sFase = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack08 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    ' Fills mAlt, mInc, mAP and mFP by reference; every ALTER statement below is assembled from
    ' them, so this must run before the first step.
    Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

    If Not fSeJaExisteColuna("TRN_EVENTO", "eveDuracaoEvento") Then

      sFase = "Alterando TRN_EVENTO"
      sSql = "ALTER TABLE TRN_EVENTO" & mInc & mAP
      sSql = sSql & "eveDuracaoEvento " & fTpDado(10, 5, False, 4)
      sSql = sSql & mFP
      ' Code 1 sends the dispatcher to Label1 once the statement has run.
      tSTC.Push(1)
      GoTo Label15

    Else

      ' Runs when the column already exists. It uses mAlt instead of mInc and passes 2 as
      ' the last fTpDado argument, so a statement is executed in both branches. Codes 1 and 2 both
      ' resume at Label1.
      sFase = "Alterando TRN_EVENTO"
      sSql = "ALTER TABLE TRN_EVENTO" & mAlt & mAP
      sSql = sSql & "eveDuracaoEvento " & fTpDado(10, 5, False, 2)
      sSql = sSql & mFP
      tSTC.Push(2)
      GoTo Label15

    End If

    Label1:

    If fSeJaExisteTabela("T_LOTACAO_MDO") Then

      ' Without LOTACAO_MDO an earlier run stopped after dropping it, so T_LOTACAO_MDO holds the
      ' only copy of its rows: the table is created again and refilled from it.
      If Not fSeJaExisteTabela("LOTACAO_MDO") Then GoTo Label4
      ' When both tables exist, the leftover temporary copy is dropped so that Label2 creates it
      ' again.
      sSql = "DROP TABLE T_LOTACAO_MDO"
      tSTC.Push(3)
      GoTo Label15

    End If

    Label2:

    ' T_LOTACAO_MDO is normally absent here, either because it never existed or because code 3
    ' just dropped it. It can still exist when that DROP failed and the user chose to continue,
    ' and then the whole LOTACAO_MDO rebuild is skipped through Label6.
    If Not fSeJaExisteTabela("T_LOTACAO_MDO") Then

      sFase = "Criando tabela temporária para LOTACAO_MDO"
      sSql = "CREATE " & mTableComplemento & " TABLE T_LOTACAO_MDO ("
      sSql = sSql & "lmoCodEmpresa " & fTpDado(10, 3, True, 0)
      sSql = sSql & "lmoCodLotacao " & fTpDado(10, 17, True, 0)
      sSql = sSql & "lmoCodMaoObra " & fTpDado(10, 2, False, 0)
      ' The temporary key covers only company and lotacao, and lmoCodMaoObra passes False. In the
      ' LOTACAO_MDO built at Label4, lmoCodMaoObra joins the key and passes True.
      sSql = sSql & " CONSTRAINT PK_T_LOTACAO_MDO"
      sSql = sSql & " PRIMARY KEY (lmoCodEmpresa,lmoCodLotacao)"

      If mClasseBD = 1 Then
        sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
        sSql = sSql & ") TABLESPACE " & gsTSDADOS
      Else
        sSql = sSql & ")"
      End If

      tSTC.Push(4)
      GoTo Label15

    Else

      GoTo Label6

    End If

    Label3:

    ' Runs after the temporary table exists and before LOTACAO_MDO is dropped. On failure
    ' LOTACAO_MDO is kept, and the function returns mMsgErro without running the remaining steps
    ' or the version row.
    If Not fConverteFase1LotMDO() Then
      fSvcPack08 = mMsgErro
      GoTo Label13
    End If

    ' Code 5 leads to Label4, which recreates LOTACAO_MDO with a three-column key.
    sSql = "DROP TABLE LOTACAO_MDO"
    tSTC.Push(5)
    GoTo Label15

    Label4:

    sFase = "Criando nova tabela para LOTACAO_MDO"
    sSql = "CREATE " & mTableComplemento & " TABLE LOTACAO_MDO ("
    sSql = sSql & "lmoCodEmpresa " & fTpDado(10, 3, True, 0)
    sSql = sSql & "lmoCodLotacao " & fTpDado(10, 17, True, 0)
    ' lmoCodMaoObra now passes True like the other two key columns, matching its place in the
    ' primary key.
    sSql = sSql & "lmoCodMaoObra " & fTpDado(10, 2, True, 0)
    sSql = sSql & " CONSTRAINT PK_LOTACAO_MDO"
    sSql = sSql & " PRIMARY KEY (lmoCodEmpresa,lmoCodLotacao,lmoCodMaoObra)"

    If mClasseBD = 1 Then
      sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
      sSql = sSql & ") TABLESPACE " & gsTSDADOS
    Else
      sSql = sSql & ")"
    End If

    tSTC.Push(6)
    GoTo Label15

    Label5:

    ' Runs only after the new LOTACAO_MDO exists. A failure ends the update as in phase one and
    ' leaves T_LOTACAO_MDO in place for the check at Label1 on the next run.
    If Not fConverteFase2LotMDO() Then
      fSvcPack08 = mMsgErro
      GoTo Label13
    End If

    Label6:

    If Not fSeJaExisteColuna("LOTACAO", "lotVincProjeto") Then

      sFase = "Alterando LOTACAO"
      sSql = "ALTER TABLE LOTACAO" & mInc & mAP
      sSql = sSql & "lotVincProjeto " & fTpDado(3, 0, False, 4)
      sSql = sSql & mFP
      tSTC.Push(7)
      GoTo Label15

    End If

    Label7:

    If Not fSeJaExisteTabela("LOTACAO_TIME") Then

      sFase = "Criando tabela temporária para LOTACAO_TIME"
      sSql = "CREATE " & mTableComplemento & " TABLE LOTACAO_TIME ("
      sSql = sSql & "ltmCodEmpresa " & fTpDado(10, 3, True, 0)
      sSql = sSql & "ltmCodLotacao " & fTpDado(10, 17, True, 0)
      sSql = sSql & "ltmCodTime " & fTpDado(10, 17, True, 0)
      sSql = sSql & " CONSTRAINT PK_LOTACAO_TIME"
      sSql = sSql & " PRIMARY KEY (ltmCodEmpresa,ltmCodLotacao,ltmCodTime)"

      If mClasseBD = 1 Then
        sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
        sSql = sSql & ") TABLESPACE " & gsTSDADOS
      Else
        sSql = sSql & ")"
      End If

      tSTC.Push(8)
      GoTo Label15

    End If

    Label8:

    If Not fSeJaExisteTabela("CES_LOTACAO_LOCAL") Then

      sFase = "Criando CES_LOTACAO_LOCAL"
      sSql = "CREATE " & mTableComplemento & " TABLE CES_LOTACAO_LOCAL ("
      sSql = sSql & "cllCodEmpresa " & fTpDado(10, 3, True, 0)
      sSql = sSql & "cllNroFilial " & fTpDado(3, 0, True, 0)
      sSql = sSql & "cllCodLotacao " & fTpDado(10, 17, True, 0)
      sSql = sSql & "cllCodCargo " & fTpDado(10, 8, True, 0)
      sSql = sSql & "cllDescricaoLocal1 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal2 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal3 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal4 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal5 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal6 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal7 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal8 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "cllDescricaoLocal9 " & fTpDado(10, 250, False, 0)
      sSql = sSql & "Constraint PK_CESLOTLOC "
      sSql = sSql & "Primary Key(cllCodEmpresa,cllNroFilial,cllCodLotacao,cllCodCargo)"

      If mClasseBD = 1 Then
        sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
        sSql = sSql & ") TABLESPACE " & gsTSDADOS
      Else
        sSql = sSql & ")"
      End If

      tSTC.Push(9)
      GoTo Label15

    End If

    Label9:

    If Not fSeJaExisteColuna("DEPENDENTE", "depDINumero") Then

      sFase = "Alterando DEPENDENTE"
      sSql = "ALTER TABLE DEPENDENTE" & mInc & mAP
      ' In ALTER statements that add several columns, the last column passes 4 to fTpDado and the
      ' earlier ones pass 3; CREATE columns pass 0.
      sSql = sSql & "depDINumero " & fTpDado(10, 20, False, 3)
      sSql = sSql & "depDIDtEmissao " & fTpDado(8, 0, False, 3)
      sSql = sSql & "depDIOrgaoEmissor " & fTpDado(10, 10, False, 3)
      sSql = sSql & "depDIEstado " & fTpDado(10, 2, False, 4)
      sSql = sSql & mFP
      tSTC.Push(10)
      GoTo Label15

    End If

    Label10:

    sFase = "Alterando DB_VERSAO"
    ' Deleting any existing '7700SP8' row before the INSERT means a rerun leaves one version row
    ' instead of two.
    sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP8'"
    tSTC.Push(11)
    GoTo Label15

    Label11:

    sSql = "INSERT INTO DB_VERSAO VALUES("
    ' Today's date is formatted as dd/mm/yyyy and then passed to CR_fFormatDataEdit with mClasseBD
    ' to get the date literal for the current database type.
    sSql = sSql & "'7700SP8'," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    tSTC.Push(12)
    GoTo Label15

    Label12:

    ' Sets 100 whatever the number of statements run. If only the two version statements ran, the
    ' bar would otherwise stop at 2 × 9.09 ≈ 18.2.
    oProg.CR_SetProgresso("Setando Versão", 100)

    ' Only the completed path clears the result. Label13 is also reached from conversion failures
    ' and from a No answer in TrataErro, which keep the message already assigned.
    fSvcPack08 = ""

    Label13:

    oProg.CR_Termina()

    Exit Function

    TrataErro:

    sErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine
    sErro = sErro & "Processo: " & sFase & vbNewLine
    sErro = sErro & sSql

    If VBLibrary.VB6Methods.MsgBox6(sErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      ' Resumes at the statement after the failing one. After a failed Execute, the step's
      ' statement is skipped, but progress still advances and the popped code moves on to the next
      ' step.
      Resume Next
    Else
      fSvcPack08 = sErro
      ' Closes the progress window through Label13 and returns the error text.
      Resume Label13
    End If

    Label15:

    ' AtualizaPostgres receives each statement before mHdlADO executes the same text.
    Call AtualizaPostgres(sSql)
    mHdlADO.Execute(sSql)

    If mClasseBD = 0 Then
      ' InStr returns 0 for ALTER, DROP, DELETE and INSERT statements, so only CREATE TABLE
      ' statements reach sSetPermiteStrNula.
      iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
      If iPosIni Then
        ' In every CREATE built here, the first "(" follows the table name. The slice from just
        ' after TABLE up to it, once trimmed, gives a name such as CES_LOTACAO_LOCAL.
        iPosFim = InStr(sSql, "(")
        'Armazena os nomes de campos que NAO PODEM SER NULO.
        '! diz ao Access que pode ser nulo !
        sTabela = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(sTabela)
      End If
    End If

    iProg = iProg + 1
    ' Each executed statement adds 100 / 11, one share of the 11 statements this update can run.
    iRetorno = oProg.CR_SetProgresso(sFase, iProg * dPercent)
    VBLibrary.VB6Methods.DoEvents6()

    GoTo Label16

    Label16:

    ' An empty stack means the block was reached without a pushed code. Error 3 is raised and goes
    ' through TrataErro like any other failure.
    If tSTC.Count = 0 Then
      Err.Raise(3)
    End If

    ' Each code names the label after the step that pushed it, which fixes the order of steps. The
    ' order is the TRN_EVENTO column, the LOTACAO_MDO rebuild, LOTACAO, LOTACAO_TIME,
    ' CES_LOTACAO_LOCAL, DEPENDENTE, and then the version rows.
    Select Case tSTC.Pop
      Case 1, 2
        GoTo Label1
      Case 3
        GoTo Label2
      Case 4
        GoTo Label3
      Case 5
        GoTo Label4
      Case 6
        GoTo Label5
      Case 7
        GoTo Label7
      Case 8
        GoTo Label8
      Case 9
        GoTo Label9
      Case 10
        GoTo Label10
      Case 11
        GoTo Label11
      Case 12
        GoTo Label12
    End Select

    Exit Function

  End Function

  ''' <summary>
  ''' Adds columns to six existing tables, creates TPCTTRCT and LANCAMENTO_CONTABIL_COMPL when
  ''' missing, then writes version '7700SP9'. It uses the same stack dispatcher as update 8, here at
  ''' Label12 and Label13, and has no conversion steps, so its only failure texts are the tablespace
  ''' notice and the error text.
  ''' </summary>
  Public Function fSvcPack09() As String

    Dim sSql As String, sFase As String, sTabela As String, sErro As String
    Dim dPercent As Double, iProg As Short, iRetorno As Short
    Dim iPosIni As Short, iPosFim As Short
    Dim mAlt As String = "", mInc As String = "", mAP As String = "", mFP As String = ""

    ' Same single-entry return stack as in update 8, popped at Label13.
    Dim tSTC As New System.Collections.Generic.Stack(Of Integer)

    On Error GoTo TrataErro

    sSql = ""
    sFase = ""
    sTabela = ""
    sErro = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #9"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With

    ' Ten shares of 10 each cover eight optional statements and the two version statements, so a
    ' full run reaches 10 × 10 = 100 at the INSERT.
    dPercent = 100 / 10
    iProg = 0

    oProg.CR_SetProgresso("Verificação", dPercent * 1)
    VBLibrary.VB6Methods.DoEvents6()

    If mClasseBD = 1 Then
      If gsTSDADOS = "" Or gsTSINDEX = "" Then
        sFase = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        If Not gfTSStatus Then
          fSvcPack09 = "Tablespaces não informadas!"
          oProg.CR_Termina()
          Exit Function
        End If
      End If
    End If

    ' Must run before the first ALTER, which is built from these four values.
    Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

    If Not fSeJaExisteColuna("TERMO_RESC_HEADER", "trhPensaoAlimFGTS") Then

      sFase = "Alterando TERMO_RESC_HEADER"
      sSql = "ALTER TABLE TERMO_RESC_HEADER" & mInc & mAP
      sSql = sSql & "trhPensaoAlimFGTS " & fTpDado(7, 0, False, 4)
      sSql = sSql & mFP
      tSTC.Push(1)
      GoTo Label12

    End If

    Label0:

    If Not fSeJaExisteColuna("SINDICATO", "sinCodigoSindical") Then

      sFase = "Alterando SINDICATO"
      sSql = "ALTER TABLE SINDICATO" & mInc & mAP
      sSql = sSql & "sinCodigoSindical " & fTpDado(10, 20, False, 4)
      sSql = sSql & mFP
      tSTC.Push(2)
      GoTo Label12

    End If

    Label1:

    If Not fSeJaExisteColuna("TIPCONTR", "cadCodTipoContrTRCT") Then

      sFase = "Alterando TIPCONTR"
      sSql = "ALTER TABLE TIPCONTR" & mInc & mAP
      sSql = sSql & "cadCodTipoContrTRCT " & fTpDado(10, 2, False, 4)
      sSql = sSql & mFP
      tSTC.Push(3)
      GoTo Label12

    End If

    Label2:

    If Not fSeJaExisteTabela("TPCTTRCT") Then

      sFase = "Criando TPCTTRCT"
      sSql = "CREATE " & mTableComplemento & " TABLE TPCTTRCT ("
      sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
      sSql = sSql & "cadDenominacao " & fTpDado(10, 50, False, 0)
      sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
      sSql = sSql & "Constraint PK_TPCTTRCT "
      sSql = sSql & "Primary Key(cadCodDetAssunto)"

      If mClasseBD = 1 Then
        sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
        sSql = sSql & ") TABLESPACE " & gsTSDADOS
      Else
        sSql = sSql & ")"
      End If

      tSTC.Push(4)
      GoTo Label12

    End If

    Label3:

    ' Only trdCodRubrica3 is checked, yet six columns are added. If it exists, the whole ALTER is
    ' skipped whatever the state of the other five.
    If Not fSeJaExisteColuna("TERMO_RESC_DETALHE", "trdCodRubrica3") Then

      sFase = "Alterando TERMO_RESC_DETALHE"
      sSql = "ALTER TABLE TERMO_RESC_DETALHE" & mInc & mAP
      sSql = sSql & "trdCodRubrica3 " & fTpDado(3, 0, False, 3)
      sSql = sSql & "trdReferencia3 " & fTpDado(7, 0, False, 3)
      sSql = sSql & "trdValor3 " & fTpDado(7, 0, False, 3)
      sSql = sSql & "trdDenRubrica1 " & fTpDado(10, 70, False, 3)
      sSql = sSql & "trdDenRubrica2 " & fTpDado(10, 70, False, 3)
      sSql = sSql & "trdDenRubrica3 " & fTpDado(10, 70, False, 4)
      sSql = sSql & mFP
      tSTC.Push(5)
      GoTo Label12

    End If

    Label4:

    If Not fSeJaExisteTabela("LANCAMENTO_CONTABIL_COMPL") Then

      sFase = "Criando LANCAMENTO_CONTABIL_COMPL"
      sSql = "CREATE " & mTableComplemento & " TABLE LANCAMENTO_CONTABIL_COMPL ("
      sSql = sSql & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
      sSql = sSql & "lctDataCompet " & fTpDado(4, 0, True, 0)
      sSql = sSql & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
      sSql = sSql & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
      sSql = sSql & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
      sSql = sSql & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
      sSql = sSql & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
      sSql = sSql & "lctCodigoArea " & fTpDado(10, 17, False, 0)
      sSql = sSql & "lctDenominacaoArea " & fTpDado(10, 70, False, 0)
      sSql = sSql & "Constraint PK_LCTOCTBLCOPL "
      ' The key spans seven columns, each passed True; lctCodigoArea and lctDenominacaoArea stay
      ' outside it and pass False.
      sSql = sSql & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito)"

      If mClasseBD = 1 Then
        sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
        sSql = sSql & ") TABLESPACE " & gsTSDADOS
      Else
        sSql = sSql & ")"
      End If

      tSTC.Push(6)
      GoTo Label12

    End If

    Label5:

    If Not fSeJaExisteColuna("PESSOA_FUNC", "pffSiglaPessoa") Then

      sFase = "Alterando PESSOA_FUNC"
      sSql = "ALTER TABLE PESSOA_FUNC" & mInc & mAP
      sSql = sSql & "pffSiglaPessoa " & fTpDado(10, 10, False, 3)
      ' As in update 8, the last column of a multi-column ALTER passes 4 and the earlier ones pass
      ' 3.
      sSql = sSql & "pffIdTimeSheet " & fTpDado(4, 0, False, 4)
      sSql = sSql & mFP
      tSTC.Push(7)
      GoTo Label12

    End If

    Label6:

    If Not fSeJaExisteColuna("RGL_GRUPO_HORARIO", "CHTimeSheet") Then

      sFase = "Alterando RGL_GRUPO_HORARIO"
      sSql = "ALTER TABLE RGL_GRUPO_HORARIO" & mInc & mAP
      sSql = sSql & "CHTimeSheet " & fTpDado(7, 0, False, 4)
      sSql = sSql & mFP
      tSTC.Push(8)
      GoTo Label12

    End If

    Label7:

    sFase = "Alterando DB_VERSAO"
    ' Removes any existing '7700SP9' row first, so a rerun still leaves a single version row.
    sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP9'"
    tSTC.Push(9)
    GoTo Label12

    Label8:

    sSql = "INSERT INTO DB_VERSAO VALUES("
    ' The date literal is built the same way as in update 8, through CR_fFormatDataEdit with
    ' mClasseBD.
    sSql = sSql & "'7700SP9'," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
    tSTC.Push(10)
    GoTo Label12

    Label9:

    ' Forces the bar to 100 even when steps were skipped and fewer than ten statements ran.
    oProg.CR_SetProgresso("Setando Versão", 100)

    ' The empty result is set only here; Label10 keeps any message assigned earlier.
    fSvcPack09 = ""

    Label10:

    oProg.CR_Termina()

    Exit Function

    TrataErro:

    sErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine
    sErro = sErro & "Processo: " & sFase & vbNewLine
    sErro = sErro & sSql

    If VBLibrary.VB6Methods.MsgBox6(sErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      ' After a failed statement, Resume Next continues into the rest of the shared block, so the
      ' step is skipped and the next code is popped.
      Resume Next
    Else
      fSvcPack09 = sErro
      Resume Label10
    End If

    Label12:

    ' Runs every statement of update 9, in the same way as Label15 in update 8.
    Call AtualizaPostgres(sSql)
    mHdlADO.Execute(sSql)

    If mClasseBD = 0 Then
      ' Only CREATE TABLE statements match; the table name is sliced between TABLE and the first
      ' "(".
      iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
      If iPosIni Then
        iPosFim = InStr(sSql, "(")
        'Armazena os nomes de campos que NAO PODEM SER NULO.
        '! diz ao Access que pode ser nulo !
        sTabela = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(sTabela)
      End If
    End If

    iProg = iProg + 1
    iRetorno = oProg.CR_SetProgresso(sFase, iProg * dPercent)
    VBLibrary.VB6Methods.DoEvents6()

    GoTo Label13

    Label13:

    ' Reached without a pushed code, error 3 is raised and handled by TrataErro.
    If tSTC.Count = 0 Then
      Err.Raise(3)
    End If

    ' Unlike update 8, each code has its own label, and Label0 follows the first step.
    Select Case tSTC.Pop
      Case 1
        GoTo Label0
      Case 2
        GoTo Label1
      Case 3
        GoTo Label2
      Case 4
        GoTo Label3
      Case 5
        GoTo Label4
      Case 6
        GoTo Label5
      Case 7
        GoTo Label6
      Case 8
        GoTo Label7
      Case 9
        GoTo Label8
      Case 10
        GoTo Label9
    End Select

    Exit Function

  End Function

End Module
