' Brings the database schema up to update levels 505 and 506 by creating tables and adding or
' altering columns. Each function walks a fixed chain of labelled steps. A step builds one SQL
' statement in sSQL, pushes a step code on a local Stack and jumps to the shared
' AtualizaPostgreSQL block. That block runs the statement, advances the progress bar in oProg and
' pops the code to jump on to the next step. Tablespace names must be known before any CREATE when
' mClasseBD is 1, and InicializaVariaveis must fill the ALTER fragments before any ALTER is built.
Imports VBLibrary

Partial Module Pack1

  ''' <summary>
  ''' Returns an empty string once the chain reaches Cod509. It returns the tablespace message when
  ''' the prompt is declined, or the error text when the user stops after a failure. Most steps test
  ''' for a table or column first, so a rerun skips them. The cuaString ALTER is the exception: it
  ''' runs whenever CAMPO_USUARIO_ADM already exists.
  ''' </summary>
  Public Function fSvcPack505() As String
    ' The stack acts as a return address. Each branch pushes one step code before jumping, and
    ' AtualizaPostgreSQL pops it, so between steps it holds at most one entry.
    Dim oStack As New System.Collections.Generic.Stack(Of Integer)
    ' The handler is set before any work, so a failure in the prompt, in the existence checks or
    ' in a statement all land at TrataErro.
    On Error GoTo TrataErro
    
    Dim sSQL       As String: sSQL = ""
    ' iPos1 and iPos2 are Int16, so a position in sSQL past 32767 would overflow them.
    Dim iPos1 As Int16
    Dim iPos2 As Int16
    Dim sProcesso As String: sProcesso = ""
    Dim sNomeTabela    As String: sNomeTabela = ""
    Dim sMsgErr    As String: sMsgErr = ""
    Dim iPasso     As Int16
    Dim dPassoProg As Double
    
    Dim sInc As String: sInc = ""
    Dim sAlt As String: sAlt = ""
    Dim sAP As String: sAP = ""
    Dim sFP As String: sFP = ""
    
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #505"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    ' Each executed statement adds dPassoProg (100 / 9, one share for each statement the update
    ' can run), so the value stays within 100 before "Setando Versão" passes 100.
    dPassoProg = 100 / 9
    iPasso = 0
    ' The first share is shown before any check runs, so the bar has moved before the existence
    ' checks start.
    oProg.CR_SetProgresso("Verificação", dPassoProg * 1)
    VB6Methods.DoEvents6()
    
    ' Only when mClasseBD is 1 do the CREATE statements take tablespace clauses, so both names
    ' must be known first. SPTablespace is shown modally and gfTSStatus is read after it closes.
    ' When it is False the function leaves before any statement runs, and it calls CR_Termina
    ' itself because Sair is bypassed.
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
            
      If Not gfTSStatus Then
        fSvcPack505 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If
    
    ' sAlt, sInc, sAP and sFP are filled here. Missing columns use sInc with fTpDado
    ' mode 4. Existing columns use sAlt with mode 2.
    Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
    
    ' A table created here already has liaTipoBeneficiario, liaDtTermProrrogContr and liaCodTime.
    ' Step code 1 therefore sends control straight to CodGratif, skipping the liaDenomLote ALTER
    ' and the three column checks.
    If Not fSeJaExisteTabela("LOTE_INFO_ADM") Then
      sProcesso = "Criando LOTE_INFO_ADM"
      sSQL = "CREATE " & mTableComplemento & " TABLE LOTE_INFO_ADM ("
      sSQL = sSQL & "liaCodLote " & fTpDado(10, 10, True)
      sSQL = sSQL & "liaDenomLote " & fTpDado(10, 70, False)
      sSQL = sSQL & "liaCodEmpresa " & fTpDado(10, 3, False)
      sSQL = sSQL & "liaNroFilial " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaCodlotacao " & fTpDado(10, 17, False)
      sSQL = sSQL & "liaGeraHistLot " & fTpDado(10, 1, False)
      sSQL = sSQL & "liaTipoPessoa " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaCodSindicato " & fTpDado(10, 3, False)
      sSQL = sSQL & "liaCodHorario " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaCodCargo " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaIdEnqTab " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaCodTabSalarial " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaDtVigTabSal " & fTpDado(8, 0, False)
      sSQL = sSQL & "liaNivelSalarial " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaCodClasse " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaValorSalario " & fTpDado(7, 0, False)
      sSQL = sSQL & "liaMotivoHistSalario " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaTipoContrato " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaMotivoContrato " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaTipoSalario " & fTpDado(10, 1, False)
      sSQL = sSQL & "liaCodRecebimento " & fTpDado(10, 1, False)
      sSQL = sSQL & "liaCodGRPS " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaCodMaoObra " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaCodBancoPgto " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaDtInicioContrato " & fTpDado(8, 0, False)
      sSQL = sSQL & "liaDtTerminoContrato " & fTpDado(8, 0, False)
      sSQL = sSQL & "liaCategTrab " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaClasseContrib " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaOcorrencia " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaRAISComissao " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaRAISTpVinculo " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaRAISTpAdmissao " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaRAISTpSalario " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaRAISPartcipa " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaRacaCor " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaFGTSTpAdmissao " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaFGTSCodBanco " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaCAGEDTpAdmissao " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaEndRua " & fTpDado(10, 70, False)
      sSQL = sSQL & "liaEndNumero " & fTpDado(10, 10, False)
      sSQL = sSQL & "liaEndComplem " & fTpDado(10, 20, False)
      sSQL = sSQL & "liaEndBairro " & fTpDado(10, 30, False)
      sSQL = sSQL & "liaEndCidade " & fTpDado(10, 30, False)
      sSQL = sSQL & "liaEndEstado " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaEndCEP " & fTpDado(10, 8, False)
      sSQL = sSQL & "liaNacionalidade " & fTpDado(10, 3, False)
      sSQL = sSQL & "liaEstadoCivil " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaSexo " & fTpDado(10, 1, False)
      sSQL = sSQL & "liaGrauInstrucao " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaDiasVlTransp " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaNroPontosBeneficio " & fTpDado(3, 0, False)
      sSQL = sSQL & "liaCodPessoaSuperv " & fTpDado(4, 0, False)
      sSQL = sSQL & "liaTipoBeneficiario " & fTpDado(10, 2, False)
      sSQL = sSQL & "liaDtTermProrrogContr " & fTpDado(8, 0, False)
      sSQL = sSQL & "liaCodTime " & fTpDado(10, 17, False)
      sSQL = sSQL & "Constraint PK_LOTEINFOADM "
      sSQL = sSQL & "Primary Key(liaCodLote)"
      
      ' For mClasseBD 1 the primary key index goes to gsTSINDEX and the table to gsTSDADOS. The
      ' column list is closed after the USING INDEX clause. For any other class the list is simply
      ' closed.
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(1)
      GoTo AtualizaPostgreSQL
    End If
    
    ' An existing liaDenomLote is re-declared with the same arguments as in the CREATE, but in
    ' mode 2. When the column is absent, nothing runs and control falls through to CodTipoBenef.
    If fSeJaExisteColuna("LOTE_INFO_ADM", "liaDenomLote") Then
      sProcesso = "Alterando LOTE_INFO_ADM"
      sSQL = "ALTER TABLE LOTE_INFO_ADM" & sAlt & sAP
      sSQL = sSQL & "liaDenomLote " & fTpDado(10, 70, False, 2)
      sSQL = sSQL & sFP
      oStack.Push(2)
      GoTo AtualizaPostgreSQL
    End If
    
