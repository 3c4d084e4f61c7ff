' Two schema-update routines create, drop and alter database tables. Each returns an empty string
' when it finishes, or an error text when the run is refused or stopped. Each routine walks
' numbered steps. A step tests whether a table or column exists, builds one SQL command in sCmd,
' pushes the number of the step to resume at onto PilhaRetorno, and jumps to a shared SEGUE block.
' SEGUE runs the command, passes a newly created table's name to sSetPermiteStrNula when mClasseBD
' = 0, advances the oProg progress window, and pops the stack to jump back. A single error handler
' shows the failing command and lets the user skip it or stop, and every exit path closes the
' progress window through CR_Termina.
Imports VBLibrary.VB6Methods

Partial Module Pack1
    ''' <summary>
    ''' Returns an empty string when the last step is reached, the tablespace message when the
    ''' prompt is not completed, and the formatted error text when the user stops at an error.
    ''' </summary>
    Public Function fSvcPack692() As String
        ' Each step pushes exactly one number before jumping to SEGUE, which pops it, so the stack
        ' holds at most one entry at a time.
        Dim PilhaRetorno As New Stack(Of Integer)
        ' Any runtime error from here on, including a failing SQL command, goes to STP_ERR, which
        ' can resume at the statement after the failing one.
        On Error GoTo STP_ERR
        Dim sCmd As String = "", sTabela As String = ""
        Dim iPosCreate As Short, iPosPAR As Short, iStep As Short
        Dim sProcesso As String = "", sLinhaErr As String = ""
        Dim iCont As Short
        Dim nPorc As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sComplAlterar As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 692"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Progress advances by nPorc (100 / 9) per executed command, so it reaches 100 only when all
        ' nine run.
        nPorc = 100 / 9
        iCont = 0
        ' The first tick shows one step's share, about 11.1. The first executed command sets 1 *
        ' 11.1 again, so the bar only visibly moves from the second command on.
        oProg.CR_SetProgresso("Verificação", nPorc * 1)
        DoEvents6()
        ' Tablespace names are only used when mClasseBD = 1, where the CREATE commands append
        ' TABLESPACE clauses. If either global name is empty, SPTablespace is shown and gfTSStatus
        ' is read afterwards; False ends the update before any table is touched.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack692 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Runs before any step because the ALTER commands below concatenate sInc,
        ' sAP and sFP after this call.
        Call InicializaVariaveis(sTabela, sInc, sAP, sFP)

        ' Created only when missing, so an existing WEB_APROVACAO keeps its current definition and
        ' rows.
        If Not fSeJaExisteTabela("WEB_APROVACAO") Then
            sProcesso = "Criando WEB_APROVACAO"
            sCmd = "CREATE " & mTableComplemento & " TABLE WEB_APROVACAO ("
            ' fTpDado's result follows each column name with nothing between, so the column-list
            ' separators come from its return value. In every CREATE here, the columns passed True
            ' as third argument are exactly the primary-key columns.
            sCmd = sCmd & "Rotina " & fTpDado(3, 0, True)
            sCmd = sCmd & "Niveis " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa1 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN1 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa2 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN2 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa3 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN3 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa4 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN4 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa5 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN5 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa6 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN6 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa7 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN7 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa8 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN8 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa9 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN9 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoa10 " & fTpDado(4, 0, False)
            sCmd = sCmd & "SN10 " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoaResp " & fTpDado(4, 0, False)
            sCmd = sCmd & "Habilitado " & fTpDado(3, 0, False)
            sCmd = sCmd & "Constraint PK_WAPROV "
            sCmd = sCmd & "Primary Key(Rotina)"
            ' For mClasseBD = 1 the index tablespace clause follows the key and the data
            ' tablespace follows the closing parenthesis of the column list; otherwise the list is
            ' simply closed.
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            ' SEGUE pops this 1 after executing the CREATE and jumps to STP_1.
            PilhaRetorno.Push(1)
            GoTo STP_ATUALIZA
        End If
