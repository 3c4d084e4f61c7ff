' Two schema updates: fSvcPack539 drops nine evaluation tables and then creates eight, several of
' them under names it has just dropped with new column layouts, and fSvcPack540 creates one table.
' Each step checks whether its table exists and, if work is needed, builds the DDL text in lExec
' and pushes the number of the step that follows it onto a local stack. It then jumps to a shared
' block that sends the command, adjusts string columns on Access, advances the progress window and
' pops the stack to jump back. Errors go to a handler that shows the failing step and command and
' lets the user continue or stop. Both functions return an empty string on success or a message
' text otherwise, and call CR_Termina before returning.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Partial Module Pack1
	
	''' <summary>
	''' Returns "" after the last step. It returns the tablespace message when gfTSStatus is false
	''' after the Oracle prompt. It returns the text built in the error handler when the user
	''' chooses not to continue.
	''' </summary>
	Public Function fSvcPack539() As Object
        ' pilha carries the return point for the shared AtualizaPostgres_ block. Each step pushes
        ' one number and the block pops it straight away, so the stack never holds more than one
        ' entry.
        Dim pilha As New Stack(Of Integer)

        ' Every runtime error jumps to Err_fSvcPack539, including a failing Execute and the
        ' Err.Raise in the shared block.
        On Error GoTo Err_fSvcPack539

        ' The error handler shows lExec, so after a failure it holds the statement that was being
        ' run or the last one built.
        Dim lExec As String = "" ''O comando que será executado
        Dim nProx As Short
        Dim nPos As Short
        ' sProcesso labels both the progress update and the error message for the current step. It
        ' keeps its last value until a later step that does work replaces it.
        Dim sProcesso As String = ""
        Dim sTabela As String = ""
        Dim sResult As String = ""
        ' Counts only the commands that were actually sent, not the steps checked.
        Dim nCont As Short
        Dim nProg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 539"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' One progress share for each of the 17 possible commands: 100 / 17 ≈ 5.88. The first
        ' "Verificação" update shows about 5.88, and the 17th executed command would reach 100.
        nProg = 100 / 17
        nCont = 0
        oProg.CR_SetProgresso("Verificação", (nProg * 1))
        DoEvents6()

        ' The tablespace names are asked for only on Oracle, and only while either global is still
        ' empty.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            Call SPTablespace.Show(1)
            ' When gfTSStatus is false after SPTablespace is shown, no command is run. The
            ' progress window is closed and the message is returned directly, without going
            ' through the error handler.
            If Not gfTSStatus Then

                fSvcPack539 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Drop phase. Each step runs only if its table exists. A step whose table is absent falls
        ' through to the next label without pushing anything or adding to the progress count.
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_HEADER") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_HEADER"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_HEADER"
            ' Pushing 1 makes the shared block jump back to EXCLUI_1 after running the DROP, so
            ' execution continues with the next table check.
            pilha.Push(1)
            GoTo AtualizaPostgres_
        End If
EXCLUI_1:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_CORPO"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_CORPO"
            pilha.Push(2)
            GoTo AtualizaPostgres_
        End If
EXCLUI_2:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_TABULADA") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_TABULADA"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_TABULADA"
            pilha.Push(3)
            GoTo AtualizaPostgres_
        End If
EXCLUI_3:
        If fSeJaExisteTabela("AVD_NIVEL_VINC_COMP") Then
            sProcesso = "Removendo AVD_NIVEL_VINC_COMP"
            lExec = "DROP TABLE AVD_NIVEL_VINC_COMP"
            pilha.Push(4)
            GoTo AtualizaPostgres_
        End If
EXCLUI_4:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO_COMP") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_CORPO_COMP"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_CORPO_COMP"
            pilha.Push(5)
            GoTo AtualizaPostgres_
        End If
EXCLUI_5:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO_META") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_CORPO_META"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_CORPO_META"
            pilha.Push(6)
            GoTo AtualizaPostgres_
        End If
EXCLUI_6:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_TAB_COMP") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_TAB_COMP"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_TAB_COMP"
            pilha.Push(7)
            GoTo AtualizaPostgres_
        End If
EXCLUI_7:
        If fSeJaExisteTabela("AVD_FICHA_GESTAO_TAB_META") Then
            sProcesso = "Removendo AVD_FICHA_GESTAO_TAB_META"
            lExec = "DROP TABLE AVD_FICHA_GESTAO_TAB_META"
            pilha.Push(8)
            GoTo AtualizaPostgres_
        End If
EXCLUI_8:
        ' AVD_META is dropped here and recreated at CRIA_12. Its create check therefore finds it
        ' missing and applies the new layout.
        If fSeJaExisteTabela("AVD_META") Then
            sProcesso = "Removendo AVD_META"
            lExec = "DROP TABLE AVD_META"
            pilha.Push(9)
            GoTo AtualizaPostgres_
        End If
' Create phase. Each table is built only when it does not exist yet. The drops above ran first, so
' AVD_META and the CORPO and TAB tables are normally absent here and get the layouts below.
' AVD_FICHA_GESTAO_PARAMETROS and both PDI tables are left as they are if already present.
CRIA_9:
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_PARAMETROS") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_PARAMETROS"
            ' mTableComplemento sits between CREATE and TABLE. On Access the shared block searches
            ' for this same prefix to find the table name, so both places must build it
            ' identically.
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_PARAMETROS "
            lExec = lExec & "("
            ' The result of fTpDado is concatenated with no separator added here. It must
            ' therefore supply whatever text sits between one column definition and the next
            ' column name.
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)
            lExec = lExec & "DataIniInclusao " & fTpDado(8, 0, False, 0)
            lExec = lExec & "DataFimInclusao " & fTpDado(8, 0, False, 0)
            lExec = lExec & "DataIniRevisao " & fTpDado(8, 0, False, 0)
            lExec = lExec & "DataFimRevisao " & fTpDado(8, 0, False, 0)
            lExec = lExec & "LimiteMetas " & fTpDado(3, 0, False, 0)
            ' The constraint text is left open so the database-specific tail can add the index
            ' clause and the closing parenthesis. On Oracle the result ends like "(CodEmpresa,
            ' Edicao)  USING INDEX TABLESPACE <index>) TABLESPACE <data>".
            lExec = lExec & "Constraint PK_AFGP "
            lExec = lExec & "Primary Key" & "(CodEmpresa, Edicao) "
            ' Oracle (1) puts the key index and the table in the tablespaces chosen above. Other
            ' classes only close the column list.
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            ' 10 sends the shared block back to CRIA_10, the next create check.
            pilha.Push(10)
            GoTo AtualizaPostgres_
        End If
CRIA_10:
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_PDI_DET") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_PDI_DET"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_PDI_DET "
            lExec = lExec & "("
            lExec = lExec & "CodPessoa " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "CodPDI " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Prioridade " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Acao " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Responsavel " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Prazo " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Constraint PK_AFGPD "
            lExec = lExec & "Primary Key" & "(CodPessoa, Edicao, CodPDI) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(11)
            GoTo AtualizaPostgres_
        End If
CRIA_11:
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_PDI_COM") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_PDI_COM"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_PDI_COM "
            lExec = lExec & "("
            lExec = lExec & "CodPessoa " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "SemComAvaliado " & fTpDado(10, 250, False, 0)
            lExec = lExec & "SemComAvaliador " & fTpDado(10, 250, False, 0)
            lExec = lExec & "SemComComite " & fTpDado(10, 250, False, 0)
            lExec = lExec & "AnoComAvaliado " & fTpDado(10, 250, False, 0)
            lExec = lExec & "AnoComAvaliador " & fTpDado(10, 250, False, 0)
            lExec = lExec & "AnoComComite " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Constraint PK_AFPC "
            lExec = lExec & "Primary Key" & "(CodPessoa, Edicao) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(12)
            GoTo AtualizaPostgres_
        End If
CRIA_12:
        ' AVD_META is recreated with a five-column key. The CORPO_META and TAB_META tables below
        ' repeat those five columns in their own keys, adding Edicao, and CodPessoa in the TAB
        ' table.
        If Not fSeJaExisteTabela("AVD_META") Then
            sProcesso = "Criando AVD_META"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_META "
            lExec = lExec & "("
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "NroFilial " & fTpDado(3, 0, True, 0)
            lExec = lExec & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CodLotacao " & fTpDado(10, 17, True, 0)
            lExec = lExec & "CodMeta " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Denominacao " & fTpDado(10, 70, False, 0)
            lExec = lExec & "Descricao01 " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Descricao02 " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Descricao03 " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Descricao04 " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Descricao05 " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Constraint PK_AVD_META "
            lExec = lExec & "Primary Key" & "(CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodMeta) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(13)
            GoTo AtualizaPostgres_
        End If
CRIA_13:
        ' The key is Edicao plus the five AVD_META key columns, so each goal can have one row for
        ' each Edicao.
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO_META") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_CORPO_META"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_CORPO_META "
            lExec = lExec & "("
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "NroFilial " & fTpDado(3, 0, True, 0)
            lExec = lExec & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CodLotacao " & fTpDado(10, 17, True, 0)
            lExec = lExec & "CodMeta " & fTpDado(4, 0, True, 0)
            lExec = lExec & "DataInicial " & fTpDado(8, 0, False, 0)
            lExec = lExec & "DataFinal " & fTpDado(8, 0, False, 0)
            lExec = lExec & "Peso " & fTpDado(7, 0, False, 0)
            lExec = lExec & "Indicador " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Comentario " & fTpDado(10, 250, False, 0)
            lExec = lExec & "Constraint PK_AFGCM "
            lExec = lExec & "Primary Key(Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodMeta) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(14)
            GoTo AtualizaPostgres_
        End If
CRIA_14:
        ' The key extends CORPO_META's key with CodPessoa, giving one row for each person for each
        ' goal in an Edicao.
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_TAB_META") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_TAB_META"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_TAB_META "
            lExec = lExec & "("
            lExec = lExec & "CodPessoa " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "NroFilial " & fTpDado(3, 0, True, 0)
            lExec = lExec & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CodLotacao " & fTpDado(10, 17, True, 0)
            lExec = lExec & "CodMeta " & fTpDado(4, 0, True, 0)
            lExec = lExec & "CodAvaliador " & fTpDado(3, 0, False, 0)
            lExec = lExec & "NotaSemestral " & fTpDado(7, 0, False, 0)
            lExec = lExec & "NotaAnual " & fTpDado(7, 0, False, 0)
            lExec = lExec & "Constraint PK_AFGTM "
            lExec = lExec & "Primary Key(CodPessoa, Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodMeta) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(15)
            GoTo AtualizaPostgres_
        End If
CRIA_15:
        ' Same shape as CORPO_META, with CodCompetencia in the last key column instead of CodMeta.
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO_COMP") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_CORPO_COMP"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_CORPO_COMP "
            lExec = lExec & "("
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "NroFilial " & fTpDado(3, 0, True, 0)
            lExec = lExec & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CodLotacao " & fTpDado(10, 17, True, 0)
            lExec = lExec & "CodCompetencia " & fTpDado(3, 0, True, 0)
            lExec = lExec & "Constraint PK_AFGCC "
            lExec = lExec & "Primary Key(Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodCompetencia) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            pilha.Push(16)
            GoTo AtualizaPostgres_
        End If
CRIA_16:
        ' The key extends CORPO_COMP's key with CodPessoa, mirroring the relation between TAB_META
        ' and CORPO_META.
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_TAB_COMP") Then
            sProcesso = "Criando AVD_FICHA_GESTAO_TAB_COMP"
            lExec = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_TAB_COMP "
            lExec = lExec & "("
            lExec = lExec & "CodPessoa " & fTpDado(4, 0, True, 0)
            lExec = lExec & "Edicao " & fTpDado(10, 10, True, 0)    '''ANO_EDICAO
            lExec = lExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lExec = lExec & "NroFilial " & fTpDado(3, 0, True, 0)
            lExec = lExec & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CodLotacao " & fTpDado(10, 17, True, 0)
            lExec = lExec & "CodCompetencia " & fTpDado(3, 0, True, 0)
            lExec = lExec & "CodAvaliador " & fTpDado(3, 0, False, 0)
            lExec = lExec & "SemComAvaliado " & fTpDado(10, 250, False, 0)
            lExec = lExec & "SemComAvaliador " & fTpDado(10, 250, False, 0)
            lExec = lExec & "AnoComAvaliado " & fTpDado(10, 250, False, 0)
            lExec = lExec & "AnoComAvaliador " & fTpDado(10, 250, False, 0)
            lExec = lExec & "NotaSemestral " & fTpDado(7, 0, False, 0)
            lExec = lExec & "NotaAnual " & fTpDado(7, 0, False, 0)
            lExec = lExec & "Constraint PK_AFGTC "
            lExec = lExec & "Primary Key(CodPessoa, Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodCompetencia) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            ' 17 maps to FimOK, so after this last create the routine finishes. If this table
            ' already exists, the code reaches FimOK by falling through.
            pilha.Push(17)
            GoTo AtualizaPostgres_
        End If