' CodTipoBenef, CodDtTermProrrog and CodCodTime each test one column. When it is present, control
' falls through to the next label without running a statement, so iPasso and the bar do not
' advance for skipped steps.
CodTipoBenef:

    If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaTipoBeneficiario") Then
      sProcesso = "Alterando LOTE_INFO_ADM"
      sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
      sSQL = sSQL & "liaTipoBeneficiario " & fTpDado(10, 2, False, 4)
      sSQL = sSQL & sFP
      oStack.Push(3)
      GoTo AtualizaPostgreSQL
    End If
    
CodDtTermProrrog:

    If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaDtTermProrrogContr") Then
      sProcesso = "Alterando LOTE_INFO_ADM"
      sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
      sSQL = sSQL & "liaDtTermProrrogContr " & fTpDado(8, 0, False, 4)
      sSQL = sSQL & sFP
      oStack.Push(4)
      GoTo AtualizaPostgreSQL
    End If
    
CodCodTime:

    If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaCodTime") Then
      sProcesso = "Alterando LOTE_INFO_ADM"
      sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
      sSQL = sSQL & "liaCodTime " & fTpDado(10, 17, False, 4)
      sSQL = sSQL & sFP
      oStack.Push(5)
      GoTo AtualizaPostgreSQL
    End If
    