STP_1:
        ' A DROP here followed by the CREATE at STP_2 rebuilds WEB_APROVACAO_STATUS on every run,
        ' losing its rows. If the DROP fails and the user continues, STP_2 still finds the table
        ' and skips the CREATE.
        If fSeJaExisteTabela("WEB_APROVACAO_STATUS") Then
            sProcesso = "Removendo WEB_APROVACAO_STATUS"
            sCmd = "DROP TABLE WEB_APROVACAO_STATUS"
            PilhaRetorno.Push(2)
            GoTo STP_ATUALIZA
        End If
STP_2:
        If Not fSeJaExisteTabela("WEB_APROVACAO_STATUS") Then
            sProcesso = "Criando WEB_APROVACAO_STATUS"
            sCmd = "CREATE " & mTableComplemento & " TABLE WEB_APROVACAO_STATUS ("
            sCmd = sCmd & "Rotina " & fTpDado(3, 0, True)
            sCmd = sCmd & "Nivel " & fTpDado(3, 0, True)
            sCmd = sCmd & "CodPessoaRequis " & fTpDado(4, 0, True)
            sCmd = sCmd & "CodPessoaRequisitado " & fTpDado(4, 0, True)
            sCmd = sCmd & "DataEnvio " & fTpDado(8, 0, False)
            sCmd = sCmd & "CodPessoaAprov " & fTpDado(4, 0, False)
            sCmd = sCmd & "DataAprov " & fTpDado(8, 0, False)
            sCmd = sCmd & "Notificacao " & fTpDado(3, 0, False)
            sCmd = sCmd & "NroReq " & fTpDado(4, 0, True)
            sCmd = sCmd & "Constraint PK_WAPROVST "
            sCmd = sCmd & "Primary Key(Rotina, Nivel, CodPessoaRequis, CodPessoaRequisitado, NroReq)"
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            PilhaRetorno.Push(3)
            GoTo STP_ATUALIZA
        End If
STP_3:
        ' Unlike the dropped tables, WEB_CES_QL_VAGA is only created when missing.
        If Not fSeJaExisteTabela("WEB_CES_QL_VAGA") Then
            sProcesso = "Criando WEB_CES_QL_VAGA"
            sCmd = "CREATE " & mTableComplemento & " TABLE WEB_CES_QL_VAGA ("
            sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True)
            sCmd = sCmd & "NroVaga " & fTpDado(4, 0, True)
            sCmd = sCmd & "CodEmpLotacao " & fTpDado(10, 3, False)
            sCmd = sCmd & "CodLotacao " & fTpDado(10, 17, False)
            sCmd = sCmd & "TipoPessoa " & fTpDado(10, 2, False)
            sCmd = sCmd & "CodEmpCargo " & fTpDado(10, 3, False)
            sCmd = sCmd & "CodCargo " & fTpDado(10, 8, False)
            sCmd = sCmd & "NroFilial " & fTpDado(3, 0, False)
            sCmd = sCmd & "CompetenciaCriacao " & fTpDado(4, 0, False)
            sCmd = sCmd & "DataCriacao " & fTpDado(8, 0, False)
            sCmd = sCmd & "Descricao1Vaga " & fTpDado(10, 250, False)
            sCmd = sCmd & "Descricao2Vaga " & fTpDado(10, 250, False)
            sCmd = sCmd & "Descricao3Vaga " & fTpDado(10, 250, False)
            sCmd = sCmd & "Descricao4Vaga " & fTpDado(10, 250, False)
            sCmd = sCmd & "Observacao1 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Observacao2 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Observacao3 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Observacao4 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Desabilitada " & fTpDado(3, 0, False)
            sCmd = sCmd & "CompetDesabilitacao " & fTpDado(4, 0, False)
            sCmd = sCmd & "DataDesabilitacao " & fTpDado(8, 0, False)
            sCmd = sCmd & "Situacao " & fTpDado(3, 0, False)
            sCmd = sCmd & "DataAprovacao " & fTpDado(8, 0, False)
            sCmd = sCmd & "CodAprovador " & fTpDado(4, 0, False)
            sCmd = sCmd & "CodRequisitante " & fTpDado(4, 0, False)
            sCmd = sCmd & "Ocupada " & fTpDado(3, 0, False)
            sCmd = sCmd & "Constraint PK_WQLVAG "
            sCmd = sCmd & "Primary Key(CodEmpresa, NroVaga)"
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            PilhaRetorno.Push(4)
            GoTo STP_ATUALIZA
        End If
