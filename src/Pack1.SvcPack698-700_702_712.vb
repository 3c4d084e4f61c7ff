' Five schema-update routines, each bringing the database to one update level by creating tables
' or adding or changing columns, and only when an existence check says the change is still needed.
' Each function builds DDL text in lSQL, pushes a step number onto its local StackT and jumps to
' the shared Cria_Tabela block. That block runs the statement, advances the progress window and
' pops the number to jump back to the label after that step, working like GoSub/Return. Run-time
' errors go to Trata_erro, which either continues with the next statement or stops with the error
' text as the result. Module-level state (oProg, mClasseBD, mHdlADO, gsTSDADOS, gsTSINDEX,
' mTableComplemento) is shared by all five functions, and the exits close the progress window
' through oProg.CR_Termina.
Imports VBLibrary

Partial Module Pack1
    ''' <summary>
    ''' Creates WEB_SOLIC_ALTERACAO_SALARIO and then SOLIC_ALTERACAO_SALARIO when each is absent,
    ''' both with the same fifteen columns and a two-column key. Returns an empty string on
    ''' completion, or the tablespace or error message when stopped.
    ''' </summary>
    Public Function fSvcPack698() As String
        ' StackT is the return-address stack. Each step pushes its number before GoTo Cria_Tabela,
        ' and CriaMaisTabelas pops it to pick the label where the sequence resumes.
        Dim StackT As Stack(Of Integer) = New Stack(Of Integer)()
        ' The handler is armed before any work, so run-time errors in the statements below,
        ' including the deliberate Err.Raise(3), land in Trata_erro.
        On Error GoTo Trata_erro

        Dim lSQL As String = ""
        Dim lPosParentese As Short
        Dim lPosCreate As Short
        Dim lProc As String = ""
        Dim lNomeTabela As String = ""
        Dim lErro As String = ""
        Dim lCntTabelas As Short
        Dim siNroTabelas As Double
        Dim lAlt As String = ""
        Dim lInc As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        With oProg
            .CR_iAtivaGlobal = False 'Prog em janela separada, não ativar barra de progresso global
            .CR_iPermiteInterromper = False 'Não permite interromper o processo
            .CR_iTituloJanela = "Atualização 698" 'Título da janela
            .CR_iTituloProcesso = "Atualizando tabelas..." 'Titulo Processo
        End With
        ' Progress is reported in steps of siNroTabelas (100 / 2): the first call shows one step,
        ' then each executed statement shows lCntTabelas * siNroTabelas (50, then 100).
        siNroTabelas = 100 / 2
        lCntTabelas = 0
        oProg.CR_SetProgresso("Verificação", siNroTabelas - (siNroTabelas * 0))
        VB6Methods.DoEvents6()
        ' Tablespace names are needed only when mClasseBD is 1. If either name is empty,
        ' SPTablespace is shown modally (style 1) and gfTSStatus then tells whether the user
        ' supplied them. And/Or do not short-circuit here, so all comparisons are evaluated.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack698 = "Tablespaces não informadas!"
                ' Leaving through Finaliza closes the progress window, and the result keeps the
                ' message instead of the empty success value.
                GoTo Finaliza
            End If
        End If
        ' The four strings are passed in here and later supply the change and add prefixes (lAlt,
        ' lInc) and the text around column definitions (lAP, lFP) in ALTER statements. This
        ' function issues only CREATE statements.
        InicializaVariaveis(lAlt, lInc, lAP, lFP)
        ' The existence check makes the step repeatable. When the table is already there, the
        ' CREATE is skipped and control falls through to NaoCria1 without advancing progress.
        If Not fSeJaExisteTabela("WEB_SOLIC_ALTERACAO_SALARIO") Then
            lProc = "Criando WEB_SOLIC_ALTERACAO_SALARIO"
            ' fTpDado's text is appended straight after each column name with no separator written
            ' here, and the constraint clause follows the last column directly. The third argument
            ' is True only for the two key columns.
            lSQL = "CREATE " & mTableComplemento & " TABLE WEB_SOLIC_ALTERACAO_SALARIO ("
            lSQL = lSQL & "sasCodRequisitante " & fTpDado(4, 0, True, 0) ' 7598 
            lSQL = lSQL & "sasCodRequisitado " & fTpDado(4, 0, True, 0) ' 7598 
            lSQL = lSQL & "sasDataRequisicao " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasCodCargo " & fTpDado(10, 8, False, 0) ' 7598 
            lSQL = lSQL & "sasNroNivel " & fTpDado(3, 0, False, 0) ' 7598 
            lSQL = lSQL & "sasSalario " & fTpDado(7, 0, False, 0)
            lSQL = lSQL & "sasObservacao1 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao2 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao3 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao4 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasDataAprovacao " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasCodAprovador " & fTpDado(4, 0, False, 0)
            lSQL = lSQL & "sasDataProgramada " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasSituacao " & fTpDado(3, 0, False, 0)
            lSQL = lSQL & "sasCodMotivo " & fTpDado(10, 2, False, 0)
            lSQL = lSQL & "Constraint PK_WSALTSAL "
            lSQL = lSQL & "Primary Key(sasCodRequisitante, sasCodRequisitado)"
            ' With mClasseBD 1, the key index goes to gsTSINDEX and the table data to gsTSDADOS.
            ' Otherwise the statement only closes its column list.
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Step 1 resumes at NaoCria1, so the second table is still checked after the first one
            ' is created.
            StackT.Push(1)
            GoTo Cria_Tabela
        End If
NaoCria1:
        If Not fSeJaExisteTabela("SOLIC_ALTERACAO_SALARIO") Then
            lProc = "Criando SOLIC_ALTERACAO_SALARIO"
            lSQL = "CREATE " & mTableComplemento & " TABLE SOLIC_ALTERACAO_SALARIO ("
            lSQL = lSQL & "sasCodRequisitante " & fTpDado(4, 0, True, 0) ' 7598 
            lSQL = lSQL & "sasCodRequisitado " & fTpDado(4, 0, True, 0) ' 7598 
            lSQL = lSQL & "sasDataRequisicao " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasCodCargo " & fTpDado(10, 8, False, 0) ' 7598 
            lSQL = lSQL & "sasNroNivel " & fTpDado(3, 0, False, 0) ' 7598 
            lSQL = lSQL & "sasSalario " & fTpDado(7, 0, False, 0)
            lSQL = lSQL & "sasObservacao1 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao2 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao3 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasObservacao4 " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "sasDataAprovacao " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasCodAprovador " & fTpDado(4, 0, False, 0)
            lSQL = lSQL & "sasDataProgramada " & fTpDado(8, 0, False, 0)
            lSQL = lSQL & "sasSituacao " & fTpDado(3, 0, False, 0)
            lSQL = lSQL & "sasCodMotivo " & fTpDado(10, 2, False, 0)
            ' Each table carries its own constraint name, PK_WSALTSAL above and PK_SALTSAL here.
            lSQL = lSQL & "Constraint PK_SALTSAL "
            lSQL = lSQL & "Primary Key(sasCodRequisitante, sasCodRequisitado)"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Step 2 returns straight to SETA_VERSAO, ending the sequence.
            StackT.Push(2)
            GoTo Cria_Tabela
        End If
' Reached after the last step, or when nothing was needed. Progress is forced to 100 and the empty
' result marks success.
SETA_VERSAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack698 = ""
' Common exit for success, the tablespace refusal and a stopped error. It closes the progress
' window configured at the top.
Finaliza:
        oProg.CR_Termina()
        Exit Function
Trata_erro:
        ' The message combines the error number and description, the step label in lProc and the
        ' statement text, so the user sees which DDL failed.
        lErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProc & vbCrLf & lSQL
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Yes resumes after the failing statement. When Execute fails, this continues through
            ' the rest of Cria_Tabela and CriaMaisTabelas, so the stack is still popped and the
            ' next step runs.
            Resume Next
        End If
        fSvcPack698 = lErro
        ' No ends the update. The error text becomes the result, and Finaliza still closes the
        ' progress window.
        Resume Finaliza
Cria_Tabela:
        ' Shared body for each step: lSQL is handed to AtualizaPostgres first, and then
        ' mHdlADO.Execute runs it.
        AtualizaPostgres(lSQL)
        mHdlADO.Execute(lSQL)
        ' Only for mClasseBD 0, the table name is cut from a CREATE statement and passed to
        ' sSetPermiteStrNula. The name is the text between the end of the CREATE prefix and the
        ' first "(", trimmed.
        If mClasseBD = 0 Then
            lPosCreate = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosCreate Then
                lPosParentese = InStr(lSQL, "(")
                lNomeTabela = Trim(Mid(lSQL, lPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), lPosParentese - lPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If
CriaMaisTabelas:
        ' Only executed statements are counted. If WEB_SOLIC_ALTERACAO_SALARIO already existed,
        ' creating the second table shows 50, and SETA_VERSAO later lifts the bar to 100.
        lCntTabelas = lCntTabelas + 1
        ' lPosCreate is reused here only as a scratch receiver for the progress call.
        lPosCreate = oProg.CR_SetProgresso(lProc, lCntTabelas * siNroTabelas)
        VB6Methods.DoEvents6()
        ' An empty stack means Cria_Tabela was entered without a pushed step. Run-time error 3
        ' (Return without GoSub) is raised and handled by Trata_erro.
        If StackT.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped number selects the label after the step that pushed it. The Return below is
        ' reached only if a popped value has no Case, and none of the pushed values cause that.
        Select Case StackT.Pop
            Case 1
                GoTo NaoCria1
            Case 2
                GoTo SETA_VERSAO
        End Select
        Return fSvcPack698
    End Function
    ''' <summary>
    ''' Creates SAU_TUSS when absent, then changes or adds single columns in SAU_EXM_COMPL_QII and
    ''' EXAME_MEDICO_PESSOA. That makes four possible steps sharing Cria_Tabela.
    ''' </summary>
    Public Function fSvcPack699() As String
        Dim StackT As Stack(Of Integer) = New Stack(Of Integer)()
        On Error GoTo Trata_erro

        Dim lSQL As String = ""
        Dim lPosParentese As Short
        Dim lPosCreate As Short
        Dim lProc As String = ""
        Dim lNomeTabela As String = ""
        Dim lErro As String = ""
        Dim lCntTabelas As Short
        Dim siNroTabelas As Double
        Dim lAlt As String = ""
        Dim lInc As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        With oProg
            .CR_iAtivaGlobal = False 'Prog em janela separada, não ativar barra de progresso global
            .CR_iPermiteInterromper = False 'Não permite interromper o processo
            .CR_iTituloJanela = "Atualização 699" 'Título da janela
            .CR_iTituloProcesso = "Atualizando tabelas..." 'Titulo Processo
        End With
        ' Four possible statements give steps of 25, so executed statements show 25, 50, 75 and
        ' 100 in turn.
        siNroTabelas = 100 / 4
        lCntTabelas = 0
        oProg.CR_SetProgresso("Verificação", siNroTabelas - (siNroTabelas * 0))
        VB6Methods.DoEvents6()
        ' Same tablespace check as fSvcPack698, but on refusal this function closes the progress
        ' window itself and returns at once instead of going through Finaliza.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(lAlt, lInc, lAP, lFP)
        ' The key is the single column Codigo, the only one given True as the third fTpDado
        ' argument.
        If Not fSeJaExisteTabela("SAU_TUSS") Then
            lProc = "Criando SAU_TUSS"
            lSQL = "CREATE " & mTableComplemento & " TABLE SAU_TUSS ("
            lSQL = lSQL & "Codigo " & fTpDado(3, 0, True, 0) ' 8300 
            lSQL = lSQL & "CodTuss " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "DescTuss " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "RolAns " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "DescRolAns " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "Subgrupo " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "Grupo " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "Capitulo " & fTpDado(10, 250, False, 0)
            lSQL = lSQL & "Od " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Amb " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Hco " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Hso " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Pac " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Dut " & fTpDado(10, 10, False, 0)
            lSQL = lSQL & "Constraint PK_SAU_TUSS "
            lSQL = lSQL & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Step numbers must match the Case labels in CriaMaisTabelas. A new step needs both a
            ' Push and a Case that jumps to the label following it.
            StackT.Push(1)
            GoTo Cria_Tabela
        End If
NaoCria1:
        ' Runs only when the column already exists, so it changes its definition using the
        ' lAlt prefix rather than adding it.
        If fSeJaExisteColuna("SAU_EXM_COMPL_QII", "sq2CodMonitBiologica") Then
            lProc = "Alterando SAU_EXM_COMPL_QII"
            ' ALTER text is assembled as table name, lAlt, lAP, column definition, lFP. The fourth
            ' fTpDado argument is 2 for this change, against 4 for the single-column additions
            ' below.
            lSQL = "ALTER TABLE SAU_EXM_COMPL_QII" & lAlt & lAP
            lSQL = lSQL & "sq2CodMonitBiologica " & fTpDado(10, 10, False, 2) ' 7641
            lSQL = lSQL & lFP
            StackT.Push(2)
            GoTo Cria_Tabela
        End If
NaoCria2:
        ' The work sits in the Else branch: the column is added only when missing, using the
        ' lInc prefix.
        If fSeJaExisteColuna("SAU_EXM_COMPL_QII", "sq2TipoMonitBiologica") Then
        Else
            lProc = "Alterando SAU_EXM_COMPL_QII"
            lSQL = "ALTER TABLE SAU_EXM_COMPL_QII" & lInc & lAP
            lSQL = lSQL & "sq2TipoMonitBiologica " & fTpDado(3, 0, False, 4) ' 7641
            lSQL = lSQL & lFP
            ' Step 3 resumes at NaoCria3, so the EXAME_MEDICO_PESSOA check still runs after this
            ' addition.
            StackT.Push(3)
            GoTo Cria_Tabela
        End If
NaoCria3:
        ' Same empty-Then pattern: expESTipoProcRealizado is added only when missing, and step 4
        ' goes straight to SETA_VERSAO.
        If fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expESTipoProcRealizado") Then
        Else
            lProc = "Alterando EXAME_MEDICO_PESSOA"
            lSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & lInc & lAP
            lSQL = lSQL & "expESTipoProcRealizado " & fTpDado(3, 0, False, 4) ' FOI RETIRADO O 7642
            lSQL = lSQL & lFP
            StackT.Push(4)
            GoTo Cria_Tabela
        End If
' If SAU_TUSS existed and only the two additions ran, progress stops at 50 before this line sets
' it to 100.
SETA_VERSAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack699 = ""
Finaliza:
        oProg.CR_Termina()
        Exit Function
Trata_erro:
        lErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProc & vbCrLf & lSQL
        ' As in the other functions, Yes moves on to the next statement and No stores the text as
        ' the result.
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack699 = lErro
        Resume Finaliza
Cria_Tabela:
        AtualizaPostgres(lSQL)
        mHdlADO.Execute(lSQL)
        ' Example: with the CREATE prefix of length K at position 1 in "...TABLE SAU_TUSS (", the
        ' "(" sits at K + 11. Mid takes the 10 characters " SAU_TUSS " starting at K + 1, and Trim
        ' gives "SAU_TUSS". ALTER statements have no CREATE prefix, so InStr returns 0 and this
        ' block is skipped.
        If mClasseBD = 0 Then
            lPosCreate = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosCreate Then
                lPosParentese = InStr(lSQL, "(")
                lNomeTabela = Trim(Mid(lSQL, lPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), lPosParentese - lPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If
CriaMaisTabelas:
        lCntTabelas = lCntTabelas + 1
        lPosCreate = oProg.CR_SetProgresso(lProc, lCntTabelas * siNroTabelas)
        VB6Methods.DoEvents6()
        ' Guards against popping an empty stack. Raising error 3 routes control to Trata_erro.
        If StackT.Count = 0 Then
            Err.Raise(3)
        End If
        ' Case 4 is the last step and goes to SETA_VERSAO. The others resume at the next check.
        Select Case StackT.Pop
            Case 1
                GoTo NaoCria1
            Case 2
                GoTo NaoCria2
            Case 3
                GoTo NaoCria3
            Case 4
                GoTo SETA_VERSAO
        End Select
        Return fSvcPack699
    End Function
    ''' <summary>
    ''' Adds slrFrioTrabCamFria, slrFrioMovMerc, slrFrioTempMaxExp and slrFrioTempMinDesc to
    ''' SAU_LOT_CARGO_RISCO in one ALTER statement.
    ''' </summary>
    Public Function fSvcPack700() As String
        Dim StackT As Stack(Of Integer) = New Stack(Of Integer)()
        On Error GoTo Trata_erro

        Dim lSQL As String = ""
        Dim lPosParentese As Short
        Dim lPosCreate As Short
        Dim lProc As String = ""
        Dim lNomeTabela As String = ""
        Dim lErro As String = ""
        Dim lCntTabelas As Short
        Dim siNroTabelas As Double
        Dim lAlt As String = ""
        Dim lInc As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        With oProg
            .CR_iAtivaGlobal = False 'Prog em janela separada, não ativar barra de progresso global
            .CR_iPermiteInterromper = False 'Não permite interromper o processo
            .CR_iTituloJanela = "Atualização 700" 'Título da janela
            .CR_iTituloProcesso = "Atualizando tabelas..." 'Titulo Processo
        End With
        ' One possible statement means one step of 100, and the opening call already shows 100.
        siNroTabelas = 100
        lCntTabelas = 0
        oProg.CR_SetProgresso("Verificação", siNroTabelas - (siNroTabelas * 0))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(lAlt, lInc, lAP, lFP)
        ' Only slrFrioTrabCamFria is tested. Its absence alone decides whether the four-column
        ' statement runs.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrFrioTrabCamFria") Then
            lProc = "Alterando SAU_LOT_CARGO_RISCO"
            ' The four definitions sit between lAP and lFP. fTpDado gets 3 as the fourth argument
            ' for the first three columns and 4 for the last.
            lSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & lInc & lAP
            lSQL = lSQL & "slrFrioTrabCamFria " & fTpDado(3, 0, False, 3) ' 7722 
            lSQL = lSQL & "slrFrioMovMerc " & fTpDado(3, 0, False, 3) ' 7722 
            lSQL = lSQL & "slrFrioTempMaxExp " & fTpDado(7, 0, False, 3) ' 7722 
            lSQL = lSQL & "slrFrioTempMinDesc " & fTpDado(7, 0, False, 4) ' 7722 
            lSQL = lSQL & lFP
            StackT.Push(1)
            GoTo Cria_Tabela
        End If
' NaoCria1 and SETA_VERSAO mark the same spot, so returning from step 1 goes directly to the final
' progress update.
NaoCria1:
SETA_VERSAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack700 = ""
Finaliza:
        oProg.CR_Termina()
        Exit Function
Trata_erro:
        lErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProc & vbCrLf & lSQL
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Yes continues after the failed statement, and No makes the error text the result.
            Resume Next
        End If
        fSvcPack700 = lErro
        Resume Finaliza
Cria_Tabela:
        AtualizaPostgres(lSQL)
        mHdlADO.Execute(lSQL)
        ' The ALTER text has no CREATE prefix, so the table-name extraction never runs in this
        ' function.
        If mClasseBD = 0 Then
            lPosCreate = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosCreate Then
                lPosParentese = InStr(lSQL, "(")
                lNomeTabela = Trim(Mid(lSQL, lPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), lPosParentese - lPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If
CriaMaisTabelas:
        lCntTabelas = lCntTabelas + 1
        lPosCreate = oProg.CR_SetProgresso(lProc, lCntTabelas * siNroTabelas)
        VB6Methods.DoEvents6()
        ' An empty stack raises error 3 into Trata_erro instead of popping.
        If StackT.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case StackT.Pop
            Case 1
                GoTo NaoCria1
        End Select
        Return fSvcPack700
    End Function
    ''' <summary>
    ''' Changes the definition of hacESNrInscricaoRgCat in HIST_ACIDTRAB_DOENCA_OCUP when that
    ''' column is present. Nothing runs when it is absent.
    ''' </summary>
    Public Function fSvcPack702() As String
        Dim StackT As Stack(Of Integer) = New Stack(Of Integer)()
        On Error GoTo Trata_erro

        Dim lSQL As String = ""
        Dim lPosParentese As Short
        Dim lPosCreate As Short
        Dim lProc As String = ""
        Dim lNomeTabela As String = ""
        Dim lErro As String = ""
        Dim lCntTabelas As Short
        Dim siNroTabelas As Double
        Dim lAlt As String = ""
        Dim lInc As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        With oProg
            .CR_iAtivaGlobal = False 'Prog em janela separada, não ativar barra de progresso global
            .CR_iPermiteInterromper = False 'Não permite interromper o processo
            .CR_iTituloJanela = "Atualização 702" 'Título da janela
            .CR_iTituloProcesso = "Atualizando tabelas..." 'Titulo Processo
        End With
        ' A single step of 100, as in fSvcPack700.
        siNroTabelas = 100
        lCntTabelas = 0
        oProg.CR_SetProgresso("Verificação", siNroTabelas - (siNroTabelas * 0))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(lAlt, lInc, lAP, lFP)
        ' The test is positive, unlike the addition checks, because the lAlt form works on an
        ' existing column. The second fTpDado argument is 20.
        If fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacESNrInscricaoRgCat") Then
            lProc = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
            lSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & lAlt & lAP
            lSQL = lSQL & "hacESNrInscricaoRgCat " & fTpDado(10, 20, False, 2) ' 13047 
            lSQL = lSQL & lFP
            ' Step 1 resumes at NaoCria1, which coincides with SETA_VERSAO.
            StackT.Push(1)
            GoTo Cria_Tabela
        End If
NaoCria1:
SETA_VERSAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack702 = ""
Finaliza:
        oProg.CR_Termina()
        Exit Function
Trata_erro:
        lErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProc & vbCrLf & lSQL
        ' Yes continues with the next statement, and No returns the error text through Finaliza.
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack702 = lErro
        Resume Finaliza
Cria_Tabela:
        AtualizaPostgres(lSQL)
        ' A failed Execute here reaches Trata_erro with lProc and lSQL still describing this
        ' ALTER.
        mHdlADO.Execute(lSQL)
        If mClasseBD = 0 Then
            lPosCreate = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosCreate Then
                lPosParentese = InStr(lSQL, "(")
                lNomeTabela = Trim(Mid(lSQL, lPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), lPosParentese - lPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If
CriaMaisTabelas:
        lCntTabelas = lCntTabelas + 1
        lPosCreate = oProg.CR_SetProgresso(lProc, lCntTabelas * siNroTabelas)
        VB6Methods.DoEvents6()
        ' Only the single pushed step is expected, so a second pass through CriaMaisTabelas would
        ' find the stack empty.
        If StackT.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case StackT.Pop
            Case 1
                GoTo NaoCria1
        End Select
        Return fSvcPack702
    End Function

    ''' <summary>
    ''' Changes the movReserva column of MOVIMENTO, with the same single-step pattern as
    ''' fSvcPack702.
    ''' </summary>
    Public Function fSvcPack712() As String
        Dim StackT As Stack(Of Integer) = New Stack(Of Integer)()
        On Error GoTo Trata_erro

        Dim lSQL As String = ""
        Dim lPosParentese As Short
        Dim lPosCreate As Short
        Dim lProc As String = ""
        Dim lNomeTabela As String = ""
        Dim lErro As String = ""
        Dim lCntTabelas As Short
        Dim siNroTabelas As Double
        Dim lAlt As String = ""
        Dim lInc As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        With oProg
            .CR_iAtivaGlobal = False 'Prog em janela separada, não ativar barra de progresso global
            .CR_iPermiteInterromper = False 'Não permite interromper o processo
            .CR_iTituloJanela = "Atualização 712" 'Título da janela
            .CR_iTituloProcesso = "Atualizando tabelas..." 'Titulo Processo
        End With
        ' One step of 100, so the bar is full after the opening call.
        siNroTabelas = 100
        lCntTabelas = 0
        oProg.CR_SetProgresso("Verificação", siNroTabelas - (siNroTabelas * 0))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(lAlt, lInc, lAP, lFP)
        ' Runs only when the column exists, changing its definition with the lAlt prefix.
        If fSeJaExisteColuna("MOVIMENTO", "movReserva") Then
            lProc = "Alterando MOVIMENTO"
            lSQL = "ALTER TABLE MOVIMENTO" & lAlt & lAP
            lSQL = lSQL & "movReserva " & fTpDado(10, 100, False, 2) ' 13685 
            lSQL = lSQL & lFP
            ' Step 1 returns to NaoCria1, which shares its position with SETA_VERSAO.
            StackT.Push(1)
            GoTo Cria_Tabela
        End If
NaoCria1:
SETA_VERSAO:
        ' Progress is set to 100 and the result is emptied whether or not the ALTER ran.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack712 = ""
Finaliza:
        oProg.CR_Termina()
        Exit Function
Trata_erro:
        lErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProc & vbCrLf & lSQL
        ' Continuing skips the failed statement. Declining returns the error text.
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack712 = lErro
        Resume Finaliza
Cria_Tabela:
        AtualizaPostgres(lSQL)
        ' ALTER text has no CREATE prefix, so sSetPermiteStrNula is not called here.
        mHdlADO.Execute(lSQL)
        If mClasseBD = 0 Then
            lPosCreate = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosCreate Then
                lPosParentese = InStr(lSQL, "(")
                lNomeTabela = Trim(Mid(lSQL, lPosCreate + Len("CREATE " & mTableComplemento & " TABLE"), lPosParentese - lPosCreate - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If
CriaMaisTabelas:
        lCntTabelas = lCntTabelas + 1
        ' With siNroTabelas at 100, one executed statement reports 100.
        lPosCreate = oProg.CR_SetProgresso(lProc, lCntTabelas * siNroTabelas)
        VB6Methods.DoEvents6()
        If StackT.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pops step 1 and jumps back to NaoCria1. The Return below is reached only if a popped
        ' value has no matching Case.
        Select Case StackT.Pop
            Case 1
                GoTo NaoCria1
        End Select
        Return fSvcPack712
    End Function

End Module
