' Brings a database schema up to date by running a fixed sequence of statements through one ADO
' connection while a progress window tracks the work. Each step tests whether a column or table is
' present, builds its statement text, pushes a numbered return point onto a stack and jumps to a
' shared execution block. That block runs the statement, advances the progress bar, pops the
' number and jumps back, acting as a hand-made call and return. Two tables are dropped when
' present and then created, the other changes are made only when missing, and the run ends by
' replacing the version row in DB_VERSAO. One error handler lets the user skip past a failed
' statement or stop with the error text as the result.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Returns an empty string when the run reaches the end, or an error or cancellation message
    ''' otherwise. Each step pushes a number onto pilhaRetorno and jumps to the shared execution
    ''' block; that block pops the number to find where to resume. A push is always consumed before
    ''' the next one, so the stack holds at most one entry.
    ''' </summary>
    Public Function fSvcPack10() As String
        ' atualização 7700SP10
        Dim pilhaRetorno As New Stack(Of Integer)
        Dim sNomeProcesso As String
        Dim stm As String
        Dim sValInformado As String

        ' Share of the progress bar given to one executed statement; 14 matches the largest return
        ' number pushed.
        Dim dPercentual As Double
        ' Counts only statements that were executed. Steps skipped because the change already
        ' exists do not advance it.
        Dim iStep As Short
        ' Position of the CREATE prefix inside stm, used to extract the table name after a CREATE
        ' runs. The same variable also receives the progress call's return value, which is never
        ' read before the next InStr resets it.
        Dim iPosicaoTable As Short
        ' Position of the first "(" in stm, which marks the end of the table name.
        Dim iPosicaoAbre As Short

        Dim sAlt As String
        Dim sAP As String
        Dim sInc As String
        Dim sFP As String
        Dim sAtualTab As String

        ' Every runtime error in this function goes to Erro, including failures raised by the
        ' database during Execute.
        On Error GoTo Erro

        ' stm and sNomeProcesso are reset before any step because Erro puts both into its message,
        ' even when the failure happens before the first statement is built.
        stm = ""
        sNomeProcesso = ""
        sAtualTab = ""
        sValInformado = ""
        sInc = ""
        sAlt = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #10"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress advances 100 / 14 per executed statement. For example, after the seventh
        ' statement the bar is set to 50.
        dPercentual = 100 / 14
        iStep = 0

        ' The bar starts at one fourteenth. The first executed statement sets the same value
        ' again, so the bar does not visibly move on that statement.
        oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        ' Gives the progress window a chance to repaint before the existence checks start.
        VB6Methods.DoEvents6()

        ' Tablespace names are needed only when mClasseBD = 1, because only then do the CREATE
        ' statements append TABLESPACE clauses. The dialog is shown when either name is empty.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeProcesso = "Solicitação Tablespaces"
            ' Modal form display, so execution waits here until the dialog closes. gfTSStatus is
            ' read afterwards.
            Call SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' The run stops before any statement executes. CR_Termina is called here because
                ' Exit Function skips the shared Exit_Function path.
                fSvcPack10 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills the fragments that wrap column definitions in the ALTER TABLE steps. A step adds
        ' its columns between the sInc/sAP prefix and the sFP suffix.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Every step is guarded by an existence check, so running the update again skips columns
        ' and tables that are already in place. In the ALTER steps, fTpDado's last argument is 3
        ' for each column except the final one, which takes 4. Keep that pattern when adding
        ' columns.
        If Not fSeJaExisteColuna("TRN_CURSO", "crsObservacao1") Then
            sNomeProcesso = "Alterando TRN_CURSO"
            stm = "ALTER TABLE TRN_CURSO" + sInc + sAP
            stm = stm + "crsObservacao1 " + fTpDado(10, 250, False, 3)
            stm = stm + "crsObservacao2 " + fTpDado(10, 250, False, 3)
            stm = stm + "crsObservacao3 " + fTpDado(10, 250, False, 3)
            stm = stm + "crsObservacao4 " + fTpDado(10, 250, False, 4)
            stm = stm + sFP
            ' The pushed number must match the Retorno label that directly follows this block, and
            ' it must have a Case in the Select under Retorna. A new step needs a new number in
            ' both places.
            pilhaRetorno.Push(1)
            GoTo Executa
        End If
