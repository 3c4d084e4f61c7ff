' Two schema-upgrade routines create tables, and in fSvcPack566 add one column, only when
' fSeJaExisteTabela or fSeJaExisteColuna reports them missing. Each step builds its statement in
' mSQL, pushes its step number on a local stack and jumps to the shared Proximo block. Proximo
' runs the statement, adjusts new tables when mClasseBD is 0, advances the oProg progress bar,
' then pops the number to jump back to the label after that step. On error, Trata_Erro lets the
' user skip the statement or stop; stopping returns the error text, and an empty return means the
' routine reached its end.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    Public Function fSvcPack565() As String
        ' mPilha emulates GoSub/Return: every push is followed by a jump to Proximo, which pops
        ' before jumping back, so the stack holds at most one value at a time.
        Dim mPilha As New Stack(Of Integer)
        ' Once this line runs, failures in the progress setup, the existence checks and Proximo
        ' all reach Trata_Erro.
        On Error GoTo Trata_Erro
        Dim mSQL As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim msg1 As String = ""
        Dim mTabela As String = ""
        Dim mMsg As String = "" 'Msg de retorno
        Dim iCont As Short 'Controle de barra de progresso
        Dim sProg As Double 'Controle da barra de progresso
        Dim vInc As String = "" 'CONVERSAO
        Dim vAlt As String = "" 'CONVERSAO
        Dim vAP As String = "" 'CONVERSAO
        Dim vFP As String = "" 'CONVERSAO

        'Métodos-----------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 565"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'UPGRADE-----------------------
        sProg = 100 / 2
        iCont = 0

        ' The verification entry reports sProg times 1, which is 50 here, before any statement
        ' runs; the first executed statement later reports the same 50.
        oProg.CR_SetProgresso("Verificação", sProg * 1)
        DoEvents6()

        ' Tablespace names are needed only when mClasseBD is 1, because only that branch appends
        ' USING INDEX TABLESPACE and TABLESPACE clauses; they are requested when either global is
        ' empty.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            msg1 = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            ' gfTSStatus is read once SPTablespace returns. When it is False, no statement runs,
            ' and the progress window is closed here because this Return skips FimFuncao; the
            ' caller receives a non-empty message.
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' This must run before any step that concatenates vAlt, vInc, vAP or vFP into its SQL.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        'Criação da tabela CST_DISCIPLINA - Retrocompatibilidade
        If Not fSeJaExisteTabela("CST_DISCIPLINA") Then
            ' msg1 names the current step so the progress bar and Trata_Erro can show which table
            ' was being processed.
            msg1 = "Criando CST_DISCIPLINA"
            mSQL = "CREATE " & mTableComplemento & " TABLE CST_DISCIPLINA ("
            ' Column fragments are joined with nothing in between, so each fTpDado result alone
            ' must separate its column from the next one and from the Constraint clause.
            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Constraint PK_DISCIPLINA "
            mSQL = mSQL & "Primary Key(cadCodDetAssunto)"
            ' When mClasseBD is 1, the index tablespace goes inside the parentheses after the key
            ' and the data tablespace after them, as in "Primary Key(cadCodDetAssunto) USING INDEX
            ' TABLESPACE <gsTSINDEX>) TABLESPACE <gsTSDADOS>"; otherwise the column list is simply
            ' closed.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Proximo's Select Case maps this 1 back to idxOK0, so when a step is added or moved,
            ' the pushed number, the label and the Case must be changed together.
            mPilha.Push(1)
            GoTo Proximo
