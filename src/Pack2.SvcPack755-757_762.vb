' Four database update routines, each applying one fixed set of schema changes and returning an
' empty string on success or an error text otherwise. Each routine works like VB6 GoSub/Return.
' Before jumping to its ExecutaCmd block it pushes a step number on mControleGoTo. ExecutaCmd runs
' mCmd, advances the progress window, pops that number and jumps to the label of the next step.
' Checks through fSeJaExisteTabela and fSeJaExisteColuna skip steps whose result is already
' present, except that fSvcPack762 drops and recreates its table. When mClasseBD is 1 the DDL
' carries tablespace clauses from gsTSDADOS and gsTSINDEX, which are requested first if blank;
' errors go to a handler that shows the failing command and lets the user skip it or stop.
Imports VBLibrary.VB6Methods

Partial Module Pack2
  ''' <summary>
  ''' Rebuilds ESO_S1210_PAGTO_REND_TRAB: an existing copy is dropped and four tables named after it
  ''' with a suffix are emptied, then the table and its IdEvento index are created. Returns "" on
  ''' success, the tablespace message if the prompt yields none, or the error text when the user
  ''' stops after a failure.
  ''' </summary>
  Public Function fSvcPack762() As String
    ' Holds the step to resume at after ExecutaCmd; each step pushes one number right before its
    ' GoTo and ExecutaCmd pops it, so the stack holds at most one entry at a time.
    Dim mControleGoTo As New Stack(Of Integer)
    ' Any error from here on, including a failing command inside ExecutaCmd, lands in
    ' Erro_Renamed.
    On Error GoTo Erro_Renamed

    Dim mCmd As String = ""
    Dim wPosVirgula, wCont As Short
    Dim mProcesso As String = ""
    Dim mNomeTabela As String = ""
    Dim mErro As String = ""
    Dim mContProc As Short
    Dim mRegsProc As Double
    Dim mInc As String = ""
    Dim mAlt As String = ""
    Dim mAP As String = ""
    Dim mFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 762"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' Each executed command adds mRegsProc (100 / 7), so the seventh command reports 100.
    mRegsProc = 100 / 7 : mContProc = 0
    ' Shows the first step's share before any command runs; CShort rounds 14.29 to 14.
    oProg.CR_SetProgresso("Verificação", CShort(mRegsProc * 1))
    DoEvents6()

    ' Branches for mClasseBD 1 append gsTSINDEX and gsTSDADOS into the DDL, so both must be filled
    ' before any command is built.
    If (mClasseBD = 1) And
          (gsTSDADOS = "" Or gsTSINDEX = "") Then
      mProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)
      ' After the prompt, a False gfTSStatus ends the routine without running anything; the
      ' progress window is closed here because Final_Renamed is not reached on this path.
      If Not gfTSStatus Then
        fSvcPack762 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    InicializaVariaveis(mAlt, mInc, mAP, mFP)

    '    ----------------------------------
    '    Atualiza tabela
    '    ESO_S1210_PAGTO_REND_TRAB
    '    ----------------------------------
    If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
      ' Step 1 chains through the four DELETE steps and only then reaches CriaTab1, which now
      ' finds the table gone and recreates it.
      mProcesso = "Removendo ESO_S1210_PAGTO_REND_TRAB"
      mCmd = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB"
      mControleGoTo.Push(1)
      GoTo ExecutaCmd
    Else
      ' With no table to drop, the DROP and DELETE steps are skipped; only CREATE and CREATE INDEX
      ' run, so the bar reaches 29 (2 × 14.29) before Parte_Final sets 100.
      GoTo CriaTab1
    End If

DeleteTab1:
    ' These four DELETEs run only on the path where the main table was dropped, so their rows are
    ' cleared whenever that table is rebuilt.
    mCmd = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB_PAG"
    mControleGoTo.Push(2)
    GoTo ExecutaCmd

DeleteTab2:
    mCmd = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB_PAGI"
    mControleGoTo.Push(3)
    GoTo ExecutaCmd