' Reached either after the statement above has run or directly when the column already exists.
Retorno1:
        If Not fSeJaExisteTabela("BNF_BENEFICIO_RUBRICA") Then
            sNomeProcesso = "Criando BNF_BENEFICIO_RUBRICA"
            ' ExecutaComando searches for the exact text "CREATE " + mTableComplemento + " TABLE"
            ' to find the table name. Every CREATE must keep this prefix and spacing for
            ' sSetPermiteStrNula to be called.
            stm = "CREATE " + mTableComplemento + " TABLE BNF_BENEFICIO_RUBRICA ("
            stm = stm + "CodEmpresa " + fTpDado(10, 3, True, 0)
            stm = stm + "CodBeneficio " + fTpDado(10, 8, True, 0)
            stm = stm + "DataCompet " + fTpDado(4, 0, True, 0)
            stm = stm + "CodigoRubrica " + fTpDado(3, 0, True, 0)
            ' The constraint is appended straight after the last column fragment with no separator
            ' added here. The text returned by fTpDado must therefore already end in whatever
            ' separates it from the next item.
            stm = stm + "Constraint PK_BENEFRUBRICA "
            stm = stm + "Primary Key(CodEmpresa,CodBeneficio,DataCompet,CodigoRubrica)"
            ' With mClasseBD = 1, the primary key index goes to gsTSINDEX and the table to
            ' gsTSDADOS, and the column list is closed before TABLESPACE. Any other value only
            ' closes the list.
            If mClasseBD = 1 Then
                stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
                stm = stm + ") TABLESPACE " + gsTSDADOS
            Else
                stm = stm + ")"
            End If
            pilhaRetorno.Push(2)
            GoTo Executa
        End If
Retorno2:
        If Not fSeJaExisteTabela("BNF_BENEFICIO_FORNECEDOR") Then
            sNomeProcesso = "Criando BNF_BENEFICIO_FORNECEDOR"
            stm = "CREATE " + mTableComplemento + " TABLE BNF_BENEFICIO_FORNECEDOR ("
            stm = stm + "CodEmpresa " + fTpDado(10, 3, True, 0)
            stm = stm + "CodBeneficio " + fTpDado(10, 8, True, 0)
            stm = stm + "DataCompet " + fTpDado(4, 0, True, 0)
            stm = stm + "CodFornecedor " + fTpDado(10, 8, True, 0)
            stm = stm + "Constraint PK_BENEFFORNECE "
            stm = stm + "Primary Key(CodEmpresa,CodBeneficio,DataCompet,CodFornecedor)"
            If mClasseBD = 1 Then
                stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
                stm = stm + ") TABLESPACE " + gsTSDADOS
            Else
                stm = stm + ")"
            End If
            pilhaRetorno.Push(3)
            GoTo Executa
        End If
' Same create-if-missing pattern as the steps above, with the key spanning the first four columns.
Retorno3:
        If Not fSeJaExisteTabela("BNF_BENEFICIO_HIST_PLANO") Then
            sNomeProcesso = "Criando BNF_BENEFICIO_HIST_PLANO"
            stm = "CREATE " + mTableComplemento + " TABLE BNF_BENEFICIO_HIST_PLANO ("
            stm = stm + "bnpCodEmpresa " + fTpDado(10, 3, True, 0)
            stm = stm + "bnpCodBeneficio " + fTpDado(10, 8, True, 0)
            stm = stm + "bnpCodPlano " + fTpDado(10, 8, True, 0)
            stm = stm + "bnpCompetencia " + fTpDado(4, 0, True, 0)
            stm = stm + "bnpDenominacao " + fTpDado(10, 30, False, 0)
            stm = stm + "bnpUnidade " + fTpDado(10, 2, False, 0)
            stm = stm + "bnpAnoMes " + fTpDado(3, 0, False, 0)
            stm = stm + "bnpTpParteEmpresa " + fTpDado(3, 0, False, 0)
            stm = stm + "Constraint PK_BENHSTPLN "
            stm = stm + "Primary Key(bnpCodEmpresa,bnpCodBeneficio,bnpCodPlano,bnpCompetencia)"
            If mClasseBD = 1 Then
                stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
                stm = stm + ") TABLESPACE " + gsTSDADOS
            Else
                stm = stm + ")"
            End If
            pilhaRetorno.Push(4)
            GoTo Executa
        End If