' Control comes back here from Proximo whether the statement succeeded or the user chose to
' continue past its error.
idxOK0:
        End If

        'Criação da tabela CST_DISCIPLINA_X_LOTACAO - Retrocompatibilidade
        If Not fSeJaExisteTabela("CST_DISCIPLINA_X_LOTACAO") Then
            msg1 = "Criando CST_DISCIPLINA_X_LOTACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE CST_DISCIPLINA_X_LOTACAO ("
            mSQL = mSQL & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 17, False, 0)
            mSQL = mSQL & "Constraint PK_DISC_X_LOT "
            ' The key covers only P_EmpLotac and CodLotacao, so each such pair can carry just one
            ' cadCodDetAssunto row.
            mSQL = mSQL & "Primary Key(P_EmpLotac, CodLotacao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Proximo maps this 2 back to idxOK1.
            mPilha.Push(2)
            GoTo Proximo
idxOK1:
        End If


        ' This line is reached after the last step whether or not anything was created. An empty
        ' result also covers runs where the user continued past errors.
        fSvcPack565 = ""
FimFuncao:
        ' The normal end and an aborted run through Resume FimFuncao both close the progress
        ' window here.
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' msg1 and mSQL hold whatever the last step set. An error raised by an existence check
        ' therefore shows the previous step's name and statement.
        mMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & msg1 & vbCrLf & mSQL
        If MsgBox6(mMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement. When Execute fails, that is the
            ' mClasseBD check in Proximo, so the step still counts toward progress and the stack
            ' still returns control to the next step.
            Resume Next
        Else
            ' Returning mMsg is how the caller learns the pack stopped; FimFuncao then closes the
            ' progress window.
            fSvcPack565 = mMsg
            Resume FimFuncao
        End If

        '#######################################################################################################
Proximo:
        ' mSQL goes to AtualizaPostgres first. The statement executed and parsed below is mSQL as
        ' it stands after that call.
        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)

        ' When mClasseBD is 0, each newly created table is passed to sSetPermiteStrNula. ALTER
        ' statements lack the CREATE prefix, so InStr returns 0 and they are skipped.
        If mClasseBD = 0 Then
            iPos1 = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(mSQL, "(")
                ' The name is the trimmed text between the end of the "CREATE ... TABLE" prefix
                ' and the first "(". For "CREATE <compl> TABLE CST_DISCIPLINA (" the slice is "
                ' CST_DISCIPLINA " and Trim leaves CST_DISCIPLINA, so no "(" may appear before the
                ' table name.
                mTabela = Trim(Mid(mSQL, iPos1 + Len6("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len6("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        ' iCont counts only the statements that actually ran. With sProg = 100 / 2, the second
        ' executed statement reports 100.
        iCont = iCont + 1
        ' If only one of the two tables is missing, the run reports 50 and ends without ever
        ' showing 100.
        iPos1 = oProg.CR_SetProgresso(msg1, iCont * sProg)
        DoEvents6()

        ' An empty stack means Proximo was reached without a step pushing its number. Raising
        ' error 3 (Return without GoSub) sends that case to Trata_Erro.
        If mPilha.Count = 0 Then Err.Raise(3)
        ' Every pushed number needs a Case here. A value without one would leave the Select Case
        ' and reach End Function without passing FimFuncao.
        Select Case mPilha.Pop()
            Case 1
                GoTo idxOK0
            Case 2
                GoTo idxOK1
        End Select

    End Function

    Public Function fSvcPack566() As String
        ' This uses the same stack scheme as fSvcPack565, here with step numbers 1 to 6 mapped to
        ' idxOK0 to idxOK5.
        Dim mPilha As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim mSQL As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim msg1 As String = ""
        Dim mTabela As String = ""
        Dim mMsg As String = "" 'Msg de retorno
        Dim iCont As Short 'Controle de barra de progresso
        Dim sProg As Double 'Controle da barra de progresso
        Dim vInc As String = "" 'CONVERSAO
        Dim vAlt As String = "" 'CONVERSAO
        Dim vAP As String = "" 'CONVERSAO
        Dim vFP As String = "" 'CONVERSAO

        'Métodos-----------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 566"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'UPGRADE-----------------------
        sProg = 100 / 6
        iCont = 0

        ' With six steps and sProg = 100 / 6, executed statements report one sixth each, up to 100
        ' when all six run.
        oProg.CR_SetProgresso("Verificação", sProg * 1)
        DoEvents6()

        ' The tablespace prompt is the same as in fSvcPack565. Cancelling it returns before any
        ' table or column step runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            msg1 = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' This call must come before step 5, whose ALTER statement is assembled from vInc, vAP and
        ' vFP.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        '==============================================================================================================
        'CES_QL_VAGA_OCUPACAO
        '==============================================================================================================
        If Not fSeJaExisteTabela("CES_QL_VAGA_OCUPACAO") Then
            msg1 = "Criando CES_QL_VAGA_OCUPACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_VAGA_OCUPACAO ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "NroVaga " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "Competencia " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "DataOcupacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "Constraint PK_QLVAGAOCUP "
            ' Each row is unique per CodEmpresa, NroVaga, Competencia and CodPessoa, so one
            ' CodPessoa can occupy the same NroVaga once for each Competencia.
            mSQL = mSQL & "Primary Key(CodEmpresa,NroVaga,Competencia,CodPessoa)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(1)
            GoTo Proximo
idxOK0:
        End If

        '==============================================================================================================
        'CES_QL_VAGA
        '==============================================================================================================
        If Not fSeJaExisteTabela("CES_QL_VAGA") Then
            msg1 = "Criando CES_QL_VAGA"
            mSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_VAGA ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "NroVaga " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "CodEmpLotacao " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "CodLotacao " & fTpDado(10, 17, False, 0)
            mSQL = mSQL & "TipoPessoa " & fTpDado(10, 2, False, 0)
            mSQL = mSQL & "CodEmpCargo " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "CodCargo " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "CompetenciaCriacao " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "DataCriacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "Descricao1Vaga " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Descricao2Vaga " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Descricao3Vaga " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Descricao4Vaga " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Desabilitada " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "CompetDesabilitacao " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "DataDesabilitacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "Situacao " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "DataAprovacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "CodAprovador " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "Ocupada " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Constraint PK_QLVAGA "
            ' Here CodEmpresa and NroVaga alone identify a row, which matches the leading two key
            ' columns of CES_QL_VAGA_OCUPACAO.
            mSQL = mSQL & "Primary Key(CodEmpresa, NroVaga)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(2)
            GoTo Proximo
idxOK1:
        End If

        '==============================================================================================================
        'CES_QL_REQUISICAO_PESSOAL
        '==============================================================================================================
        If Not fSeJaExisteTabela("CES_QL_REQUISICAO_PESSOAL") Then
            msg1 = "Criando CES_QL_REQUISICAO_PESSOAL"
            mSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_REQUISICAO_PESSOAL ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "NroRequisicao " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "DataInclusao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "TipoRequisicao " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "TipoSubstituicao " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "CodPessoaSubstituido " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "Justificativa1 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Justificativa2 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Justificativa3 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Justificativa4 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "NroVaga " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "OrigemRequisicao " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "CodRequisitante " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "Turno " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "TipoSalario " & fTpDado(10, 1, False, 0)
            mSQL = mSQL & "Salario " & fTpDado(7, 0, False, 0)
            mSQL = mSQL & "CodHorario " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "ObservacaoRequis1 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoRequis2 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoRequis3 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoRequis4 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "CodAprovador " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "DataAprovacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "CodEmpProcSeletivo " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "CodProcSeletivo " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "Situacao " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Constraint PK_QLREQPESS "
            mSQL = mSQL & "Primary Key(CodEmpresa, NroRequisicao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(3)
            GoTo Proximo
idxOK2:
        End If

        '==============================================================================================================
        'RES_PROC_SELETIVO_REQUIS
        '==============================================================================================================
        If Not fSeJaExisteTabela("RES_PROC_SELETIVO_REQUIS") Then
            msg1 = "Criando RES_PROC_SELETIVO_REQUIS"
            mSQL = "CREATE " & mTableComplemento & " TABLE RES_PROC_SELETIVO_REQUIS ("
            mSQL = mSQL & "psrCodEmpresa " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "psrCodProcSeletivo " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "psrNroRequisicao " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "Constraint PK_RESPRSREQUIS "
            ' Only psrCodProcSeletivo and psrNroRequisicao form the key, so psrCodEmpresa takes no
            ' part in uniqueness.
            mSQL = mSQL & "Primary Key(psrCodProcSeletivo, psrNroRequisicao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(4)
            GoTo Proximo
idxOK3:
        End If

        '==============================================================================================================
        'RES_PROC_SELETIVO
        '==============================================================================================================
        If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslVincRequisVaga") Then
            ' This step checks for the column rather than the table, so the ALTER runs only while
            ' pslVincRequisVaga is absent and a repeated run skips it.
            msg1 = "Alterando RES_PROC_SELETIVO"
            ' The ALTER syntax comes from vInc, vAP and vFP as set by InicializaVariaveis. This is
            ' the only step here not built as CREATE, and the only fTpDado call given 2 instead of
            ' 0 as its last argument.
            mSQL = "ALTER TABLE RES_PROC_SELETIVO" & vInc & vAP
            mSQL = mSQL & "pslVincRequisVaga " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & vFP
            ' Proximo maps this 5 back to idxOK4. Because mSQL has no CREATE prefix,
            ' sSetPermiteStrNula is not called for this step.
            mPilha.Push(5)
            GoTo Proximo
idxOK4:
        End If

        '==============================================================================================================
        'CES_QL_APROVADOR
        '==============================================================================================================
        If Not fSeJaExisteTabela("CES_QL_APROVADOR") Then
            msg1 = "Criando CES_QL_APROVADOR"
            mSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_APROVADOR ("
            mSQL = mSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "AprovaVaga " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "AprovaAumentoQuadro " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Constraint PK_QL_APROV "
            mSQL = mSQL & "Primary Key(CodPessoa)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(6)
            GoTo Proximo
idxOK5:
        End If


        ' The result is also empty when every table and the column already existed. In that case
        ' only the verification entry, at about 16.67, was reported.
        fSvcPack566 = ""
FimFuncao:
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' Unlike fSvcPack565, "Tam: " and the length of mSQL are appended directly after the
        ' statement, with no line break before them.
        mMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & msg1 & vbCrLf & mSQL & "Tam: " & Len6(mSQL)
        If MsgBox6(mMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' After a failed Execute, this resumes inside Proximo, so iCont still rises and the
            ' run goes on to the next step.
            Resume Next
        Else
            fSvcPack566 = mMsg
            Resume FimFuncao
        End If

        '#######################################################################################################
Proximo:
        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)

        If mClasseBD = 0 Then
            iPos1 = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(mSQL, "(")
                mTabela = Trim(Mid(mSQL, iPos1 + Len6("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len6("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        ' Example: if only the column step and CES_QL_APROVADOR run, progress shows about 16.67
        ' and then 33.33, and the run ends there.
        iCont = iCont + 1
        iPos1 = oProg.CR_SetProgresso(msg1, iCont * sProg)
        DoEvents6()

        ' The empty-stack guard works as in fSvcPack565: error 3 goes to Trata_Erro instead of
        ' popping nothing.
        If mPilha.Count = 0 Then Err.Raise(3)
        ' The pushed number is one more than the label index (Push(5) returns to idxOK4); this
        ' table is the only place that mapping is kept.
        Select Case mPilha.Pop()
            Case 1
                GoTo idxOK0
            Case 2
                GoTo idxOK1
            Case 3
                GoTo idxOK2
            Case 4
                GoTo idxOK3
            Case 5
                GoTo idxOK4
            Case 6
                GoTo idxOK5
        End Select

    End Function

End Module