STP_4:
        ' Same drop-then-create pair as WEB_APROVACAO_STATUS, so this table is rebuilt empty on
        ' each run.
        If fSeJaExisteTabela("WEB_CES_QL_REQUISICAO_PESSOAL") Then
            sProcesso = "Removendo WEB_CES_QL_REQUISICAO_PESSOAL"
            sCmd = "DROP TABLE WEB_CES_QL_REQUISICAO_PESSOAL"
            PilhaRetorno.Push(5)
            GoTo STP_ATUALIZA
        End If
STP_5:
        If Not fSeJaExisteTabela("WEB_CES_QL_REQUISICAO_PESSOAL") Then
            sProcesso = "Criando WEB_CES_QL_REQUISICAO_PESSOAL"
            sCmd = "CREATE " & mTableComplemento & " TABLE WEB_CES_QL_REQUISICAO_PESSOAL ("
            sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True)
            sCmd = sCmd & "NroRequisicao " & fTpDado(4, 0, True)
            sCmd = sCmd & "DataInclusao " & fTpDado(8, 0, False)
            sCmd = sCmd & "TipoRequisicao " & fTpDado(3, 0, False)
            sCmd = sCmd & "TipoSubstituicao " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodPessoaSubstituido " & fTpDado(4, 0, False)
            sCmd = sCmd & "Justificativa1 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Justificativa2 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Justificativa3 " & fTpDado(10, 250, False)
            sCmd = sCmd & "Justificativa4 " & fTpDado(10, 250, False)
            sCmd = sCmd & "NroVaga " & fTpDado(4, 0, False)
            sCmd = sCmd & "OrigemRequisicao " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodRequisitante " & fTpDado(4, 0, False)
            sCmd = sCmd & "Turno " & fTpDado(3, 0, False)
            sCmd = sCmd & "TipoSalario " & fTpDado(10, 1, False)
            sCmd = sCmd & "Salario " & fTpDado(7, 0, False)
            sCmd = sCmd & "CodHorario " & fTpDado(10, 8, False)
            sCmd = sCmd & "ObservacaoRequis1 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoRequis2 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoRequis3 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoRequis4 " & fTpDado(10, 250, False)
            sCmd = sCmd & "CodAprovador " & fTpDado(4, 0, False)
            sCmd = sCmd & "DataAprovacao " & fTpDado(8, 0, False)
            sCmd = sCmd & "ObservacaoAprov1 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoAprov2 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoAprov3 " & fTpDado(10, 250, False)
            sCmd = sCmd & "ObservacaoAprov4 " & fTpDado(10, 250, False)
            sCmd = sCmd & "CodEmpProcSeletivo " & fTpDado(10, 3, False)
            sCmd = sCmd & "CodProcSeletivo " & fTpDado(10, 8, False)
            sCmd = sCmd & "Situacao " & fTpDado(3, 0, False)
            sCmd = sCmd & "CodRequisitado " & fTpDado(4, 0, False)
            sCmd = sCmd & "Constraint PK_WQLREQP "
            sCmd = sCmd & "Primary Key(CodEmpresa, NroRequisicao)"
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            PilhaRetorno.Push(6)
            GoTo STP_ATUALIZA
        End If
STP_6:
        ' Only CodRequisitado is tested, and on CES_QL_REQUISICAO_PESSOAL, the table without the
        ' WEB_ prefix.
        If Not fSeJaExisteColuna("CES_QL_REQUISICAO_PESSOAL", "CodRequisitado") Then
            sProcesso = "Alterando CES_QL_REQUISICAO_PESSOAL"
            ' sInc and sAP from InicializaVariaveis open the column addition and sFP closes it.
            ' The single added column passes 4 as fourth fTpDado argument, as the last column does
            ' in the ALTERs of fSvcPack696.
            sCmd = "ALTER TABLE CES_QL_REQUISICAO_PESSOAL" & sInc & sAP
            sCmd = sCmd & "CodRequisitado " & fTpDado(4, 0, False, 4)
            sCmd = sCmd & sFP
            sCmd = sCmd
            PilhaRetorno.Push(7)
            GoTo STP_ATUALIZA
        End If
