' Applies three numbered schema updates to the open database. Each step first checks whether its
' table or column exists, so it runs only when the target is missing, or in fSvcPack564 when it is
' present. Each function builds one SQL statement at a time with fTpDado and the masks from
' InicializaVariaveis, pushes a return code onto a local stack, and jumps to a shared block. That
' block passes the statement to AtualizaPostgres, executes it through mHdlADO, handles Access
' table names, advances oProg and pops the code to choose the next check. Under Oracle the
' tablespace prompt must come first, because every CREATE appends both global tablespace names.
' Each function returns an empty string when it finishes, or the error text when the user declines
' to continue after a failure.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Enum eBaseDados
        ''' <summary>
        ''' Compared against mClasseBD: Oracle adds tablespace clauses to each CREATE, and Access
        ''' gets the sSetPermiteStrNula call after a CREATE runs.
        ''' </summary>
        Access = 0
        Oracle = 1
    End Enum

    ' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Enum eTipo
        Logico = 3
        Longo = 4
        Moeda = 7
        data = 8
        Caracter = 10
    End Enum

    ''' <summary>
    ''' Runs up to eight statements in a fixed order, each guarded by its own existence test, so a
    ''' rerun skips what is already there and resumes at the first missing step. Each ALTER step
    ''' tests only its first column, because all of that step's columns go in one statement.
    ''' </summary>
    Public Function fSvcPack562() As String
        '---------------------------------------------------------------------------------------
        ' procedure : fSvcPack562
        '---------------------------------------------------------------------------------------
        Dim mPilhaRetorno As New Stack(Of Integer)
        ' From here on any runtime error jumps to Err_Executar, which shows the current step label
        ' and statement text.
        On Error GoTo Err_Executar
        Dim vInstrucao As String = "" 'Instrução SQL utilizada na atualização
        Dim viPos1 As Short
        Dim viPos2 As Short
        Dim mTabelaAtt As String = ""
        Dim mNomeTabela As String = ""
        Dim mstrerro As String = ""
        Dim viItem As Short
        Dim vdProgTotal As Double
        Dim mAlt As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim vUpdate As String = ""
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 562"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."
        ' There are eight equal shares because at most eight statements run: nine return codes
        ' exist, but 3 and 4 are alternatives for the same UPDATE.
        vdProgTotal = 100 / 8
        ' Assigning Nothing to a Short sets it to 0, so the first executed statement raises viItem
        ' to 1.
        viItem = Nothing
        oProg.CR_SetProgresso("Verificação", vdProgTotal * 1) : DoEvents6()
        ' The CREATE statements below concatenate gsTSINDEX and gsTSDADOS under Oracle, so both
        ' must be filled first. SPTablespace is shown to collect them, and if gfTSStatus is still
        ' False afterwards the routine closes the progress window and returns without changing the
        ' schema.
        If mClasseBD = eBaseDados.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTabelaAtt = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        ' InicializaVariaveis fills the masks that wrap every ALTER column list: mInc and
        ' mAP go before the columns, and mFP goes after them.
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
        If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsIdRadiacao") Then
            mTabelaAtt = "Alterando SAU_CAD_RISCO"
            vInstrucao = "ALTER TABLE SAU_CAD_RISCO" & mInc & mAP
            ' In every multi-column ALTER the last fTpDado argument is 3 for each column except
            ' the final one, which takes 4. A column appended at the end must take the 4, and the
            ' previous column must change to 3.
            vInstrucao = vInstrucao & "srsIdRadiacao " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "srsIdUmidade " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "srsIdVibracao " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "srsIdPressao " & fTpDado(eTipo.Logico, 0, False, 4)
            vInstrucao = vInstrucao & mFP
            ' The pushed code tells the shared block where to continue after execution; 1 returns
            ' to Atualiza_Verificacao9.
            mPilhaRetorno.Push(1)
            GoTo ProximoComando
        End If
Atualiza_Verificacao9:
        ' When these columns already exist the Else jumps past Atualiza_Verificacao11, so the
        ' slrGerRiscoIntASO UPDATE runs only in the pass that adds the column and never overwrites
        ' values on a later run.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescricaoRisco1") Then
            mTabelaAtt = "Alterando SAU_LOT_CARGO_RISCO"
            vInstrucao = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP
            vInstrucao = vInstrucao & "slrGerDescricaoRisco1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerDescricaoRisco2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerDescricaoRisco3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerDescricaoRisco4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerDescricaoRisco5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCausa1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCausa2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCausa3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCausa4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCausa5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerObservacao1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerObservacao2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerObservacao3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerObservacao4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerObservacao5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerRiscoIntASO " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrRadDenominacao " & fTpDado(eTipo.Caracter, 80, False, 3)
            vInstrucao = vInstrucao & "slrRadTipo " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrPressaoTempoExp " & fTpDado(eTipo.Caracter, 4, False, 3)
            vInstrucao = vInstrucao & "slrGerCausaEstresse " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerCausaFadiga " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerNecessIntervencao " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerNecessAfastamento " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerCaracteristicas6 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "slrGerAvaliado " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerNiveisMedidosMin " & fTpDado(eTipo.Moeda, 0, False, 3)
            vInstrucao = vInstrucao & "slrGerNiveisMedidosMax " & fTpDado(eTipo.Moeda, 0, False, 3)
            ' This is the final column in the list, so it takes 4 as the last argument.
            vInstrucao = vInstrucao & "slrGerGravidade " & fTpDado(eTipo.Logico, 0, False, 4)
            vInstrucao = vInstrucao & mFP
            ' Code 2 sends control to Atualiza_Verificacao11 only after the ALTER has run, because
            ' the UPDATE needs the new column to exist.
            mPilhaRetorno.Push(2)
            GoTo ProximoComando
        Else
            GoTo Atualiza_Verificacao12
        End If
Atualiza_Verificacao11:
        vUpdate = ""
        ' The parameter read into vUpdate chooses the starting value of slrGerRiscoIntASO for
        ' every existing row: 1 when it equals CST0080, otherwise 0.
        Call oFAD.CR_fGetParamGEF(0, "", 0, 6, vUpdate)
        If vUpdate = "CST0080" Then
            vInstrucao = "UPDATE SAU_LOT_CARGO_RISCO SET slrGerRiscoIntASO = 1"
            ' Codes 3 and 4 both continue at Atualiza_Verificacao12 and differ only in which
            ' UPDATE ran. mTabelaAtt still holds the ALTER label, so progress and any error text
            ' show that label for this statement.
            mPilhaRetorno.Push(3)
        Else
            vInstrucao = "UPDATE SAU_LOT_CARGO_RISCO SET slrGerRiscoIntASO = 0"
            mPilhaRetorno.Push(4)
        End If
        GoTo ProximoComando
Atualiza_Verificacao12:
        ' Only expObservacao1 is tested; all twenty-two columns are added in one ALTER, ending
        ' with the 4 on expObservacaoASO6.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expObservacao1") Then
            mTabelaAtt = "Alterando EXAME_MEDICO_PESSOA"
            vInstrucao = "ALTER TABLE EXAME_MEDICO_PESSOA" & mInc & mAP
            vInstrucao = vInstrucao & "expObservacao1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacao2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacao3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacao4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacao5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expProcMedicos6 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expOrientacao " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "expAberturaCAT " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "expEncamTratamento " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "expEncamPrevSocial " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "expRetorno " & fTpDado(eTipo.Logico, 0, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO1 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO2 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO3 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO4 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO5 " & fTpDado(eTipo.Caracter, 250, False, 3)
            vInstrucao = vInstrucao & "expObservacaoASO6 " & fTpDado(eTipo.Caracter, 250, False, 4)
            vInstrucao = vInstrucao & mFP
            mPilhaRetorno.Push(5)
            GoTo ProximoComando
        End If
Atualiza_Verificacao13:
        ' True is passed exactly for the columns named in the primary key, here all four, so keep
        ' both lists in step when changing the table.
        If Not fSeJaExisteTabela("SAU_EXM_GHE_CARGOS") Then
            mTabelaAtt = "Criando SAU_EXM_GHE_CARGOS"
            vInstrucao = "CREATE " & mTableComplemento & " TABLE SAU_EXM_GHE_CARGOS ("
            vInstrucao = vInstrucao & "sgcCodEmpresa " & fTpDado(eTipo.Caracter, 3, True, 0)
            vInstrucao = vInstrucao & "sgcCodExameMedico " & fTpDado(eTipo.Caracter, 10, True, 0)
            vInstrucao = vInstrucao & "sgcCodEmpresaCargo " & fTpDado(eTipo.Caracter, 3, True, 0)
            vInstrucao = vInstrucao & "sgcCodGHE " & fTpDado(eTipo.Caracter, 20, True, 0)
            vInstrucao = vInstrucao & "Constraint PK_SAUEXMGHECRG "
            vInstrucao = vInstrucao & "Primary Key(sgcCodEmpresa, sgcCodExameMedico, sgcCodEmpresaCargo, sgcCodGHE)" 'constraint
            ' Under Oracle, USING INDEX TABLESPACE belongs to the key constraint, so it comes
            ' before the closing parenthesis, and the table's own TABLESPACE clause follows it.
            If mClasseBD = eBaseDados.Oracle Then
                vInstrucao = vInstrucao & " USING INDEX TABLESPACE " & gsTSINDEX
                vInstrucao = vInstrucao & ") TABLESPACE " & gsTSDADOS
            Else
                vInstrucao = vInstrucao & ")"
            End If
            mPilhaRetorno.Push(6)
            GoTo ProximoComando
        End If
Atualiza_Verificacao14:
        If Not fSeJaExisteColuna("EXAME_MEDICO", "exmExmAsoVincGHECargos") Then
            mTabelaAtt = "Alterando EXAME_MEDICO"
            vInstrucao = "ALTER TABLE EXAME_MEDICO" & mInc & mAP
            ' A single-column ALTER passes 2 as the last argument, unlike the 3 and 4 pattern used
            ' in the longer lists.
            vInstrucao = vInstrucao & "exmExmAsoVincGHECargos " & fTpDado(eTipo.Logico, 0, False, 2)
            vInstrucao = vInstrucao & mFP
            mPilhaRetorno.Push(7)
            GoTo ProximoComando
        End If
Atualiza_Verificacao17:
        ' SAU_CONS_RISCOS and SAU_CONS_EXAMES get the same columns and key; only the table and
        ' constraint names differ.
        If Not fSeJaExisteTabela("SAU_CONS_RISCOS") Then
            mTabelaAtt = "Criando SAU_CONS_RISCOS"
            vInstrucao = "CREATE " & mTableComplemento & " TABLE SAU_CONS_RISCOS ("
            vInstrucao = vInstrucao & "CodEmpresa " & fTpDado(eTipo.Caracter, 3, True, 0)
            vInstrucao = vInstrucao & "CodPessoa " & fTpDado(eTipo.Longo, 0, True, 0)
            vInstrucao = vInstrucao & "CodLotacao " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "NomeLotacao " & fTpDado(eTipo.Caracter, 70, False, 0)
            vInstrucao = vInstrucao & "CodCargo " & fTpDado(eTipo.Caracter, 8, True, 0)
            vInstrucao = vInstrucao & "NomeCargo " & fTpDado(eTipo.Caracter, 70, False, 0)
            vInstrucao = vInstrucao & "Constraint PK_SAUCONSRISCO "
            vInstrucao = vInstrucao & "Primary Key(CodEmpresa, CodPessoa,CodLotacao,CodCargo)" 'constraint
            If mClasseBD = eBaseDados.Oracle Then
                vInstrucao = vInstrucao & " USING INDEX TABLESPACE " & gsTSINDEX
                vInstrucao = vInstrucao & ") TABLESPACE " & gsTSDADOS
            Else
                vInstrucao = vInstrucao & ")"
            End If
            mPilhaRetorno.Push(8)
            GoTo ProximoComando
        End If
Atualiza_Verificacao18:
        ' This is the last check. If the table exists the routine ends at once; otherwise code 9
        ' is pushed and control falls through to ProximoComando without a GoTo.
        If Not fSeJaExisteTabela("SAU_CONS_EXAMES") Then
            mTabelaAtt = "Criando SAU_CONS_EXAMES"
            vInstrucao = "CREATE " & mTableComplemento & " TABLE SAU_CONS_EXAMES ("
            vInstrucao = vInstrucao & "CodEmpresa " & fTpDado(eTipo.Caracter, 3, True, 0)
            vInstrucao = vInstrucao & "CodPessoa " & fTpDado(eTipo.Longo, 0, True, 0)
            vInstrucao = vInstrucao & "CodLotacao " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "NomeLotacao " & fTpDado(eTipo.Caracter, 70, False, 0)
            vInstrucao = vInstrucao & "CodCargo " & fTpDado(eTipo.Caracter, 8, True, 0)
            vInstrucao = vInstrucao & "NomeCargo " & fTpDado(eTipo.Caracter, 70, False, 0)
            vInstrucao = vInstrucao & "Constraint PK_SAUCONSEXAME "
            vInstrucao = vInstrucao & "Primary Key(CodEmpresa, CodPessoa,CodLotacao,CodCargo)" 'constraint
            If mClasseBD = eBaseDados.Oracle Then
                vInstrucao = vInstrucao & " USING INDEX TABLESPACE " & gsTSINDEX
                vInstrucao = vInstrucao & ") TABLESPACE " & gsTSDADOS
            Else
                vInstrucao = vInstrucao & ")"
            End If
            mPilhaRetorno.Push(9)
        Else
            GoTo SaidaRotina
        End If
ProximoComando:
        ' Every step reaches the shared execution block through here, with vInstrucao built and a
        ' return code pushed.
        GoTo GrvBaseCRS
SaidaRotina:
        ' An empty result signals success. Error paths never set it, because Err_Executar resumes
        ' at FimRotina instead.
        fSvcPack562 = ""
FimRotina:
        'Procedimentos adicionais
        oProg.CR_Termina()
        ' Exit Function keeps control from falling into the error handler and the shared block
        ' written below it.
        Exit Function
Err_Executar:
        'Caso ocorra algum erro na atualização
        mstrerro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTabelaAtt & vbNewLine & vInstrucao
        ' Yes resumes at the statement after the one that failed. After a failed Execute, the
        ' shared block still advances progress and pops the code, so the update goes on with the
        ' next check. No stores the message as the result and leaves through FimRotina.
        If MsgBox6(mstrerro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack562 = mstrerro
        Resume FimRotina
GrvBaseCRS:
        ' The same statement text goes to AtualizaPostgres and then to mHdlADO.Execute; an error
        ' in either is handled by Err_Executar.
        AtualizaPostgres(vInstrucao)
        Call mHdlADO.Execute(vInstrucao)
GrvBaseCRCriaComentarioOracle:
        ' For Access, the table name is cut from a CREATE statement between the marker and the
        ' first "(". Example: with a 14-character marker at position 1 and "(" at position 20, Mid
        ' takes 5 characters from position 15, and Trim removes the spaces around the name.
        If mClasseBD = eBaseDados.Access Then
            viPos1 = InStr(vInstrucao, "CREATE " & mTableComplemento & " TABLE")
            ' InStr returns 0 when the marker is absent, so ALTER, UPDATE and DROP statements skip
            ' the sSetPermiteStrNula call.
            If viPos1 Then
                viPos2 = InStr(vInstrucao, "(")
                mNomeTabela = Trim(Mid(vInstrucao, viPos1 + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If
GrvBaseCRFim:
        ' viItem counts statements executed in this call; a skipped step adds nothing.
        viItem = viItem + 1
        ' Progress grows by vdProgTotal (100 / 8) per executed statement, so it stays within 100. The
        ' first statement reports one share, the same value the "Verificação" call set.
        viPos1 = oProg.CR_SetProgresso(mTabelaAtt, viItem * vdProgTotal) : DoEvents6()
        ' An empty stack means the block was reached without a pending code; raising an error
        ' sends control to Err_Executar instead of falling out of the Select.
        If mPilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Pop consumes the only pending code, so the stack is empty again before the next step
        ' pushes.
        Select Case mPilhaRetorno.Pop
            Case 1 : GoTo Atualiza_Verificacao9
            Case 2 : GoTo Atualiza_Verificacao11
            Case 3 : GoTo Atualiza_Verificacao12
            Case 4 : GoTo Atualiza_Verificacao12
            Case 5 : GoTo Atualiza_Verificacao13
            Case 6 : GoTo Atualiza_Verificacao14
            Case 7 : GoTo Atualiza_Verificacao17
            Case 8 : GoTo Atualiza_Verificacao18
            Case 9 : GoTo SaidaRotina
        End Select
    End Function

    ''' <summary>
    ''' Creates LANCAMENTO_CONTABIL_COMPL, or adds only lctReferenciaLancamento when the table
    ''' exists without it. The new table already includes that column, so both paths leave the same
    ''' layout, and at most one statement runs.
    ''' </summary>
    Public Function fSvcPack563() As String
        '---------------------------------------------------------------------------------------
        ' procedure : fSvcPack563
        '---------------------------------------------------------------------------------------
        Dim mPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Err_Executar
        Dim vInstrucao As String = "" 'Instrução SQL utilizada na atualização
        Dim viPos1 As Short
        Dim viPos2 As Short
        Dim mTabelaAtt As String = ""
        Dim mNomeTabela As String = ""
        Dim mstrerro As String = ""
        Dim viItem As Short
        Dim vdProgTotal As Double
        Dim mAlt As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 563"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."
        ' A single statement at most, so one share is the full 100 and the first progress call
        ' already shows completion.
        vdProgTotal = 100
        viItem = Nothing
        oProg.CR_SetProgresso("Verificação", vdProgTotal * 1) : DoEvents6()
        If mClasseBD = eBaseDados.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTabelaAtt = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
        ' The table test comes first; the column test in the ElseIf runs only for a table that
        ' already exists.
        If Not fSeJaExisteTabela("LANCAMENTO_CONTABIL_COMPL") Then
            mTabelaAtt = "Criando LANCAMENTO_CONTABIL_COMPL"
            vInstrucao = "CREATE " & mTableComplemento & " TABLE LANCAMENTO_CONTABIL_COMPL ("
            vInstrucao = vInstrucao & "lctCodEmpresa " & fTpDado(eTipo.Caracter, 3, True, 0)
            vInstrucao = vInstrucao & "lctDataCompet " & fTpDado(eTipo.Longo, 0, True, 0)
            vInstrucao = vInstrucao & "lctCodPlanoContas " & fTpDado(eTipo.Caracter, 2, True, 0)
            vInstrucao = vInstrucao & "lctCodContaEstrutMestra " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "lctCodContaEstrutDetalhe " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "lctCentroCustoDebito " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "lctCentroCustoCredito " & fTpDado(eTipo.Caracter, 17, True, 0)
            vInstrucao = vInstrucao & "lctCodigoArea " & fTpDado(eTipo.Caracter, 17, False, 0)
            vInstrucao = vInstrucao & "lctDenominacaoArea " & fTpDado(eTipo.Caracter, 70, False, 0)
            vInstrucao = vInstrucao & "lctReferenciaLancamento " & fTpDado(eTipo.Moeda, 0, False, 0)
            vInstrucao = vInstrucao & "Constraint PK_LCTOCTBLCOPL "
            ' The seven columns passed True above are exactly the seven named in this key.
            vInstrucao = vInstrucao & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito)"
            If mClasseBD = eBaseDados.Oracle Then
                vInstrucao = vInstrucao & " USING INDEX TABLESPACE " & gsTSINDEX
                vInstrucao = vInstrucao & ") TABLESPACE " & gsTSDADOS
            Else
                vInstrucao = vInstrucao & ")"
            End If
            mPilhaRetorno.Push(1)
        ElseIf Not fSeJaExisteColuna("LANCAMENTO_CONTABIL_COMPL", "lctReferenciaLancamento") Then
            mTabelaAtt = "Alterando LANCAMENTO_CONTABIL_COMPL"
            vInstrucao = "ALTER TABLE LANCAMENTO_CONTABIL_COMPL" & mInc & mAP
            vInstrucao = vInstrucao & "lctReferenciaLancamento " & fTpDado(eTipo.Moeda, 0, False, 2)
            vInstrucao = vInstrucao & mFP
            mPilhaRetorno.Push(2)
        Else
            GoTo SaidaRotina
        End If