CodGratif:

    ' Reached by falling through from CodCodTime, or by step codes 1 and 5. The five-column
    ' primary key repeats each column marked True in the fTpDado calls above.
    If Not fSeJaExisteTabela("GRATIF_PESSOA_ADM") Then
      sProcesso = "Criando GRATIF_PESSOA_ADM"
      sSQL = "CREATE " & mTableComplemento & " TABLE GRATIF_PESSOA_ADM ("
      sSQL = sSQL & "gpaCodPreCad " & fTpDado(4, 0, True)
      sSQL = sSQL & "gpaCodLote " & fTpDado(10, 10, True)
      sSQL = sSQL & "gpaCodTabela " & fTpDado(10, 8, True)
      sSQL = sSQL & "gpaDataVigencia " & fTpDado(8, 0, True)
      sSQL = sSQL & "gpaCodGratificacao " & fTpDado(10, 8, True)
      sSQL = sSQL & "gpaCodRubrica " & fTpDado(3, 0, False)
      sSQL = sSQL & "Constraint PK_GRATPESSADM "
      sSQL = sSQL & "Primary Key(gpaCodPreCad,gpaCodLote,gpaCodTabela,gpaDataVigencia,gpaCodGratificacao)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(6)
      GoTo AtualizaPostgreSQL
    End If
    
CodCampoUsuario:

    ' A freshly created CAMPO_USUARIO_ADM pushes code 7, which resumes at CodBnfOpcao. That skips
    ' the cuaString ALTER below.
    If Not fSeJaExisteTabela("CAMPO_USUARIO_ADM") Then
      sProcesso = "Criando CAMPO_USUARIO_ADM"
      sSQL = "CREATE " & mTableComplemento & " TABLE CAMPO_USUARIO_ADM ("
      sSQL = sSQL & "cuaCodPreCad " & fTpDado(4, 0, True)
      sSQL = sSQL & "cuaUsuNroSeql " & fTpDado(3, 0, True)
      sSQL = sSQL & "cuaCodLote " & fTpDado(10, 10, True)
      sSQL = sSQL & "cuaString " & fTpDado(10, 250, False)
      sSQL = sSQL & "cuaData " & fTpDado(8, 0, False)
      sSQL = sSQL & "cuaValorInt " & fTpDado(4, 0, False)
      sSQL = sSQL & "cuaValorDbl " & fTpDado(7, 0, False)
      sSQL = sSQL & "Constraint PK_CMPUSUARADM "
      sSQL = sSQL & "Primary Key(cuaCodPreCad,cuaUsuNroSeql,cuaCodLote)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(7)
      GoTo AtualizaPostgreSQL
    End If
    
    ' Reached only when CAMPO_USUARIO_ADM already existed. There is no column check here, so this
    ' ALTER runs on every pass, and code 8 then resumes at CodBnfOpcao.
    sProcesso = "Alterando CAMPO_USUARIO_ADM"
    sSQL = "ALTER TABLE CAMPO_USUARIO_ADM" & sAlt & sAP
    sSQL = sSQL & "cuaString " & fTpDado(10, 250, False, 2)
    sSQL = sSQL & sFP
    
    oStack.Push(8)
    GoTo AtualizaPostgreSQL
    
CodBnfOpcao:

    ' This is the last step. When the table exists, the Else branch jumps to Cod509 without
    ' running AtualizaPostgreSQL. Otherwise code 9 is pushed and the GoTo below runs the CREATE.
    If Not fSeJaExisteTabela("BNF_OPCAO_PESSOA_ADM") Then
      sProcesso = "Criando BNF_OPCAO_PESSOA_ADM"
      sSQL = "CREATE " & mTableComplemento & " TABLE BNF_OPCAO_PESSOA_ADM ("
      sSQL = sSQL & "bpaCodPreCad " & fTpDado(4, 0, True)
      sSQL = sSQL & "bpaNroDependente " & fTpDado(3, 0, True)
      sSQL = sSQL & "bpaCodBeneficio " & fTpDado(10, 8, True)
      sSQL = sSQL & "bpaCodPlano " & fTpDado(10, 8, True)
      sSQL = sSQL & "bpaCodLote " & fTpDado(10, 10, True)
      sSQL = sSQL & "bpaNroFaixa " & fTpDado(3, 0, False)
      sSQL = sSQL & "bpaTipoBeneficiario " & fTpDado(10, 2, True)
      sSQL = sSQL & "bpaLocalRepasse " & fTpDado(10, 10, False)
      sSQL = sSQL & "bpaNegociacao " & fTpDado(10, 10, False)
      sSQL = sSQL & "bpaEnquadramento " & fTpDado(3, 0, False)
      sSQL = sSQL & "Constraint PK_BNFOPPESSADM "
      sSQL = sSQL & "Primary Key(bpaCodPreCad,bpaCodBeneficio,bpaCodPlano,bpaNroDependente,bpaCodLote,bpaTipoBeneficiario)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(9)
    Else
      GoTo Cod509
    End If
    
    ' Only the CREATE branch reaches this line, because the Else branch has already jumped away.
    GoTo AtualizaPostgreSQL
    