' The primary key here has six columns. Two of them, bpvTipoBeneficiario and bpvNroFaixa, are not
' present in the other benefit tables.
Retorno4:
        If Not fSeJaExisteTabela("BNF_PLANO_HIST_VALOR") Then
            sNomeProcesso = "Criando BNF_PLANO_HIST_VALOR"
            stm = "CREATE " + mTableComplemento + " TABLE BNF_PLANO_HIST_VALOR ("
            stm = stm + "bpvCodEmpresa " + fTpDado(10, 3, True, 0)
            stm = stm + "bpvCodBeneficio " + fTpDado(10, 8, True, 0)
            stm = stm + "bpvCodPlano " + fTpDado(10, 8, True, 0)
            stm = stm + "bpvCompetencia " + fTpDado(4, 0, True, 0)
            stm = stm + "bpvTipoBeneficiario " + fTpDado(10, 2, True, 0)
            stm = stm + "bpvNroFaixa " + fTpDado(3, 0, True, 0)
            stm = stm + "bpvValor " + fTpDado(7, 0, False, 0)
            stm = stm + "bpvIdadeInicial " + fTpDado(3, 0, False, 0)
            stm = stm + "bpvIdadeLimite " + fTpDado(3, 0, False, 0)
            stm = stm + "bpvPercEmpresa " + fTpDado(7, 0, False, 0)
            stm = stm + "bpvNroPontos " + fTpDado(3, 0, False, 0)
            stm = stm + "bpvVlrFxEmpresa " + fTpDado(7, 0, False, 0)
            stm = stm + "Constraint PK_PLNHSTVLR "
            stm = stm + "Primary Key(bpvCodEmpresa,bpvCodBeneficio,bpvCodPlano,bpvCompetencia,bpvTipoBeneficiario,bpvNroFaixa)"
            If mClasseBD = 1 Then
                stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
                stm = stm + ") TABLESPACE " + gsTSDADOS
            Else
                stm = stm + ")"
            End If
            pilhaRetorno.Push(5)
            GoTo Executa
        End If
Retorno5:
        ' An existing table is dropped, together with its rows, so that the next step can create
        ' it with the layout below.
        If fSeJaExisteTabela("FICHAFINANC_DETALHE_BENEF") Then
            sNomeProcesso = "Removendo FICHAFINANC_DETALHE_BENEF"
            stm = "DROP TABLE FICHAFINANC_DETALHE_BENEF"
            pilhaRetorno.Push(6)
            GoTo Executa
        End If
Retorno6:
        ' After a successful drop this check is true, so the table is always created again. If the
        ' table was absent from the start, it is simply created.
        If Not fSeJaExisteTabela("FICHAFINANC_DETALHE_BENEF") Then
            sNomeProcesso = "Criando FICHAFINANC_DETALHE_BENEF"
            stm = "CREATE " + mTableComplemento + " TABLE FICHAFINANC_DETALHE_BENEF ("
            stm = stm + "finCodPessoa " + fTpDado(4, 0, True, 0)
            stm = stm + "finNroDependente " + fTpDado(3, 0, True, 0)
            stm = stm + "finTipoFolha " + fTpDado(10, 4, True, 0)
            stm = stm + "finTipoFolhaSecund " + fTpDado(10, 4, True, 0)
            stm = stm + "finDataCompet " + fTpDado(4, 0, True, 0)
            stm = stm + "finDtInicVigencia " + fTpDado(8, 0, True, 0)
            stm = stm + "finDtFimVigencia " + fTpDado(8, 0, False, 0)
            stm = stm + "finCaracFolha " + fTpDado(3, 0, True, 0)
            stm = stm + "finCodigoRubrica " + fTpDado(3, 0, True, 0)
            stm = stm + "finValorMonetario " + fTpDado(7, 0, False, 0)
            stm = stm + "finDataPagto " + fTpDado(8, 0, False, 0)
            stm = stm + "finCodFornecedor " + fTpDado(10, 8, False, 0)
            stm = stm + "finCodBeneficio " + fTpDado(10, 8, False, 0)
            stm = stm + "finBenefCPF " + fTpDado(10, 20, False, 0)
            stm = stm + "finBenefDataNascimento " + fTpDado(8, 0, False, 0)
            stm = stm + "finBenefCPFTitular " + fTpDado(10, 20, False, 0)

            stm = stm + "Constraint PK_FFDETBEN "
            stm = stm + "Primary Key(finCodPessoa,finNroDependente,finDataCompet,finTipoFolha,finTipoFolhaSecund,finDtInicVigencia,finCaracFolha,finCodigoRubrica)"
            If mClasseBD = 1 Then
                stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
                stm = stm + ") TABLESPACE " + gsTSDADOS
            Else
                stm = stm + ")"
            End If
            pilhaRetorno.Push(7)
            GoTo Executa
        End If
