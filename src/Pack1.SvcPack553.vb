' Applies database update 553 by adding an identifier column to seven profile tables, skipping any
' table that already has it. A step that needs work builds an ALTER TABLE statement, pushes its
' step number on a stack and jumps to a shared block. That block runs the statement, advances the
' progress window and pops the number to choose where to resume. A step whose column already
' exists falls through to the next label without touching the stack. The result is empty on
' success, or a message when tablespaces are missing or the user stops after an error.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    Public Function fSvcPack553() As String
        ' At most one step number is held at a time, and the shared execution block pops it to
        ' find the label to return to.
        Dim oStack As New Stack(Of Int32) ' usado para desvio de sources
        On Error GoTo Erro_proc
        Dim SQL As String
        Dim mPs1 As Short
        Dim mPs2 As Short

        Dim mUltFunc As String
        Dim mTable As String
        Dim mMsg_Erro As String
        Dim IQtd_Nao As Short
        Dim IncTot As Double

        Dim mAlt As String
        Dim mInc As String
        Dim mAP As String
        Dim mFP As String

        SQL$ = ""
        mTable$ = ""

        'iniciar as variaveis
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 553"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mUltFunc$ = ""
        mMsg_Erro$ = ""
        ' Each of the seven steps is worth 100/7, about 14.29 percent of the bar.
        IncTot# = 100 / 7
        IQtd_Nao = 0
        oProg.CR_SetProgresso("Verificação", IncTot# * 1)
        DoEvents6()

        'visão Protheus
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' This is reached only for database class 1 when either tablespace name is blank, and
            ' the modal dialog must supply both before any ALTER runs.
            mUltFunc$ = "Solicitação Tablespaces"
            'Protheus
            SPTablespace.Show(1, Nothing)

            'processa só estes 2 para os demais o windev cuida disso
            If gfTSStatus = False Then
                ' Returning here leaves every table untouched and closes the progress window.
                fSvcPack553 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'inicializa
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_CAT", "spcIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_CAT"

            ' mInc, mAP and mFP come from InicializaVariaveis and wrap the column definition,
            ' whose type comes from fTpDado.
            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_CAT" & mInc & mAP
            SQL$ = SQL$ & "spcIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            ' After this statement runs, step 1 resumes at Atualiza_553_2.
            oStack.Push(1)
            GoTo Proxima_Operacao
        End If

Atualiza_553_2:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_CARGOS", "sfpIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_CARGOS"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_CARGOS" & mInc & mAP
            SQL$ = SQL$ & "sfpIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            oStack.Push(2)
            GoTo Proxima_Operacao
        End If

Atualiza_553_3:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_DESCR", "sdpIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_DESCR"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_DESCR" & mInc & mAP
            SQL$ = SQL$ & "sdpIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            oStack.Push(3)
            GoTo Proxima_Operacao
        End If

Atualiza_553_4:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_LOTAC", "spgIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_LOTAC"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_LOTAC" & mInc & mAP
            SQL$ = SQL$ & "spgIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            oStack.Push(4)
            GoTo Proxima_Operacao
        End If

Atualiza_553_5:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_EXPOS", "speIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_EXPOS"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_EXPOS" & mInc & mAP
            SQL$ = SQL$ & "speIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            oStack.Push(5)
            GoTo Proxima_Operacao
        End If

Atualiza_553_6:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF_EXAMES", "spxIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF_EXAMES"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF_EXAMES" & mInc & mAP
            SQL$ = SQL$ & "spxIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            oStack.Push(6)
            GoTo Proxima_Operacao
        End If

Atualiza_553_7:

        'Mais CR
        If Not fSeJaExisteColuna("SAU_PERFIL_PROF", "sppIdGer") Then
            mUltFunc$ = "Alterando SAU_PERFIL_PROF"

            SQL$ = "ALTER TABLE SAU_PERFIL_PROF" & mInc & mAP
            SQL$ = SQL$ & "sppIdGer " & _
                                fTpDado(3, 0, False, 2)
            SQL$ = SQL$ & mFP
            ' Step 7 falls straight into Proxima_Operacao, and popping 7 later sends control to
            ' Versao.
            oStack.Push(7)
        Else
            GoTo Versao
        End If

Proxima_Operacao:
        ' Jumps past the exit and error blocks to the shared execution code below them.
        GoTo Prox_Operacao2

Versao:
        'fator de progresso
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result tells the caller the update succeeded.
        fSvcPack553 = ""

Prox_Operacao:
        oProg.CR_Termina()
        Exit Function

Erro_proc:
        ' The message holds the error number and description, the current step and the statement
        ' being run.
        mMsg_Erro$ = "(" & Err().Number & ")-" & Err().Description & vbNewLine
        mMsg_Erro$ = mMsg_Erro$ & "Processo: " & mUltFunc$ & vbNewLine
        mMsg_Erro$ = mMsg_Erro$ & SQL$

        'pergunta se continua
        If MsgBox6(mMsg_Erro$ & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' On Yes, execution carries on after the failing statement.
            Resume Next
        End If
        ' On No, the message becomes the result and Prox_Operacao closes the progress window.
        fSvcPack553 = mMsg_Erro$
        Resume Prox_Operacao

Prox_Operacao2:
        ' The statement goes to AtualizaPostgres and then runs through mHdlADO.
        Call AtualizaPostgres(SQL$)
        mHdlADO.Execute(SQL$)

        'psm117
        If mClasseBD = 0 Then
            ' For database class 0, a CREATE TABLE statement has its table name cut out between
            ' the keyword and the first "(" and passed to sSetPermiteStrNula.
            mPs1 = InStr(SQL$, "CREATE " & mTableComplemento & " TABLE")
            If mPs1 Then
                mPs2 = InStr(SQL$, "(")
                mTable$ = Trim(Mid$(SQL$, mPs1 + Len("CREATE " & mTableComplemento & " TABLE"), mPs2 - mPs1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mTable$)
            End If
        End If
        ' IQtd_Nao counts executed statements, not steps, so skipped steps do not move the bar.
        ' For example, after three ALTERs the bar is at 3 × 14.29 ≈ 42.86.
        IQtd_Nao = IQtd_Nao + 1
        mPs1 = oProg.CR_SetProgresso(mUltFunc$, IQtd_Nao * IncTot#)
        DoEvents6()

        If oStack.Count = 0 Then
            ' If the stack is empty, error 3 is raised and handled by Erro_proc.
            Err.Raise(3)
        End If

        ' A popped n jumps to the label of step n+1, and 7 jumps to Versao.
        Select Case oStack.Pop
            Case 1
                GoTo Atualiza_553_2
            Case 2
                GoTo Atualiza_553_3
            Case 3
                GoTo Atualiza_553_4
            Case 4
                GoTo Atualiza_553_5
            Case 5
                GoTo Atualiza_553_6
            Case 6
                GoTo Atualiza_553_7
            Case 7
                GoTo Versao
        End Select

        Return fSvcPack553

    End Function

End Module