' Reached either by falling through from the last check or through stack value 17. It sets the bar
' to 100 however many commands ran.
FimOK:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result means the run reached the end. Errors the user chose to continue past
        ' are not reflected in this value.
        fSvcPack539 = ""
Rotina_Fim:
        oProg.CR_Termina()
        Exit Function

' sResult combines the error number, the description, the step label and the full command text, so
' the message identifies the statement involved.
Err_fSvcPack539:
        sResult = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & lExec
        ' Yes resumes at the statement after the one that failed. For a failed Execute, the shared
        ' block still updates the progress and pops the stack, so the run moves on to the next
        ' step.
        If MsgBox6(sResult & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' No returns the error text and resumes at Rotina_Fim, so the progress window is still
        ' closed.
        fSvcPack539 = sResult
        Resume Rotina_Fim

' Shared executor, reached only by GoTo from a step that has just set lExec and sProcesso and
' pushed its return number. Normal flow never falls into it, because Exit Function and the
' handler's Resume come before this label.
AtualizaPostgres_:
        ' AtualizaPostgres receives each command before it is executed through mHdlADO, and both
        ' get the same lExec text.
        Call AtualizaPostgres(lExec)
        mHdlADO.Execute(lExec)
        ' This runs only on Access (mClasseBD = 0) and only for CREATE commands; drops skip
        ' it. The table name is taken from the command text, starting after the CREATE prefix and
        ' ending before the first "(", trimmed, then passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            nProx = InStr(lExec, "CREATE " & mTableComplemento & " TABLE")
            If nProx Then
                nPos = InStr(lExec, "(")
                ' The prefix is 13 characters plus the length of mTableComplemento; call it L.
                ' With nProx = 1, Mid starts at 1 + L and takes nPos - 1 - L characters, which is
                ' the text between TABLE and the first "(". For example " AVD_META " is trimmed to
                ' AVD_META.
                sTabela = Trim(Mid(lExec, nProx + Len("CREATE " & mTableComplemento & " TABLE"), nPos - nProx - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        ''Atualizar barra de progresso
        nCont = nCont + 1
        ' nCont counts only the commands actually sent. nProg is one share for each of the 17
        ' possible commands, so the value stays within 100. Steps whose table is already in the wanted state add nothing.
        nProx = oProg.CR_SetProgresso(sProcesso, (nCont * nProg))
        DoEvents6()

        ' Every GoTo in this routine pushes before jumping, so an empty stack means the block was
        ' entered some other way. Err.Raise(3) sends that case to the error handler instead of the
        ' Select Case.
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pop takes the number pushed by the step that jumped here and leaves the stack empty
        ' again. Values 1 to 8 return to the drop checks, 9 to 16 to the create checks, and 17 to
        ' FimOK.
        Select Case pilha.Pop
            Case 1
                GoTo EXCLUI_1
            Case 2
                GoTo EXCLUI_2
            Case 3
                GoTo EXCLUI_3
            Case 4
                GoTo EXCLUI_4
            Case 5
                GoTo EXCLUI_5
            Case 6
                GoTo EXCLUI_6
            Case 7
                GoTo EXCLUI_7
            Case 8
                GoTo EXCLUI_8
            Case 9
                GoTo CRIA_9
            Case 10
                GoTo CRIA_10
            Case 11
                GoTo CRIA_11
            Case 12
                GoTo CRIA_12
            Case 13
                GoTo CRIA_13
            Case 14
                GoTo CRIA_14
            Case 15
                GoTo CRIA_15
            Case 16
                GoTo CRIA_16
            Case 17
                GoTo FimOK
        End Select

    End Function


    ''' <summary>
    ''' Same control pattern as fSvcPack539, with a single create step. The stack only ever carries
    ''' 1, which leads to FimOK.
    ''' </summary>
    Public Function fSvcPack540() As Object
        ' Holds the single return number 1 while the shared block runs the create command.
        Dim pilha As New Stack(Of Integer)

        On Error GoTo Err_fSvcPack540

        Dim lExec As String = "" ''O comando que será executado
        Dim nProx As Short
        Dim nPos As Short
        Dim sProcesso As String = ""
        Dim sTabela As String = ""
        Dim sResult As String = ""
        Dim nCont As Short
        Dim nProg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 540"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With only one possible command, one share is the whole bar. Both the Verificação update
        ' and the single command report 100.
        nProg = 100
        nCont = 0
        oProg.CR_SetProgresso("Verificação", (nProg * 1))
        DoEvents6()

        ' Oracle gets the same tablespace prompt and early return as in fSvcPack539.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            Call SPTablespace.Show(1)
            If Not gfTSStatus Then

                fSvcPack540 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' CST_LOTACAO_SIECON is created only when absent. If it exists, nothing is executed and
        ' control falls through to FimOK.
        If Not fSeJaExisteTabela("CST_LOTACAO_SIECON") Then
            sProcesso = "Criando CST_LOTACAO_SIECON"
            ' The first "(" in this command directly follows the table name, which is where the
            ' Access name extraction in the shared block stops.
            lExec = "CREATE " & mTableComplemento & " TABLE CST_LOTACAO_SIECON ("
            lExec = lExec & "CODEMPRESA " & fTpDado(10, 3, True, 0)
            lExec = lExec & "CODLOTACAO " & fTpDado(10, 17, True, 0)
            lExec = lExec & "ITEM_EMPRD " & fTpDado(10, 8, True, 0)
            lExec = lExec & "Constraint PK_LOTSIE "
            lExec = lExec & "Primary Key" & "(CODEMPRESA, CODLOTACAO) "
            If mClasseBD = 1 Then ''ORACLE
                lExec = lExec & " USING INDEX TABLESPACE " & gsTSINDEX
                lExec = lExec & ") TABLESPACE " & gsTSDADOS
            Else ''SQLSERVER
                lExec = lExec & ")"
            End If
            ' 1 is the only return number in this routine and maps to FimOK.
            pilha.Push(1)
            GoTo AtualizaPostgres_
        End If
FimOK:
        ' Sets the bar to 100 whether or not the table had to be created.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack540 = ""
Rotina_Fim:
        oProg.CR_Termina()
        Exit Function

' Yes resumes after the failing statement. No returns the error text and closes the progress
' window through Rotina_Fim.
Err_fSvcPack540:
        sResult = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & lExec
        If MsgBox6(sResult & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack540 = sResult
        Resume Rotina_Fim

' Same executor as in fSvcPack539. On Access the table name from the CREATE command is passed to
' sSetPermiteStrNula.
AtualizaPostgres_:
        Call AtualizaPostgres(lExec)
        mHdlADO.Execute(lExec)
        If mClasseBD = 0 Then
            nProx = InStr(lExec, "CREATE " & mTableComplemento & " TABLE")
            If nProx Then
                nPos = InStr(lExec, "(")
                sTabela = Trim(Mid(lExec, nProx + Len("CREATE " & mTableComplemento & " TABLE"), nPos - nProx - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        ''Atualizar barra de progresso
        nCont = nCont + 1
        ' nCont is 1 here, so the step label is shown at 100.
        nProx = oProg.CR_SetProgresso(sProcesso, (nCont * nProg))
        DoEvents6()

        ' The same guard as in fSvcPack539: reaching this block without a pushed number raises
        ' error 3 into the handler.
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pop always yields 1 here, returning to FimOK.
        Select Case pilha.Pop
            Case 1
                GoTo FimOK
        End Select

    End Function
End Module