' Both branches that pushed a code fall through to here, so the shared block runs exactly once per
' call.
ProximoComando:
        GoTo GrvBaseCRS
SaidaRotina:
        fSvcPack563 = ""
FimRotina:
        'Procedimentos adicionais
        oProg.CR_Termina()
        Exit Function
Err_Executar:
        'Caso ocorra algum erro na atualização
        mstrerro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTabelaAtt & vbNewLine & vInstrucao
        If MsgBox6(mstrerro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack563 = mstrerro
        Resume FimRotina
GrvBaseCRS:
        AtualizaPostgres(vInstrucao)
        Call mHdlADO.Execute(vInstrucao)
GrvBaseCRCriaComentarioOracle:
        ' This is the same Access handling as in fSvcPack562; here only the CREATE branch matches
        ' the marker.
        If mClasseBD = eBaseDados.Access Then
            viPos1 = InStr(vInstrucao, "CREATE " & mTableComplemento & " TABLE")
            If viPos1 Then
                viPos2 = InStr(vInstrucao, "(")
                mNomeTabela = Trim(Mid(vInstrucao, viPos1 + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If
GrvBaseCRFim:
        viItem = viItem + 1
        viPos1 = oProg.CR_SetProgresso(mTabelaAtt, viItem * vdProgTotal) : DoEvents6()
        If mPilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case mPilhaRetorno.Pop
            ' Either code finishes the routine, because no further checks follow.
            Case 1 : GoTo SaidaRotina
            Case 2 : GoTo SaidaRotina
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds WEB_AVALDESEMP_PARAMETRO: an existing table is dropped together with its rows, then
    ''' created again, so a successful run always leaves an empty table with this layout.
    ''' </summary>
    Public Function fSvcPack564() As String
        '---------------------------------------------------------------------------------------
        ' procedure : fSvcPack564
        '---------------------------------------------------------------------------------------
        Dim mPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Err_Executar
        Dim vInstrucao As String = "" 'Instrução SQL utilizada na atualização
        Dim viPos1 As Short
        Dim viPos2 As Short
        Dim mTabelaAtt As String = ""
        Dim mNomeTabela As String = ""
        Dim mstrerro As String = ""
        Dim viItem As Short
        Dim vdProgTotal As Double
        Dim mAlt As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 564"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."
        ' Two shares, one for the DROP and one for the CREATE, the most statements a single call
        ' executes.
        vdProgTotal = 100 / 2
        viItem = Nothing
        oProg.CR_SetProgresso("Verificação", vdProgTotal * 1) : DoEvents6()
        If mClasseBD = eBaseDados.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTabelaAtt = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
        ' Code 1 returns to Atualiza_Verificacao10 after the DROP, where the table is checked
        ' again and recreated.
        If fSeJaExisteTabela("WEB_AVALDESEMP_PARAMETRO") Then
            mTabelaAtt = "Removendo WEB_AVALDESEMP_PARAMETRO"
            vInstrucao = "DROP TABLE WEB_AVALDESEMP_PARAMETRO "
            mPilhaRetorno.Push(1)
            GoTo ProximoComando
        End If
Atualiza_Verificacao10:
        ' If the DROP failed and the user chose to continue, the table is still found here, and
        ' the routine ends with an empty result without recreating it.
        If Not fSeJaExisteTabela("WEB_AVALDESEMP_PARAMETRO") Then
            mTabelaAtt = "Criando WEB_AVALDESEMP_PARAMETRO"
            vInstrucao = "CREATE " & mTableComplemento & " TABLE WEB_AVALDESEMP_PARAMETRO ("
            vInstrucao = vInstrucao & "Edicao " & fTpDado(eTipo.Caracter, 10, True, 0)
            ' CodNivel and Periodo use the small-integer type yet are part of the key, so they are
            ' passed True like Edicao.
            vInstrucao = vInstrucao & "CodNivel " & fTpDado(eTipo.Logico, 0, True, 0)
            vInstrucao = vInstrucao & "Periodo " & fTpDado(eTipo.Logico, 0, True, 0)
            vInstrucao = vInstrucao & "Prazo " & fTpDado(eTipo.Logico, 0, False, 0)
            vInstrucao = vInstrucao & "DataInicio " & fTpDado(eTipo.data, 0, False, 0)
            vInstrucao = vInstrucao & "Status " & fTpDado(eTipo.Logico, 0, False, 0)
            vInstrucao = vInstrucao & "Constraint PK_WAVD_PARAM "
            vInstrucao = vInstrucao & "Primary Key(Edicao,CodNivel,Periodo)" 'constraint
            If mClasseBD = eBaseDados.Oracle Then
                vInstrucao = vInstrucao & " USING INDEX TABLESPACE " & gsTSINDEX
                vInstrucao = vInstrucao & ") TABLESPACE " & gsTSDADOS
            Else
                vInstrucao = vInstrucao & ")"
            End If
            mPilhaRetorno.Push(2)
        Else
            GoTo SaidaRotina
        End If
ProximoComando:
        GoTo GrvBaseCRS
SaidaRotina:
        fSvcPack564 = ""
FimRotina:
        'Procedimentos adicionais
        oProg.CR_Termina()
        Exit Function
Err_Executar:
        'Caso ocorra algum erro na atualização
        mstrerro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTabelaAtt & vbNewLine & vInstrucao
        If MsgBox6(mstrerro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack564 = mstrerro
        Resume FimRotina
GrvBaseCRS:
        ' Each of the up to two statements passes through here in turn: first the DROP, then the
        ' CREATE.
        AtualizaPostgres(vInstrucao)
        Call mHdlADO.Execute(vInstrucao)
GrvBaseCRCriaComentarioOracle:
        If mClasseBD = eBaseDados.Access Then
            viPos1 = InStr(vInstrucao, "CREATE " & mTableComplemento & " TABLE")
            ' The DROP text lacks the CREATE marker, so only the recreated table reaches
            ' sSetPermiteStrNula under Access.
            If viPos1 Then
                viPos2 = InStr(vInstrucao, "(")
                mNomeTabela = Trim(Mid(vInstrucao, viPos1 + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If
GrvBaseCRFim:
        viItem = viItem + 1
        ' With a share of 50, progress reaches 50 after the DROP and 100 after the CREATE.
        viPos1 = oProg.CR_SetProgresso(mTabelaAtt, viItem * vdProgTotal) : DoEvents6()
        If mPilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case mPilhaRetorno.Pop
            ' Code 1 loops back to the recheck; code 2 ends the routine after the CREATE.
            Case 1 : GoTo Atualiza_Verificacao10
            Case 2 : GoTo SaidaRotina
        End Select
    End Function

End Module