Cod509:

    ' The bar is set to 100 here however many steps actually ran, from none up to the full chain.
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack505 = ""
    
' Both the success path and a declined error prompt end here, so CR_Termina has a single place on
' those paths.
Sair:

    oProg.CR_Termina()
    Exit Function
    
TrataErro:

    ' The message carries the error number, the description, the current step name and the SQL
    ' text being built or run, so the user can see which statement failed.
    sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      ' Resume Next continues at the statement after the one that failed. If mHdlADO.Execute
      ' failed, control goes on to the table-name step and the progress update, then pops the step
      ' code. The chain then carries on with the next step as though the statement had succeeded.
      Resume Next
    End If
    fSvcPack505 = sMsgErr
    ' When the user answers No, the message becomes the return value and Resume Sair closes the
    ' progress window.
    Resume Sair
    
AtualizaPostgreSQL:

    ' AtualizaPostgres receives the statement text before it is executed.
    AtualizaPostgres(sSQL)

    ' A failure here raises into TrataErro, which reports sProcesso and sSQL as they stand.
    mHdlADO.Execute(sSQL)
    
    If mClasseBD = 0 Then
      ' Only CREATE statements reach sSetPermiteStrNula, and only when mClasseBD is 0. ALTER
      ' statements never do. The table name is cut from sSQL between the CREATE prefix and the
      ' first bracket, so the text in front of the table name must keep its current shape.
      iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
      If iPos1 <> 0 Then
        iPos2 = InStr(sSQL, "(")
        sNomeTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE"))))
        Call sSetPermiteStrNula(sNomeTabela)
      End If
    End If
    
    ' iPasso counts only statements that reached this block, so skipped steps leave gaps below 100
    ' until Cod509 sets the bar to 100.
    iPasso = iPasso + 1
    ' iPos1 is reused here only to take the return value. Its earlier meaning is no longer
    ' needed.
    iPos1 = oProg.CR_SetProgresso(sProcesso, iPasso * dPassoProg)
    VB6Methods.DoEvents6()
    
    ' An empty stack means this block was entered without a push. Err.Raise then hands control to
    ' TrataErro rather than letting Pop throw.
    If oStack.Count = 0 Then
      Err.Raise(3)
    End If
    
    ' Maps each code to the step after the one just run. For example, code 3, pushed after adding
    ' liaTipoBeneficiario, resumes at CodDtTermProrrog. Codes 1 and 5 share CodGratif, and codes 7
    ' and 8 share CodBnfOpcao.
    Select Case (oStack.Pop())
       
      Case 1
        GoTo CodGratif
        
      Case 2
        GoTo CodTipoBenef
        
      Case 3
        GoTo CodDtTermProrrog
        
      Case 4
        GoTo CodCodTime
        
      Case 5
        GoTo CodGratif
        
      Case 6
        GoTo CodCampoUsuario
        
      Case 7
        GoTo CodBnfOpcao
        
      Case 8
        GoTo CodBnfOpcao
        
      Case 9
        GoTo Cod509
        
    End Select
  
  End Function

  ''' <summary>
  ''' Runs the same step chain for three document tables, each created only when missing, and
  ''' returns an empty string when it reaches Cod506. Failures are handled as in fSvcPack505.
  ''' </summary>
  Public Function fSvcPack506() As String
    Dim oStack As New System.Collections.Generic.Stack(Of Integer)
    On Error GoTo TrataErro
    
    Dim sSQL       As String: sSQL = ""
    Dim iPos1 As Int16
    Dim iPos2 As Int16
    Dim sProcesso As String: sProcesso = ""
    Dim sNomeTabela    As String: sNomeTabela = ""
    Dim sMsgErr    As String: sMsgErr = ""
    Dim iPasso     As Int16
    Dim dPassoProg As Double
    
    Dim sInc As String: sInc = ""
    Dim sAlt As String: sAlt = ""
    Dim sAP As String: sAP = ""
    Dim sFP As String: sFP = ""
    
    With oProg
      .CR_iAtivaGlobal = False
      .CR_iPermiteInterromper = False
      .CR_iTituloJanela = "Atualização #506"
      .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    ' Each of the three CREATE statements adds 100 / 3. When all three run, the third reaches 100
    ' before "Setando Versão" sets it again.
    dPassoProg = 100 / 3
    iPasso = 0
    oProg.CR_SetProgresso("Verificação", dPassoProg * 1)
    VB6Methods.DoEvents6()
    
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
      sProcesso = "Solicitação Tablespaces"
      SPTablespace.Show(1)
            
      If Not gfTSStatus Then
        fSvcPack506 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
      End If
    End If
    
    Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
    
    ' Step code 1 resumes at CodDocDetalhe. When the table exists, control falls straight through
    ' to that label.
    If Not fSeJaExisteTabela("DOCUMENTO_GRUPO") Then
      sProcesso = "Criando DOCUMENTO_GRUPO"
      sSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_GRUPO ("
      sSQL = sSQL & "CodGrupo " & fTpDado(10, 10, True)
      sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False)
      sSQL = sSQL & "Constraint PK_DOCCOLGRUPO "
      sSQL = sSQL & "Primary Key(CodGrupo)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(1)
      GoTo AtualizaPostgreSQL
    End If
    