Retorno7:
        ' A single-column ALTER passes 4 as fTpDado's last argument, the same value given to the
        ' final column in the multi-column alter above.
        If Not fSeJaExisteColuna("BENEFICIO", "bnfAssistMedica") Then
            sNomeProcesso = "Alterando BENEFICIO"
            stm = "ALTER TABLE BENEFICIO" + sInc + sAP
            stm = stm + "bnfAssistMedica " + fTpDado(3, 0, False, 4)
            stm = stm + sFP
            pilhaRetorno.Push(8)
            GoTo Executa
        End If
Retorno8:
        If Not fSeJaExisteColuna("PRESTADOR_BENEFICIO", "prsRegistroANS") Then
            sNomeProcesso = "Alterando PRESTADOR_BENEFICIO"
            stm = "ALTER TABLE PRESTADOR_BENEFICIO" + sInc + sAP
            stm = stm + "prsRegistroANS " + fTpDado(10, 20, False, 4)
            stm = stm + sFP
            pilhaRetorno.Push(9)
            GoTo Executa
        End If
Retorno9:
        If Not fSeJaExisteColuna("TIPO_DEPEND", "tdpTipoDepDIRF") Then
            sNomeProcesso = "Alterando TIPO_DEPEND"
            stm = "ALTER TABLE TIPO_DEPEND" + sInc + sAP
            stm = stm + "tdpTipoDepDIRF " + fTpDado(10, 2, False, 4)
            stm = stm + sFP
            pilhaRetorno.Push(10)
            GoTo Executa
        End If
Retorno10:
        ' DIRF is dropped whenever present, so its rows are lost on every run of this update.
        If fSeJaExisteTabela("DIRF") Then
            sNomeProcesso = "Removendo DIRF"
            stm = "DROP TABLE DIRF"
            pilhaRetorno.Push(11)
            GoTo Executa
        End If
Retorno11:
        ' There is no existence check here, because the step above has just removed any existing
        ' DIRF. If that drop failed and the user chose to continue, this CREATE runs against the
        ' old table and its error goes to Erro as well.
        sNomeProcesso = "Criando DIRF"
        stm = "CREATE " + mTableComplemento + " TABLE DIRF ("
        ' After the identifying columns, the value columns come in groups suffixed 01 through 14.
        ' A few single columns, a text denomination and two person references follow the groups.
        stm = stm + "drfCodEmpresa " + fTpDado(10, 3, True, 0)
        stm = stm + "drfNroFilial " + fTpDado(3, 0, True, 0)
        stm = stm + "drfCodRetencao " + fTpDado(10, 10, True, 0)
        stm = stm + "drfTipoPessoa " + fTpDado(3, 0, False, 0)
        stm = stm + "drfIdentificacao " + fTpDado(10, 14, True, 0)
        stm = stm + "drfNomeBenef " + fTpDado(10, 70, False, 0)
        stm = stm + "drfRend01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfRend14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDed14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedDp14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevOfic14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPensaoAl14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDedPrevPriv14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIR14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfDiariasAjudaCusto14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfIndenRescContrTrab14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfAbonoPecuniario14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfPensaoAposRefor14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfParcIsentaAposent14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfLucrosDividPagos1996 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfVlrPagTitualSocioEPP " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentosDenom " + fTpDado(10, 60, False, 0)
        stm = stm + "drfOutrRendIsentos01 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos02 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos03 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos04 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos05 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos06 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos07 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos08 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos09 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos10 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos11 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos12 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos13 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfOutrRendIsentos14 " + fTpDado(7, 0, False, 0)
        stm = stm + "drfCodPessoa " + fTpDado(4, 0, False, 0)
        stm = stm + "drfNroMatrExterno " + fTpDado(4, 0, False, 0)
        stm = stm + "Constraint PK_DIRF "
        ' The key leaves out drfTipoPessoa and drfNomeBenef. This allows only one row per company,
        ' branch, retention code and identification.
        stm = stm + "Primary Key(drfCodEmpresa, drfNroFilial, drfCodRetencao, drfIdentificacao)"
        If mClasseBD = 1 Then
            stm = stm + " USING INDEX TABLESPACE " + gsTSINDEX
            stm = stm + ") TABLESPACE " + gsTSDADOS
        Else
            stm = stm + ")"
        End If
        ' Pushed unconditionally, because DIRF is created on every run.
        pilhaRetorno.Push(12)
        GoTo Executa