DeleteTab3:
    mCmd = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB_PAGP"
    mControleGoTo.Push(4)
    GoTo ExecutaCmd

DeleteTab4:
    mCmd = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB_PAGR"
    mControleGoTo.Push(5)
    GoTo ExecutaCmd

CriaTab1:
    ' Checked again because a failed DROP may have been skipped by the user; the table then still
    ' exists and the routine ends without creating it or the index.
    If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
      mProcesso = "Criando ESO_S1210_PAGTO_REND_TRAB"

      mCmd = "CREATE " + mTableComplemento + " TABLE ESO_S1210_PAGTO_REND_TRAB ("
      ' The third fTpDado argument is True for exactly the five columns listed in the primary key
      ' below.
      mCmd = mCmd + "DataGeracao " + fTpDado(8, 0, True, 0)
      mCmd = mCmd + "HoraGeracao " + fTpDado(10, 8, True, 0)
      mCmd = mCmd + "CodEmpresa " + fTpDado(10, 3, True, 0)
      mCmd = mCmd + "Competencia " + fTpDado(4, 0, True, 0)
      mCmd = mCmd + "NroFilial " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "cpfTrab " + fTpDado(10, 20, True, 0)
      mCmd = mCmd + "nisTrab " + fTpDado(10, 20, False, 0)
      mCmd = mCmd + "CodPessoa " + fTpDado(4, 0, False, 0)
      mCmd = mCmd + "chvIdentificacao " + fTpDado(10, 50, False, 0)
      mCmd = mCmd + "matricula " + fTpDado(10, 30, False, 0)
      mCmd = mCmd + "ESTipoCategoria " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "ESTipoVinculo " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "IndExportacao " + fTpDado(10, 1, False, 0)
      mCmd = mCmd + "Exportado " + fTpDado(10, 1, False, 0)
      mCmd = mCmd + "Evento " + fTpDado(10, 6, False, 0)
      mCmd = mCmd + "idEvento " + fTpDado(10, 50, False, 0)
      mCmd = mCmd + "indRetificacao " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "nrRecibo " + fTpDado(10, 50, False, 0)
      mCmd = mCmd + "indApuracao " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "perApuracao " + fTpDado(10, 7, False, 0)
      mCmd = mCmd + "tpAmb " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "procEmi " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "verProc " + fTpDado(10, 20, False, 0)
      mCmd = mCmd + "tpInscricao " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "nrInscricao " + fTpDado(10, 20, False, 0)
      mCmd = mCmd + "nomeTrab " + fTpDado(10, 80, False, 0)
      mCmd = mCmd + "VrDedDep " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "nrReciboRetorno " + fTpDado(10, 50, False, 0)
      mCmd = mCmd + "Constraint PK_S1210RNTR "
      mCmd = mCmd + "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"
      ' For mClasseBD 1 the key index goes to gsTSINDEX and the table to gsTSDADOS; the column
      ' list is closed before TABLESPACE because that clause follows it.
      If mClasseBD = 1 Then
        mCmd = mCmd + " USING INDEX TABLESPACE " + gsTSINDEX
        mCmd = mCmd + ") TABLESPACE " + gsTSDADOS
      Else
        mCmd = mCmd + ")"
      End If
      mControleGoTo.Push(6)
      GoTo ExecutaCmd
    Else
      GoTo Parte_Final
    End If

CriaIndex1:
    ' Cria indice da tabela ESO_S1210_PAGTO_REND_TRAB
    ' IdEvento
    mProcesso = "Criando Indice ID de ESO_S1210_PAGTO_REND_TRAB"
    ' Only step 6 leads here, so the index is created only right after the table itself was
    ' created.
    mCmd = "CREATE INDEX IDX_S1210 ON ESO_S1210_PAGTO_REND_TRAB(IdEvento)"
    If mClasseBD = 1 Then
      mCmd = mCmd + " TABLESPACE " + gsTSINDEX
    End If
    mControleGoTo.Push(7)
    GoTo ExecutaCmd

    '    ----------------------------------------
    '    Finaliza programa
    '    ----------------------------------------