STP_7:
        ' Third drop-then-create pair; WEB_PROGRAMACAO_FERIAS is recreated at STP_8.
        If fSeJaExisteTabela("WEB_PROGRAMACAO_FERIAS") Then
            sProcesso = "Removendo WEB_PROGRAMACAO_FERIAS"
            sCmd = "DROP TABLE WEB_PROGRAMACAO_FERIAS"
            PilhaRetorno.Push(8)
            GoTo STP_ATUALIZA
        End If
STP_8:
        If Not fSeJaExisteTabela("WEB_PROGRAMACAO_FERIAS") Then
            sProcesso = "Criando WEB_PROGRAMACAO_FERIAS"
            sCmd = "CREATE " & mTableComplemento & " TABLE WEB_PROGRAMACAO_FERIAS ("
            sCmd = sCmd & "prfCodPessoa " & fTpDado(4, 0, True)
            sCmd = sCmd & "prfInicPerAquisitivo " & fTpDado(8, 0, True)
            sCmd = sCmd & "prfFimPerAquisitivo " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfNroPeriodoGozo " & fTpDado(3, 0, True)
            sCmd = sCmd & "prfInicUsofruicao " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfFimUsofruicao " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfDataRetorno " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfAbonoPecuniario " & fTpDado(3, 0, False)
            sCmd = sCmd & "prfAdto13Salario " & fTpDado(3, 0, False)
            sCmd = sCmd & "prfDataPagamento " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfDiasGozados " & fTpDado(7, 0, False)
            sCmd = sCmd & "prfDiasAbono " & fTpDado(7, 0, False)
            sCmd = sCmd & "prfCodEmpresa " & fTpDado(10, 3, False)
            sCmd = sCmd & "prfNroFilial " & fTpDado(3, 0, False)
            sCmd = sCmd & "prfNroMatrExterno " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfNroRegistro " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfDiasSaldo " & fTpDado(7, 0, False)
            sCmd = sCmd & "prfDiasAntecipacao " & fTpDado(7, 0, False)
            sCmd = sCmd & "prfCompetFerias " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfTrataPAQIncompleto " & fTpDado(3, 0, False)
            sCmd = sCmd & "prfCalculoCfProgramacao " & fTpDado(3, 0, False)
            sCmd = sCmd & "prfDireitoApurado " & fTpDado(7, 0, False)
            sCmd = sCmd & "prfIdSelecao " & fTpDado(10, 10, False)
            sCmd = sCmd & "prfStatus " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfDataFimEstabilidade " & fTpDado(8, 0, False)
            sCmd = sCmd & "prfAdtoSalario " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfAdtoNroParcelasDesc " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfAdtoCompetIniDesc " & fTpDado(4, 0, False)
            sCmd = sCmd & "prfNroSequencial " & fTpDado(3, 0, True)
            sCmd = sCmd & "Constraint PK_WPROGFER "
            sCmd = sCmd & "Primary Key(prfCodPessoa, prfInicPerAquisitivo, prfNroPeriodoGozo, prfNroSequencial)"
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            ' No GoTo is needed: execution falls into STP_ATUALIZA, and SEGUE later pops 9 to
            ' reach STP_9.
            PilhaRetorno.Push(9)
        Else
            ' With nothing to run, SEGUE is bypassed; reaching it with an empty stack would raise
            ' error 3.
            GoTo STP_9
        End If
' Both the jump target of every step and the fall-through point of the last one.
STP_ATUALIZA:
        GoTo SEGUE

' The bar is set to 100 here however many commands actually ran.
STP_9:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack692 = ""
' Common exit for normal completion and for a user who stops at an error.
STP_SAIR:
        oProg.CR_Termina()
        Exit Function