CodDocDetalhe:

    ' The primary key is CodGrupo plus CodDocumento.
    If Not fSeJaExisteTabela("DOCUMENTO_DETALHE") Then
      sProcesso = "Criando DOCUMENTO_DETALHE"
      sSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_DETALHE ("
      sSQL = sSQL & "CodGrupo " & fTpDado(10, 10, True)
      sSQL = sSQL & "CodDocumento " & fTpDado(10, 10, True)
      sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False)
      sSQL = sSQL & "CodIdentificacao " & fTpDado(10, 10, False)
      sSQL = sSQL & "Localizacao " & fTpDado(10, 250, False)
      sSQL = sSQL & "Constraint PK_DOCCOLDETALH "
      sSQL = sSQL & "Primary Key(CodGrupo,CodDocumento)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(2)
      GoTo AtualizaPostgreSQL
    End If
    
CodDocParametros:

    ' The last step. An existing table jumps directly to Cod506, while a new one pushes code 3 and
    ' takes the GoTo below.
    If Not fSeJaExisteTabela("DOCUMENTO_PARAMETROS") Then
      sProcesso = "Criando DOCUMENTO_PARAMETROS"
      sSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_PARAMETROS ("
      sSQL = sSQL & "TipoArquivo " & fTpDado(10, 10, True)
      sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False)
      sSQL = sSQL & "ProgramaVisualizador " & fTpDado(10, 250, False)
      sSQL = sSQL & "Constraint PK_DOCCOLPARAM "
      sSQL = sSQL & "Primary Key(TipoArquivo)"
      
      If mClasseBD = 1 Then
        sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
        sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
      Else
        sSQL = sSQL & ")"
      End If
      
      oStack.Push(3)
    Else
      GoTo Cod506
    End If
    
    GoTo AtualizaPostgreSQL
    
Cod506:

    ' The bar is set to 100 even when none of the three tables needed creating.
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack506 = ""
    
Sair:

    oProg.CR_Termina()
    Exit Function
    
TrataErro:

    sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
    If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      ' As in fSvcPack505, a failed Execute followed by Yes still advances the progress and pops
      ' the step code, so the next table is tried.
      Resume Next
    End If
    fSvcPack506 = sMsgErr
    Resume Sair
    
AtualizaPostgreSQL:

    AtualizaPostgres(sSQL)

    mHdlADO.Execute(sSQL)
    
    If mClasseBD = 0 Then
      iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
      If iPos1 <> 0 Then
        iPos2 = InStr(sSQL, "(")
        ' For example, if mTableComplemento were X, the prefix "CREATE X TABLE" has length 14. For
        ' "CREATE X TABLE DOCUMENTO_GRUPO (" iPos1 is 1 and "(" is at 32. Mid then takes 32 - 1 -
        ' 14 = 17 characters from position 15, and Trim leaves DOCUMENTO_GRUPO.
        sNomeTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE"))))
        Call sSetPermiteStrNula(sNomeTabela)
      End If
    End If
    
    iPasso = iPasso + 1
    iPos1 = oProg.CR_SetProgresso(sProcesso, iPasso * dPassoProg)
    VB6Methods.DoEvents6()
    
    ' Guards Pop against an empty stack by raising into TrataErro.
    If oStack.Count = 0 Then
      Err.Raise(3)
    End If
    
    ' Codes 1 and 2 resume at the next table check, and code 3 finishes at Cod506.
    Select Case (oStack.Pop())
       
      Case 1
        GoTo CodDocDetalhe
        
      Case 2
        GoTo CodDocParametros
        
      Case 3
        GoTo Cod506
        
    End Select
  
  End Function

End Module