Retorno12:
        ' The version row is deleted before it is inserted, so repeated runs leave a single
        ' '7700SP10' row instead of stacking duplicates.
        sNomeProcesso = "Alterando DB_VERSAO"
        stm = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP10'"
        pilhaRetorno.Push(13)
        GoTo Executa
Retorno13:
        stm = "INSERT INTO DB_VERSAO VALUES("
        ' The date is formatted as day/month/year and then passed through CR_fFormatDataEdit with
        ' mClasseBD. Its result is concatenated directly as the second value, so it must already
        ' be a complete SQL literal, quotes included.
        stm = stm + "'7700SP10'," + oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") + ")"
        ' No GoTo follows this push. Execution falls through into Executa, so the INSERT goes
        ' through the same block as every other statement.
        pilhaRetorno.Push(14)
Executa:
        ' ExecutaComando sits after the error handler, so normal flow reaches it only through this
        ' jump and never by falling through.
        GoTo ExecutaComando
Retorno14:
        ' The last return point sets the bar to 100 explicitly, whether or not every step executed
        ' a statement.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string signals success to the caller. This is also returned after errors the
        ' user chose to skip.
        fSvcPack10 = ""
Exit_Function:
        ' Single exit point for both normal completion and a cancelled run, so the progress window
        ' is always closed.
        oProg.CR_Termina()
        Exit Function
Erro:
        ' The message combines the error number and description, the current step name and the
        ' full statement text that was being built or run.
        sValInformado = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeProcesso & vbCrLf & stm
        ' Yes resumes at the statement after the one that failed. When Execute failed, that is the
        ' mClasseBD check, so the step still advances progress and pops its return number, and the
        ' run moves on without that change applied.
        If VB6Methods.MsgBox6(sValInformado & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' No returns the message as the result. Resume Exit_Function clears the error state and
        ' leaves through CR_Termina.
        fSvcPack10 = sValInformado
        Resume Exit_Function
ExecutaComando:
        ' Receives every statement's text before execution, regardless of mClasseBD.
        AtualizaPostgres(stm)
        mHdlADO.Execute(stm)
        ' Only when mClasseBD = 0, and only for CREATE statements. DROP, ALTER, DELETE and INSERT
        ' text never contains the prefix, so InStr returns 0 for them.
        If mClasseBD = 0 Then
            iPosicaoTable = InStr(stm, "CREATE " + mTableComplemento + " TABLE")
            If iPosicaoTable Then
                iPosicaoAbre = InStr(stm, "(")
                ' The text from the end of the prefix up to the first "(" is trimmed and passed to
                ' sSetPermiteStrNula. This depends on each CREATE statement starting with "CREATE
                ' " + mTableComplemento + " TABLE " and on the table name being followed by the
                ' column list's "(".
                sAtualTab = Trim(Mid(stm, iPosicaoTable + Len("CREATE " + mTableComplemento + " TABLE"), iPosicaoAbre - iPosicaoTable - Len("CREATE " + mTableComplemento + " TABLE")))
                ' Example: if stm begins with the prefix of length L followed by " DIRF (",
                ' iPosicaoTable is 1 and iPosicaoAbre is L + 7. Mid then takes 6 characters from
                ' position L + 1, giving " DIRF ", which Trim reduces to DIRF.
                sSetPermiteStrNula(sAtualTab)
            End If
        End If
        ' Progress is based on the executed-statement count. For example, if four steps are
        ' skipped, the bar reaches only ten fourteenths before Retorno14 forces 100.
        iStep = iStep + 1
        iPosicaoTable = oProg.CR_SetProgresso(sNomeProcesso, iStep * dPercentual)
        ' Lets the progress window repaint between statements, since each Execute call blocks
        ' until the database returns.
        VB6Methods.DoEvents6()
Retorna:
        ' Flow arrives here straight from the block above. An empty stack means a statement ran
        ' without a pending return point, and error 3 sends control to Erro.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pop empties the stack again, and the jump resumes the step sequence at the label after
        ' the statement that just ran.
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case 6
                GoTo Retorno6
            Case 7
                GoTo Retorno7
            Case 8
                GoTo Retorno8
            Case 9
                GoTo Retorno9
            Case 10
                GoTo Retorno10
            Case 11
                GoTo Retorno11
            Case 12
                GoTo Retorno12
            Case 13
                GoTo Retorno13
            Case 14
                GoTo Retorno14
        End Select

    End Function

End Module