STP_ERR:
        ' Combines the error number, description, current process name and full SQL; this text
        ' becomes the return value if the user stops.
        sLinhaErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                        "Processo: " & sProcesso & vbCrLf & _
                        sCmd
        ' Yes resumes after the failing statement, so a failed Execute still counts progress and
        ' pops the stack to continue with the next step. No returns the error text through
        ' STP_SAIR.
        If MsgBox6(sLinhaErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack692 = sLinhaErr
            Resume STP_SAIR
        End If

SEGUE:
        ' Each command goes to AtualizaPostgres and is then run on mHdlADO; a failure in either
        ' lands in STP_ERR.
        AtualizaPostgres(sCmd)
        mHdlADO.Execute(sCmd)
        ' Only CREATE commands contain the prefix; for DROP and ALTER commands InStr returns 0 and
        ' the block is skipped.
        If mClasseBD = 0 Then
            iPosCreate = InStr(sCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPosCreate <> 0 Then
                iPosPAR = InStr(sCmd, "(")
                ' With K the prefix length and P the position of the first "(", Mid takes P - 1 -
                ' K characters right after the prefix. For example, prefix at 1, K = 20 and "(" at
                ' 36 gives Mid(sCmd, 21, 15): the blank-padded table name that Trim cleans. The
                ' name has no parenthesis, so the first "(" opens the column list.
                sTabela = Trim(Mid(sCmd, iPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), iPosPAR - iPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        ' iCont counts executed commands. If four of nine steps need work, the bar reads 11.1,
        ' 22.2, 33.3 and 44.4, then jumps to 100 at STP_9.
        iCont = iCont + 1
        iStep = oProg.CR_SetProgresso(sProcesso, iCont * nPorc)
        DoEvents6()
        ' An empty stack means a command ran with no step to return to. Raising error 3 routes
        ' that to STP_ERR rather than letting Pop throw.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each number maps to the label after the step that pushed it; 9 finishes the update.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo STP_1
            Case 2
                GoTo STP_2
            Case 3
                GoTo STP_3
            Case 4
                GoTo STP_4
            Case 5
                GoTo STP_5
            Case 6
                GoTo STP_6
            Case 7
                GoTo STP_7
            Case 8
                GoTo STP_8
            Case 9
                GoTo STP_9
        End Select
    End Function
    ''' <summary>
    ''' Uses the same step-and-return mechanism as fSvcPack692 over five possible commands: it
    ''' creates TPMOTMOV, refreshes its CARACTERISTICA_HEADER row, and adds document columns to
    ''' HIST_AFASTAMENTO and HIST_COD_GFIP.
    ''' </summary>
    Public Function fSvcPack696() As String
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo STP_ERR
        Dim sCmd As String = "", sTabela As String = ""
        Dim iPosCreate As Short, iPosPAR As Short, iStep As Short
        Dim sProcesso As String = "", sLinhaErr As String = ""
        Dim iCont As Short
        Dim nPorc As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sComplAlterar As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 696"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Five possible commands at 20 each. If only the DELETE and INSERT run, the bar reads 20
        ' at Verificação, 20 and 40 after them, then 100 at STP_9.
        nPorc = 100 / 5
        iCont = 0
        oProg.CR_SetProgresso("Verificação", nPorc * 1)
        DoEvents6()
        ' Cancelling the tablespace prompt returns before any command runs, just as in
        ' fSvcPack692.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack696 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sTabela, sInc, sAP, sFP)

        ' TPMOTMOV is created only when missing; the header refresh below runs either way.
        If Not fSeJaExisteTabela("TPMOTMOV") Then
            sProcesso = "Criando TPMOTMOV"
            sCmd = "CREATE " & mTableComplemento & " TABLE TPMOTMOV ("
            sCmd = sCmd & "cadCodDetAssunto " & fTpDado(10, 10, True)
            sCmd = sCmd & "cadDenominacao " & fTpDado(10, 70, False)
            sCmd = sCmd & "cadReserva " & fTpDado(10, 20, False)
            sCmd = sCmd & "Constraint PK_TPMOTMOV "
            sCmd = sCmd & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sCmd = sCmd & ")"
            End If
            PilhaRetorno.Push(1)
            GoTo STP_ATUALIZA
        End If
STP_1:
        ' STP_1 and STP_2 always run. Deleting the TPMOTMOV header row before inserting it leaves
        ' one row per run instead of adding a duplicate.
        sProcesso = "Atualizando Características..."
        sCmd = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPMOTMOV'"
        PilhaRetorno.Push(2)
        GoTo STP_ATUALIZA
STP_2:
        ' The INSERT lists no column names, so its four values must match the column count and
        ' order of CARACTERISTICA_HEADER. sProcesso still holds the text set for the DELETE.
        sCmd = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPMOTMOV','Tipo do Motivo da Movimentação',1,NULL)"
        PilhaRetorno.Push(3)
        GoTo STP_ATUALIZA
STP_3:
        ' Only hafNroDocumento is checked; if it exists, none of the five columns are added.
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafNroDocumento") Then
            sProcesso = "Alterando HIST_AFASTAMENTO"
            sCmd = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            ' Every added column passes 3 as fourth fTpDado argument except the last,
            ' hafObservacaoDocumento, which passes 4.
            sCmd = sCmd & "hafNroDocumento " & fTpDado(10, 40, False, 3)
            sCmd = sCmd & "hafTipoMotMovim " & fTpDado(10, 3, False, 3)
            sCmd = sCmd & "hafDataDocumento " & fTpDado(8, 0, False, 3)
            sCmd = sCmd & "hafDataRetroatDocumento " & fTpDado(8, 0, False, 3)
            sCmd = sCmd & "hafObservacaoDocumento " & fTpDado(10, 250, False, 4)
            sCmd = sCmd & sFP
            PilhaRetorno.Push(4)
            GoTo STP_ATUALIZA
        End If
STP_4:
        ' This is the last step. When hcgNroDocumento exists there is nothing to run and control
        ' skips to STP_9; otherwise the ALTER falls through to STP_ATUALIZA with 5 pushed.
        If Not fSeJaExisteColuna("HIST_COD_GFIP", "hcgNroDocumento") Then
            sProcesso = "Alterando HIST_COD_GFIP"
            sCmd = "ALTER TABLE HIST_COD_GFIP" & sInc & sAP
            sCmd = sCmd & "hcgNroDocumento " & fTpDado(10, 40, False, 3)
            sCmd = sCmd & "hcgTipoDocumento " & fTpDado(10, 3, False, 3)
            sCmd = sCmd & "hcgDataDocumento " & fTpDado(8, 0, False, 3)
            sCmd = sCmd & "hcgDataRetroatDocumento " & fTpDado(8, 0, False, 3)
            sCmd = sCmd & "hcgObservacaoDocumento " & fTpDado(10, 250, False, 4)
            sCmd = sCmd & sFP
            PilhaRetorno.Push(5)
        Else
            GoTo STP_9
        End If
STP_ATUALIZA:
        GoTo SEGUE

' Reached by popping 5 or by the skip in the last step.
STP_9:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack696 = ""
STP_SAIR:
        oProg.CR_Termina()
        Exit Function

STP_ERR:
        sLinhaErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                        "Processo: " & sProcesso & vbCrLf & _
                        sCmd
        ' Continuing after a failed DELETE still runs the INSERT at STP_2, because Resume Next
        ' proceeds through SEGUE's pop.
        If MsgBox6(sLinhaErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack696 = sLinhaErr
            Resume STP_SAIR
        End If

SEGUE:
        AtualizaPostgres(sCmd)
        mHdlADO.Execute(sCmd)
        ' Only the TPMOTMOV CREATE matches the prefix; the DELETE, INSERT and ALTER commands skip
        ' this block.
        If mClasseBD = 0 Then
            iPosCreate = InStr(sCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPosCreate <> 0 Then
                iPosPAR = InStr(sCmd, "(")
                sTabela = Trim(Mid(sCmd, iPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), iPosPAR - iPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont = iCont + 1
        iStep = oProg.CR_SetProgresso(sProcesso, iCont * nPorc)
        DoEvents6()
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Case 5 maps straight to STP_9 because HIST_COD_GFIP is the last step.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo STP_1
            Case 2
                GoTo STP_2
            Case 3
                GoTo STP_3
            Case 4
                GoTo STP_4
            Case 5
                GoTo STP_9
        End Select
    End Function
End Module
