' Schema update steps 779 and 780 each add new columns to an existing table, and they run the
' ALTER command only when fSeJaExisteColuna reports the first new column absent. Each function
' sets up oProg and may wait on SPTablespace when mClasseBD is 1 and a tablespace global is empty.
' It then builds the command from the fragments that InicializaVariaveis fills and jumps to the
' shared Proximo block. Proximo hands the command to AtualizaPostgres, executes it on mHdlADO,
' advances progress and pops mPassos to choose where to jump back. An empty return string means
' success, and any other value is the error or abort message for the caller.
Imports CRLib80.CRRotinas
Imports ADODB
Imports VBLibrary.VB6Methods

Partial Module Pack2

    Public Function fSvcPack779() As String

        ' mPassos records which step jumped to Proximo so the shared block can return there; each
        ' step must Push its number before GoTo Proximo, and the Select Case in Proximo needs a
        ' matching Case.
        Dim mPassos As New Stack(Of Integer)
        ' ========================================================================
        On Error GoTo fAtualizaTabela_Erro
        ' ========================================================================
        Dim mComando As String = ""
        Dim mInTable, mIdx As Short
        Dim mTable As String = ""
        Dim mProcesso As String = ""
        Dim mConfirmacao As String = ""
        Dim mProgPercent As Double
        Dim mProgCount As Short
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        'Inicializa os comandos que serão executados
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 779"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With mProgPercent at 100 and one step, progress reads 100 at Verificação and again 100
        ' (1 * 100) after the step runs.
        mProgPercent = 100
        mProgCount = 0
        oProg.CR_SetProgresso("Verificação", mProgPercent * 1)
        DoEvents6()

        ' The prompt runs only when mClasseBD is 1 and either tablespace global is empty; if
        ' gfTSStatus is False afterwards, the function ends with a message before any command is
        ' built.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack779 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' InicializaVariaveis must run before any command is assembled, because the steps splice
        ' mInc, mAP and mFP around the column definitions.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Checking for the column first makes the step repeatable: once sahDataRetorno exists,
        ' control falls straight through to fAtualizaTabela_OK and nothing is executed.
        If fSeJaExisteColuna("WEB_SOLIC_ALTERACAO_HORARIO", "sahDataRetorno") = False Then

            mProcesso = "Alterando WEB_SOLIC_ALTERACAO_HORARIO"

            mComando = "ALTER TABLE WEB_SOLIC_ALTERACAO_HORARIO" & mInc & mAP
            mComando = mComando & "sahDataRetorno " & fTpDado(8, 0, 0, 4)
            mComando = mComando & mFP

            mPassos.Push(1)
            GoTo Proximo
        End If
' Reached either by falling through when no step ran or by the Case 1 jump from Proximo.
fAtualizaTabela_OK:
        fSvcPack779 = ""
fAtualizaTabela_FIM:
        'Finaliza o objeto que exibe o progresso da execução
        oProg.CR_Termina()
        Exit Function

fAtualizaTabela_Erro:
        mConfirmacao = "(" & Err.Number & ")-" & Err.Description
        mConfirmacao = mConfirmacao & vbCrLf & "Processo: " & mProcesso & vbCrLf & mComando

        ' Yes resumes at the statement after the one that failed, so after a failed Execute the
        ' flow still reaches the progress update and the mPassos pop; No returns the message and
        ' still closes oProg.
        If MsgBox6(mConfirmacao & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack779 = mConfirmacao
        Resume fAtualizaTabela_FIM

Proximo:
        AtualizaPostgres(mComando)

        mHdlADO.Execute(mComando)
        If mClasseBD = 0 Then
            ' Only when mClasseBD is 0 is a CREATE TABLE command's table name cut out for
            ' sSetPermiteStrNula; ALTER commands make InStr return 0. Example: if the marker
            ' starts at 1, is 20 characters long and "(" is at 26, Mid takes positions 21 to 25
            ' and Trim yields the name.
            mInTable = InStr(mComando, "CREATE " & mTableComplemento & " TABLE")
            If mInTable Then
                mIdx = InStr(mComando, "(")
                mTable = Trim(Mid(mComando, mInTable + Len("CREATE " & mTableComplemento & " TABLE"), mIdx - mInTable - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTable)
            End If
        End If

        mProgCount = mProgCount + 1
        mInTable = oProg.CR_SetProgresso(mProcesso, mProgCount * mProgPercent)
        DoEvents6()

        ' An empty stack means Proximo was entered with no step pushed; Err.Raise(3) sends that
        ' case to fAtualizaTabela_Erro like any other failure.
        If mPassos.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop returns the step number that was just pushed; Case 1 finishes through
        ' fAtualizaTabela_OK.
        Select Case mPassos.Pop()
            Case 1
                GoTo fAtualizaTabela_OK
        End Select
    End Function

    Public Function fSvcPack780() As String

        Dim mPassos As New Stack(Of Integer)
        ' ========================================================================
        On Error GoTo fAtualizaTabela_Erro
        ' ========================================================================
        Dim mComando As String = ""
        Dim mInTable, mIdx As Short
        Dim mTable As String = ""
        Dim mProcesso As String = ""
        Dim mConfirmacao As String = ""
        Dim mProgPercent As Double
        Dim mProgCount As Short
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        'Inicializa os comandos que serão executados
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 780"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mProgPercent = 100
        mProgCount = 0
        oProg.CR_SetProgresso("Verificação", mProgPercent * 1)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack780 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Both columns go into a single ALTER, gated on pffESTpRegTrabCedente alone.
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESTpRegTrabCedente") = False Then

            mProcesso = "Alterando PESSOA_FIS_FUNC"

            mComando = "ALTER TABLE PESSOA_FIS_FUNC" & mInc & mAP
            mComando = mComando & "pffESTpRegTrabCedente " & fTpDado(3, 0, 0, 3)
            mComando = mComando & "pffESTpRegPrevCedente " & fTpDado(3, 0, 0, 4)
            mComando = mComando & mFP

            mPassos.Push(1)
            GoTo Proximo
        End If
fAtualizaTabela_OK:
        fSvcPack780 = ""
fAtualizaTabela_FIM:
        'Finaliza o objeto que exibe o progresso da execução
        oProg.CR_Termina()
        Exit Function

fAtualizaTabela_Erro:
        mConfirmacao = "(" & Err.Number & ")-" & Err.Description
        mConfirmacao = mConfirmacao & vbCrLf & "Processo: " & mProcesso & vbCrLf & mComando

        If MsgBox6(mConfirmacao & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' The same continue-or-abort choice as in fSvcPack779: Yes resumes after the failing
            ' statement.
            Resume Next
        End If
        fSvcPack780 = mConfirmacao
        Resume fAtualizaTabela_FIM

Proximo:
        AtualizaPostgres(mComando)

        mHdlADO.Execute(mComando)
        If mClasseBD = 0 Then
            mInTable = InStr(mComando, "CREATE " & mTableComplemento & " TABLE")
            If mInTable Then
                mIdx = InStr(mComando, "(")
                mTable = Trim(Mid(mComando, mInTable + Len("CREATE " & mTableComplemento & " TABLE"), mIdx - mInTable - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTable)
            End If
        End If

        mProgCount = mProgCount + 1
        mInTable = oProg.CR_SetProgresso(mProcesso, mProgCount * mProgPercent)
        DoEvents6()

        ' The same guard as in fSvcPack779: entering Proximo without a pushed step becomes error 3
        ' in the handler.
        If mPassos.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case mPassos.Pop()
            Case 1
                GoTo fAtualizaTabela_OK
        End Select
    End Function

End Module