Parte_Final:
    ' Set to 100 explicitly because a run that skips the DROP and DELETE steps ends below the full
    ' count.
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack762 = ""
Final_Renamed:
    oProg.CR_Termina()
    Exit Function

Erro_Renamed:
    mErro = "(" + CStr(Err.Number) + ")-" + Err.Description + vbCrLf + "Processo: " + mProcesso + vbCrLf + mCmd
    ' Yes resumes at the statement after the failed one. When that was mHdlADO.Execute, the rest
    ' of ExecutaCmd still advances progress and pops the step, so only the failed command is
    ' skipped.
    If MsgBox6(mErro + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      Resume Next
    End If
    ' No returns the error text, and Resume Final_Renamed closes the progress window and exits,
    ' leaving the remaining steps undone.
    fSvcPack762 = mErro
    Resume Final_Renamed

ExecutaCmd:
    ' Every step arrives here with its command in mCmd. The text is handed to AtualizaPostgres and
    ' then run on mHdlADO, and the number on mControleGoTo decides where control goes afterwards.
    AtualizaPostgres(mCmd)
    mHdlADO.Execute(mCmd)

    '    ----------------------------------
    '    Se Access
    '    ----------------------------------
    If mClasseBD = 0 Then
      ' Only a CREATE TABLE command matches, since InStr gives 0 otherwise. The table name is cut
      ' from the end of that prefix up to the first "(", so it depends on the command keeping that
      ' prefix layout.
      wPosVirgula = InStr(mCmd, "CREATE " + mTableComplemento + " TABLE")
      If wPosVirgula Then
        wCont = InStr(mCmd, "(")
        ' For "CREATE <complement> TABLE ESO_S1210_PAGTO_REND_TRAB (", the cut starts right after
        ' TABLE and stops before "(", and Trim drops the spaces, leaving
        ' ESO_S1210_PAGTO_REND_TRAB.
        mNomeTabela = Trim(Mid(mCmd, wPosVirgula + Len("CREATE " + mTableComplemento + " TABLE"), wCont - wPosVirgula - Len("CREATE " + mTableComplemento + " TABLE")))
        sSetPermiteStrNula(mNomeTabela)
      End If
    End If
    mContProc = mContProc + 1
    ' mContProc counts executed commands; with 100/7 per command CShort yields 14, 29, 43, 57, 71,
    ' 86 and 100.
    wPosVirgula = oProg.CR_SetProgresso(mProcesso, CShort(mContProc * mRegsProc))
    DoEvents6()

    '    ----------------------------------------
    '                Funções VB6
    '    ----------------------------------------
    If mControleGoTo.Count = 0 Then
      ' Guards against reaching ExecutaCmd without a pushed step; raising error 3 sends control to
      ' Erro_Renamed like a failed command.
      Err.Raise(3)
    End If

    With mControleGoTo
      ' Each pushed number maps to the label of the next step, so a new step needs both a new Push
      ' value and a matching Case here.
      Select Case .Pop()
        Case 1
          GoTo DeleteTab1

        Case 2
          GoTo DeleteTab2

        Case 3
          GoTo DeleteTab3

        Case 4
          GoTo DeleteTab4

        Case 5
          GoTo CriaTab1

        Case 6
          GoTo CriaIndex1

        Case 7
          GoTo Parte_Final

      End Select
    End With
  End Function

  ''' <summary>
  ''' Adds a sequence column to PROGRAMACAO_LIC_PREMIO and HIST_LIC_PREMIO_GOZO and puts it into
  ''' each table's primary key. For each table lacking the column, the old key is dropped, the
  ''' column is added and set to 1 on every row, and a three-column key is created.
  ''' </summary>
  Public Function fSvcPack755() As String
    Dim mControleGoTo As New Stack(Of Integer)
    On Error GoTo Erro_Renamed

    Dim mCmd As String = ""
    Dim wPosVirgula, wCont As Short
    Dim mProcesso As String = ""
    Dim mNomeTabela As String = ""
    Dim mErro As String = ""
    Dim mContProc As Short
    Dim mRegsProc As Double
    Dim mInc As String = ""
    Dim mAlt As String = ""
    Dim mAP As String = ""
    Dim mFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 755"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' Eight commands when both tables change. CShort rounds halves to even, so the bar shows 12,
    ' 25, 38, 50, 62, 75, 88, 100. A single table's four commands stop at 50, since Parte_Final
    ' here sets no 100.
    mRegsProc = 100 / 8 : mContProc = 0
    oProg.CR_SetProgresso("Verificação", CShort(mRegsProc * 1))
    DoEvents6()

    If (mClasseBD = 1) And
          (gsTSDADOS = "" Or gsTSINDEX = "") Then
      mProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)
      If Not gfTSStatus Then
        fSvcPack755 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    ' mInc, mAP and mFP are filled here. The ALTER TABLE steps below wrap their column
    ' definitions in them.
    InicializaVariaveis(mAlt, mInc, mAP, mFP)

    '-----------------------------------------------
    '   Rotinas
    '-----------------------------------------------

    mProcesso = "Atualizando as tabelas da Licença Prêmio..."
    '--------------------------
    '   Programação Licença Prêmio
    '--------------------------

    If Not fSeJaExisteColuna("PROGRAMACAO_LIC_PREMIO", "plpNroSeq") Then
      ' The old key goes first because the new key PK_LICP1 is built over the column added next.
      mCmd = "ALTER TABLE PROGRAMACAO_LIC_PREMIO DROP "
      mCmd = mCmd + " Constraint PK_LICP "
      mControleGoTo.Push(1)
      GoTo ExecutaCmd
    Else
      ' A table that already has the column is skipped whole; HIST_LIC_PREMIO_GOZO is checked on
      ' its own at AlteraHLPG.
      GoTo AlteraHLPG
    End If
AlteraPLP:
    mProcesso = "Alterando PROGRAMACAO_LIC_PREMIO"
    mCmd = "ALTER TABLE PROGRAMACAO_LIC_PREMIO" + mInc + mAP
    mCmd = mCmd + " plpNroSeq " + fTpDado(3, 0, False, 4)
    mCmd = mCmd + mFP
    mControleGoTo.Push(2)
    GoTo ExecutaCmd

AlteraPLP2:
    ' Every row gets 1 so the column is filled before it joins the primary key; the new key is
    ' then unique only if rows are already unique on plpCodPessoa with plpInicPerAquisitivo.
    mCmd = "UPDATE PROGRAMACAO_LIC_PREMIO SET plpNroSeq = 1"
    mControleGoTo.Push(3)
    GoTo ExecutaCmd
AlteraPLP3:
    ' A table holds one primary key, so if dropping PK_LICP failed and the user continued, adding
    ' PK_LICP1 is likely to fail too.
    mCmd = "ALTER TABLE PROGRAMACAO_LIC_PREMIO ADD "
    mCmd = mCmd + " Constraint PK_LICP1 "
    mCmd = mCmd + " Primary Key(plpCodPessoa, plpNroSeq, plpInicPerAquisitivo)"
    mControleGoTo.Push(4)
    GoTo ExecutaCmd

    '--------------------------
    '   HIST_LIC_PREMIO_GOZO
    '--------------------------

AlteraHLPG:
    If Not fSeJaExisteColuna("HIST_LIC_PREMIO_GOZO", "hlgNroSeq") Then
      mProcesso = "Alterando HIST_LIC_PREMIO_GOZO"
      mCmd = "ALTER TABLE HIST_LIC_PREMIO_GOZO DROP "
      mCmd = mCmd + "Constraint PK_LICPGZ "
      mControleGoTo.Push(5)
      GoTo ExecutaCmd
    Else
      ' When hlgNroSeq already exists the routine ends here, whether or not the first block ran.
      GoTo Parte_Final
    End If

AlteraHLPG2:
    mCmd = "ALTER TABLE HIST_LIC_PREMIO_GOZO" + mInc + mAP
    mCmd = mCmd + " hlgNroSeq " + fTpDado(3, 0, False, 4)
    mCmd = mCmd + mFP
    mControleGoTo.Push(6)
    GoTo ExecutaCmd
AlteraHLPG3:
    ' Same reason as for plpNroSeq: the column needs a value on every row before it joins
    ' PK_LICPGZ1 with hlgCodPessoa and hlgInicPerAquisitivo.
    mCmd = "UPDATE HIST_LIC_PREMIO_GOZO SET hlgNroSeq = 1"
    mControleGoTo.Push(7)
    GoTo ExecutaCmd
AlteraHLPG4:
    mCmd = "ALTER TABLE HIST_LIC_PREMIO_GOZO ADD "
    mCmd = mCmd + " Constraint PK_LICPGZ1 "
    mCmd = mCmd + " Primary Key(hlgCodPessoa, hlgNroSeq, hlgInicPerAquisitivo)"
    mControleGoTo.Push(8)
    GoTo ExecutaCmd

    '    ----------------------------------------
    '    Finaliza programa
    '    ----------------------------------------
Parte_Final:
    fSvcPack755 = ""
Final_Renamed:
    oProg.CR_Termina()
    Exit Function

Erro_Renamed:
    mErro = "(" + CStr(Err.Number) + ")-" + Err.Description + vbCrLf + "Processo: " + mProcesso + vbCrLf + mCmd
    If MsgBox6(mErro + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      Resume Next
    End If
    fSvcPack755 = mErro
    Resume Final_Renamed

ExecutaCmd:
    AtualizaPostgres(mCmd)
    mHdlADO.Execute(mCmd)

    '    ----------------------------------
    '    Se Access
    '    ----------------------------------
    If mClasseBD = 0 Then
      wPosVirgula = InStr(mCmd, "CREATE " + mTableComplemento + " TABLE")
      If wPosVirgula Then
        wCont = InStr(mCmd, "(")
        mNomeTabela = Trim(Mid(mCmd, wPosVirgula + Len("CREATE " + mTableComplemento + " TABLE"), wCont - wPosVirgula - Len("CREATE " + mTableComplemento + " TABLE")))
        sSetPermiteStrNula(mNomeTabela)
      End If
    End If
    mContProc = mContProc + 1
    wPosVirgula = oProg.CR_SetProgresso(mProcesso, CShort(mContProc * mRegsProc))
    DoEvents6()

    '    ----------------------------------------
    '                Funções VB6
    '    ----------------------------------------
    If mControleGoTo.Count = 0 Then
      Err.Raise(3)
    End If

    With mControleGoTo
      ' Cases 1 to 4 walk PROGRAMACAO_LIC_PREMIO and 5 to 8 HIST_LIC_PREMIO_GOZO; case 4 hands
      ' over to the column check for the second table.
      Select Case .Pop()
        Case 1
          GoTo AlteraPLP

        Case 2
          GoTo AlteraPLP2

        Case 3
          GoTo AlteraPLP3

        Case 4
          GoTo AlteraHLPG

        Case 5
          GoTo AlteraHLPG2

        Case 6
          GoTo AlteraHLPG3

        Case 7
          GoTo AlteraHLPG4

        Case 8
          GoTo Parte_Final

      End Select
    End With
  End Function

  ''' <summary>
  ''' Adds bnpUsaValorAdicional to BNF_BENEFICIO_PLANO and creates BNF_PLANO_VALOR_TEMP, each only
  ''' when missing.
  ''' </summary>
  Public Function fSvcPack756() As String
    Dim mControleGoTo As New Stack(Of Integer)
    On Error GoTo Erro_Renamed

    Dim mCmd As String = ""
    Dim wPosVirgula, wCont As Short
    Dim mProcesso As String = ""
    Dim mNomeTabela As String = ""
    Dim mErro As String = ""
    Dim mContProc As Short
    Dim mRegsProc As Double
    Dim mInc As String = ""
    Dim mAlt As String = ""
    Dim mAP As String = ""
    Dim mFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 756"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' At most two commands, giving 50 and then 100; the initial Verificação call already shows 50.
    mRegsProc = 100 / 2 : mContProc = 0
    oProg.CR_SetProgresso("Verificação", CShort(mRegsProc * 1))
    DoEvents6()

    If (mClasseBD = 1) And
          (gsTSDADOS = "" Or gsTSINDEX = "") Then
      mProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)
      If Not gfTSStatus Then
        fSvcPack756 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    ' mInc, mAP and mFP are filled here and wrap the column definition of the ALTER
    ' TABLE below.
    InicializaVariaveis(mAlt, mInc, mAP, mFP)

    '-----------------------------------------------
    '   Rotinas
    '-----------------------------------------------

    mProcesso = "Atualizando as tabelas de BNF_BENEFICIO_PLANO"
    '--------------------------
    '   BNF_BENEFICIO_PLANO
    '--------------------------

    If Not fSeJaExisteColuna("BNF_BENEFICIO_PLANO", "bnpUsaValorAdicional") Then
      ' There is no Else, so when the column exists control falls through to CriaTemp, the same
      ' label step 1 returns to.
      mCmd = "ALTER TABLE BNF_BENEFICIO_PLANO" + mInc + mAP
      mCmd = mCmd + "bnpUsaValorAdicional " + fTpDado(3, 0, False, 4)
      mCmd = mCmd + mFP
      mControleGoTo.Push(1)
      GoTo ExecutaCmd
    End If

    '--------------------------
    '   BNF_PLANO_VALOR_TEMP
    '--------------------------
CriaTemp:
    If Not fSeJaExisteTabela("BNF_PLANO_VALOR_TEMP") Then
      mProcesso = "Criando BNF_PLANO_VALOR_TEMP"
      mCmd = "CREATE " + mTableComplemento + " TABLE BNF_PLANO_VALOR_TEMP ("
      ' As in the other CREATE TABLE commands, the columns passed True as third fTpDado argument
      ' are exactly the primary-key columns.
      mCmd = mCmd + "bpvCodEmpresa " + fTpDado(10, 3, True, 0)
      mCmd = mCmd + "bpvCodBeneficio " + fTpDado(10, 8, True, 0)
      mCmd = mCmd + "bpvCodPlano " + fTpDado(10, 8, True, 0)
      mCmd = mCmd + "bpvTipoBeneficiario " + fTpDado(10, 2, True, 0)
      mCmd = mCmd + "bpvNroFaixa " + fTpDado(3, 0, True, 0)
      mCmd = mCmd + "bpvValor " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "bpvIdadeInicial " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "bpvIdadeLimite " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "bpvPercEmpresa " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "bpvNroPontos " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "bpvVlrFxEmpresa " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "bpvValorAntigo " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "bpvValorAdicional " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "bpvPercentual " + fTpDado(7, 0, False, 0)
      mCmd = mCmd + "Constraint PK_PLNVLRTMP "
      mCmd = mCmd + "Primary Key(bpvCodEmpresa, bpvCodBeneficio, bpvCodPlano, bpvTipoBeneficiario, bpvNroFaixa)"
      If mClasseBD = 1 Then
        mCmd = mCmd + " USING INDEX TABLESPACE " + gsTSINDEX
        mCmd = mCmd + ") TABLESPACE " + gsTSDADOS
      Else
        mCmd = mCmd + ")"
      End If
      ' The Push is inside the If and the GoTo ExecutaCmd after it; the Else jumps away, so
      ' ExecutaCmd is reached only with step 2 pushed.
      mControleGoTo.Push(2)
    Else
      GoTo Parte_Final
    End If
    GoTo ExecutaCmd

    '    ----------------------------------------
    '    Finaliza programa
    '    ----------------------------------------
Parte_Final:
    fSvcPack756 = ""
Final_Renamed:
    oProg.CR_Termina()
    Exit Function

Erro_Renamed:
    mErro = "(" + CStr(Err.Number) + ")-" + Err.Description + vbCrLf + "Processo: " + mProcesso + vbCrLf + mCmd
    If MsgBox6(mErro + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      Resume Next
    End If
    fSvcPack756 = mErro
    Resume Final_Renamed

ExecutaCmd:
    AtualizaPostgres(mCmd)
    mHdlADO.Execute(mCmd)

    '    ----------------------------------
    '    Se Access
    '    ----------------------------------
    If mClasseBD = 0 Then
      ' The BNF_PLANO_VALOR_TEMP command matches here, so for mClasseBD 0 that table name is
      ' passed to sSetPermiteStrNula.
      wPosVirgula = InStr(mCmd, "CREATE " + mTableComplemento + " TABLE")
      If wPosVirgula Then
        wCont = InStr(mCmd, "(")
        mNomeTabela = Trim(Mid(mCmd, wPosVirgula + Len("CREATE " + mTableComplemento + " TABLE"), wCont - wPosVirgula - Len("CREATE " + mTableComplemento + " TABLE")))
        sSetPermiteStrNula(mNomeTabela)
      End If
    End If
    mContProc = mContProc + 1
    wPosVirgula = oProg.CR_SetProgresso(mProcesso, CShort(mContProc * mRegsProc))
    DoEvents6()

    '    ----------------------------------------
    '                Funções VB6
    '    ----------------------------------------
    If mControleGoTo.Count = 0 Then
      Err.Raise(3)
    End If

    With mControleGoTo
      ' Step 1 resumes at the table check, step 2 ends the routine.
      Select Case .Pop()
        Case 1
          GoTo CriaTemp

        Case 2
          GoTo Parte_Final

      End Select
    End With
  End Function

  ''' <summary>
  ''' Creates CST_BRK_BENEFICIO, CST_BRK_CARGO and CST_BRK_FOLHA, each only if missing. Every table
  ''' is checked on its own, so a run continues with whichever tables are still absent.
  ''' </summary>
  Public Function fSvcPack757() As String
    Dim mControleGoTo As New Stack(Of Integer)
    On Error GoTo Erro_Renamed

    Dim mCmd As String = ""
    Dim wPosVirgula, wCont As Short
    Dim mProcesso As String = ""
    Dim mNomeTabela As String = ""
    Dim mErro As String = ""
    Dim mContProc As Short
    Dim mRegsProc As Double
    Dim mInc As String = ""
    Dim mAlt As String = ""
    Dim mAP As String = ""
    Dim mFP As String = ""

    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização 757"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    ' At most three commands, showing 33, 67 and 100; with fewer tables missing the bar stops
    ' lower, for example 33 after a single creation.
    mRegsProc = 100 / 3 : mContProc = 0
    oProg.CR_SetProgresso("Verificação", CShort(mRegsProc * 1))
    DoEvents6()

    If (mClasseBD = 1) And
          (gsTSDADOS = "" Or gsTSINDEX = "") Then
      mProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1, Nothing)
      If Not gfTSStatus Then
        fSvcPack757 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If

    InicializaVariaveis(mAlt, mInc, mAP, mFP)

    '-----------------------------------------------
    '   Rotinas
    '-----------------------------------------------
    If Not fSeJaExisteTabela("CST_BRK_BENEFICIO") Then
      mProcesso = "Criando CST_BRK_BENEFICIO"
      mCmd = "CREATE " + mTableComplemento + " TABLE CST_BRK_BENEFICIO ("
      mCmd = mCmd + "CodBeneficio " + fTpDado(10, 8, True, 0)
      mCmd = mCmd + "Beneficio " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "Constraint PK_BRKBEN "
      mCmd = mCmd + "Primary Key(CodBeneficio)"
      If mClasseBD = 1 Then
        mCmd = mCmd + " USING INDEX TABLESPACE " + gsTSINDEX
        mCmd = mCmd + ") TABLESPACE " + gsTSDADOS
      Else
        mCmd = mCmd + ")"
      End If
      mControleGoTo.Push(1)
      GoTo ExecutaCmd
    End If
' Reached from step 1 or by falling through when CST_BRK_BENEFICIO already exists.
CriaBRKCAR:
    If Not fSeJaExisteTabela("CST_BRK_CARGO") Then
      mProcesso = "Criando CST_BRK_CARGO"
      mCmd = "CREATE " + mTableComplemento + " TABLE CST_BRK_CARGO ("
      mCmd = mCmd + "CodCargo " + fTpDado(10, 8, True, 0)
      mCmd = mCmd + "ARV " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "ACT " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "PREMIO " + fTpDado(3, 0, False, 0)
      mCmd = mCmd + "Constraint PK_BRKCAR "
      mCmd = mCmd + "Primary Key(CodCargo)"
      If mClasseBD = 1 Then
        mCmd = mCmd + " USING INDEX TABLESPACE " + gsTSINDEX
        mCmd = mCmd + ") TABLESPACE " + gsTSDADOS
      Else
        mCmd = mCmd + ")"
      End If
      mControleGoTo.Push(2)
      GoTo ExecutaCmd
    End If
CriaBRKFOLHA:
    If Not fSeJaExisteTabela("CST_BRK_FOLHA") Then
      mProcesso = "Criando CST_BRK_FOLHA"
      mCmd = "CREATE " + mTableComplemento + " TABLE CST_BRK_FOLHA ("
      mCmd = mCmd + "CodFolha " + fTpDado(10, 4, True, 0)
      mCmd = mCmd + "Constraint PK_BRKFOL "
      mCmd = mCmd + "Primary Key(CodFolha)"
      If mClasseBD = 1 Then
        mCmd = mCmd + " USING INDEX TABLESPACE " + gsTSINDEX
        mCmd = mCmd + ") TABLESPACE " + gsTSDADOS
      Else
        mCmd = mCmd + ")"
      End If
      mControleGoTo.Push(3)
    Else
      ' When CST_BRK_FOLHA exists the routine ends here, whatever the first two checks did.
      GoTo Parte_Final
    End If
    GoTo ExecutaCmd

    '    ----------------------------------------
    '    Finaliza programa
    '    ----------------------------------------
Parte_Final:
    fSvcPack757 = ""
Final_Renamed:
    oProg.CR_Termina()
    Exit Function

Erro_Renamed:
    mErro = "(" + CStr(Err.Number) + ")-" + Err.Description + vbCrLf + "Processo: " + mProcesso + vbCrLf + mCmd
    If MsgBox6(mErro + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      Resume Next
    End If
    fSvcPack757 = mErro
    Resume Final_Renamed

ExecutaCmd:
    AtualizaPostgres(mCmd)
    mHdlADO.Execute(mCmd)

    '    ----------------------------------
    '    Se Access
    '    ----------------------------------
    If mClasseBD = 0 Then
      ' All three commands here are CREATE TABLE, so for mClasseBD 0 each new table name reaches
      ' sSetPermiteStrNula.
      wPosVirgula = InStr(mCmd, "CREATE " + mTableComplemento + " TABLE")
      If wPosVirgula Then
        wCont = InStr(mCmd, "(")
        mNomeTabela = Trim(Mid(mCmd, wPosVirgula + Len("CREATE " + mTableComplemento + " TABLE"), wCont - wPosVirgula - Len("CREATE " + mTableComplemento + " TABLE")))
        sSetPermiteStrNula(mNomeTabela)
      End If
    End If
    mContProc = mContProc + 1
    wPosVirgula = oProg.CR_SetProgresso(mProcesso, CShort(mContProc * mRegsProc))
    DoEvents6()

    '    ----------------------------------------
    '                Funções VB6
    '    ----------------------------------------
    If mControleGoTo.Count = 0 Then
      Err.Raise(3)
    End If

    With mControleGoTo
      ' Step 1 leads to the CST_BRK_CARGO check, 2 to CST_BRK_FOLHA, 3 to the end.
      Select Case .Pop()
        Case 1
          GoTo CriaBRKCAR

        Case 2
          GoTo CriaBRKFOLHA

        Case 3
          GoTo Parte_Final

      End Select
    End With
  End Function
End Module
