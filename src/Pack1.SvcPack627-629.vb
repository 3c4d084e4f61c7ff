' Applies three database schema updates, each a function that returns an empty string on success
' or an error text for the caller. Each function checks for its tables with fSeJaExisteTabela,
' builds a statement in sSQL, pushes a return number on pilhaRetorno and jumps to its own JUMP
' label. JUMP runs the SQL through AtualizaPostgres and mHdlADO, advances the oProg progress bar,
' and pops the number to resume where the step left off. When mClasseBD is 1, both tablespace
' names must be known before any statement is built, so missing ones are requested first. Errors
' go to Err_, where the user either continues with the next statement or stops, and the message
' becomes the result.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Creates the address tables CAD_END_BAIRRO, CAD_END_LOCALIDADE and CAD_END_LOGRADOURO where
    ''' missing. The CEP index is built only in the run that creates CAD_END_LOGRADOURO, so an
    ''' existing table without that index is left as it is.
    ''' </summary>
    Public Function fSvcPack627() As String
        'ATE 626
        Dim pilhaRetorno As New Stack(Of Integer)
        ' The handler is armed before anything else, so a failure in the tablespace prompt also
        ' lands in Err_, with sTab naming the step.
        On Error GoTo Err_

        Dim sSQL As String = ""
        Dim sMsg As String = ""
        Dim sTabela As String = ""
        Dim i As Short
        Dim nRegra As Double
        Dim iPos As Short
        Dim iParenteses As Short
        Dim sInc As String = ""
        Dim sTab As String = ""
        Dim sAlt As String = ""

        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização " & "627"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' nRegra is the progress share per executed statement. 100 / 30 is about 3.33, so after
        ' the four possible statements the bar stands near 13.3, and then it jumps to 100 at the
        ' end.
        nRegra = 100 / 30
        i = 0
        oProg.CR_SetProgresso("Verificação", nRegra * 1)
        VB6Methods.DoEvents6()

        ' Only for mClasseBD 1, and only when either tablespace name is blank, the modal
        ' SPTablespace form is shown. If gfTSStatus is false afterwards, the update ends with an
        ' error text before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack627 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'BUG 44252
        If (Not fSeJaExisteTabela("CAD_END_BAIRRO")) Then
            sTab = "Criando CAD_END_BAIRRO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CAD_END_BAIRRO "
            sSQL = sSQL & "("
            ' Column definitions are appended with no comma between them, so the separator before
            ' the next column or the CONSTRAINT clause has to come from the text fTpDado returns.
            ' In this file the third argument is True exactly for the primary key columns.
            sSQL = sSQL & "BAI_NU " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "UFE_SG " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "LOC_NU " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "BAI_NO " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "BAI_NO_ABREV " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_CADBAIRRO "
            sSQL = sSQL & "PRIMARY KEY(BAI_NU) "
            ' For mClasseBD 1 the key index and the table go into the tablespaces gathered above.
            ' The list is closed only after USING INDEX TABLESPACE, giving "PRIMARY KEY(BAI_NU)
            ' USING INDEX TABLESPACE x) TABLESPACE y"; other classes just close the list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Pushing 1 makes JUMP come back to Retorno1 after executing, so the next table check
            ' runs whether or not this one was created.
            pilhaRetorno.Push(1)
            GoTo JUMP
        End If
Retorno1:

        'BUG 44252
        If (Not fSeJaExisteTabela("CAD_END_LOCALIDADE")) Then
            sTab = "Criando CAD_END_LOCALIDADE"
            sSQL = "CREATE " & mTableComplemento & " TABLE CAD_END_LOCALIDADE "
            sSQL = sSQL & "("
            sSQL = sSQL & "LOC_NU " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "UFE_SG " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "LOC_NO " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "CEP " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "LOC_IN_SIT " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "LOC_IN_TIPO_LOC " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "LOC_NU_SUB " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "LOC_NO_ABREV " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "MUN_NU " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_CADLOCALIDADE "
            sSQL = sSQL & "PRIMARY KEY(LOC_NU) "
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(2)
            GoTo JUMP
        End If
Retorno2:

        'BUG 44252
        If (Not fSeJaExisteTabela("CAD_END_LOGRADOURO")) Then
            sTab = "Criando CAD_END_LOGRADOURO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CAD_END_LOGRADOURO "
            sSQL = sSQL & "("
            sSQL = sSQL & "LOG_NU " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "UFE_SG " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "LOC_NU " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "BAI_NU_INI " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "BAI_NU_FIM " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "LOG_NO " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "LOG_COMPLEMENTO " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "CEP " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "TLO_TX " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "LOG_STA_TLO " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "LOG_NO_ABREV " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_LOGRADOURO "
            sSQL = sSQL & "PRIMARY KEY(LOG_NU) "
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(3)
            GoTo JUMP
' This label sits inside the If block, so it is reached only by JUMP popping 3 right after
' CAD_END_LOGRADOURO was created.
Retorno3:

            'Criando um Indice
            sSQL = "CREATE INDEX "
            ' sTab is not changed for the index, so a failure here is reported, and progress is
            ' shown, under the CAD_END_LOGRADOURO label.
            sSQL = sSQL & "PK_CEP"
            sSQL = sSQL & " ON CAD_END_LOGRADOURO(CEP)"
            If mClasseBD = 1 Then
                ' The index is placed in gsTSINDEX only for mClasseBD 1; other classes get a plain
                ' CREATE INDEX.
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            pilhaRetorno.Push(4)
            GoTo JUMP

        End If
Retorno4:

        ' Control gets here after all checks, including after errors the user chose to continue
        ' past, and then the result is set to an empty string.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack627 = ""
sair:
        oProg.CR_Termina()

        Exit Function

Err_:
        ' The message holds the error number, its text, the step label in sTab and the SQL last
        ' built. For a failure before a new statement was built, that is the previous statement.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTab & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next goes on with the statement after the failing one. When Execute failed,
            ' that is the rest of JUMP, so the count, the progress and the pop still run and the
            ' update moves to the next step.
            Resume Next
        End If
        fSvcPack627 = sMsg

        ' On No, the message stays as the result and Resume sair closes the progress window before
        ' leaving.
        Resume sair

JUMP:

        ' The same text goes to AtualizaPostgres and then to mHdlADO.Execute. If the first call
        ' fails and the user continues, Resume Next still runs Execute.
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        ' Only for mClasseBD 0, and only for CREATE TABLE statements, the new table is passed to
        ' sSetPermiteStrNula. The name is cut from just after the TABLE keyword up to the first "(" in
        ' sSQL.
        If (mClasseBD = 0) Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iParenteses = InStr(sSQL, "(")
                ' Let K be "CREATE " & mTableComplemento & " TABLE", found at iPos. Mid starts
                ' just after K and takes iParenteses - iPos - Len(K) characters, which stops
                ' before the first "(", so " CAD_END_BAIRRO " trims to CAD_END_BAIRRO. CREATE
                ' INDEX text has no K, so iPos is 0 and nothing is passed.
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iParenteses - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' i counts executed statements and progress is i * nRegra. The first statement shows 3.33
        ' again, and the second shows 6.67, under the current sTab label.
        i = i + 1
        iPos = oProg.CR_SetProgresso(sTab, i * nRegra)
        VB6Methods.DoEvents6()

        ' An empty stack means JUMP was reached without a push. Err.Raise(3) then sends control to
        ' Err_ instead of popping.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
        End Select

    End Function

    ''' <summary>
    ''' Runs fSvcPack608 first. It then creates the three BRASIL_RISK tables where missing, seeds
    ''' the return-type table once, and rewrites this update's row in SIS_CONTROLE_SERVICO.
    ''' </summary>
    Public Function fSvcPack628() As String
        'ate 627
        Dim pilhaRetorno As New Stack(Of Integer)
        On Error GoTo Err_

        Dim sSQL As String = ""
        Dim iPos As Short
        Dim iParenteses As Short
        Dim sTabela As String = ""
        Dim sMsg As String = ""

        Dim sInc As String = ""
        Dim sTab As String = ""
        Dim sAlt As String = ""

        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim i As Short
        Dim nRegra As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização " & "628"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' nRegra is 100 / 6, one share for each of the six statements this update can run.
        nRegra = 100 / 6
        i = 0
        oProg.CR_SetProgresso("Verificação", nRegra * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack628 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Any non-blank result from fSvcPack608 is returned as this update's result, and none of
        ' the steps below runs.
        sMsg = fSvcPack608()
        If Trim(sMsg) <> "" Then
            fSvcPack628 = sMsg
            GoTo fSair
        End If

        'CORE-5736 - Alterar Serviço para Geração Risk de Empregados
        If (Not fSeJaExisteTabela("BRASIL_RISK_GERACAO")) Then
            sTab = "Criando BRASIL_RISK_GERACAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE BRASIL_RISK_GERACAO "
            sSQL = sSQL & "("
            ' The key is composite, so a CPF value may repeat under different CodPessoa values,
            ' and the same goes for the history table below.
            sSQL = sSQL & "CPFNumeroDigito " & fTpDado(10, 15, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CONSTRAINT PK_BRA_RISK_GER "
            sSQL = sSQL & "PRIMARY KEY(CPFNumeroDigito, CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(1)
            GoTo JUMP
        End If
Retorno1:

        'CORE-5736 - Alterar Serviço para Geração Risk de Empregados
        If (Not fSeJaExisteTabela("BRASIL_RISK_HISTORICO")) Then
            sTab = "Criando BRASIL_RISK_HISTORICO"
            sSQL = "CREATE " & mTableComplemento & " TABLE BRASIL_RISK_HISTORICO "
            sSQL = sSQL & "("
            sSQL = sSQL & "CPFNumeroDigito " & fTpDado(10, 15, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodEmpresaLotacao " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodEmpresaCargo " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodCargo " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Funcao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Perfil " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodTipoRetorno " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_BRA_RISK_HIS "
            sSQL = sSQL & "PRIMARY KEY(CPFNumeroDigito, CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(2)
            GoTo JUMP
        End If
Retorno2:

        'CORE-5736 - Alterar Serviço para Geração Risk de Empregados
        If (Not fSeJaExisteTabela("BRASIL_RISK_TIPO_RETORNO")) Then
            sTab = "Criando BRASIL_RISK_TIPO_RETORNO"
            sSQL = "CREATE " & mTableComplemento & " TABLE BRASIL_RISK_TIPO_RETORNO "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodTipoRetorno " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DenTipoRetorno " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Apto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_BRA_RISK_TR "
            sSQL = sSQL & "PRIMARY KEY(CodTipoRetorno)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(3)
            GoTo JUMP
        Else : GoTo s0
        End If
' Reached only through JUMP after BRASIL_RISK_TIPO_RETORNO was created; when it already existed,
' the Else jumps to s0. So the row (0,'Sem Retorno',0) is inserted once, and a rerun does not hit
' a duplicate key 0.
Retorno3:

        'CORE-5736 - Alterar Serviço para Geração Risk de Empregados
        sSQL = "INSERT INTO BRASIL_RISK_TIPO_RETORNO VALUES (0,'Sem Retorno',0)"
        ' Pushing 4 makes JUMP continue at s0 rather than at a Retorno label, so both paths meet
        ' at the control-row steps.
        pilhaRetorno.Push(4)
        GoTo JUMP
s0:
        ' Deleting the row for Versao '7770' and service 628 before inserting it keeps one such
        ' row, and a rerun replaces its date instead of adding another row.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 628"
        pilhaRetorno.Push(5)
        GoTo JUMP
Retorno5:

        'CORE-5736 - Alterar Serviço para Geração Risk de Empregados
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",628"
        ' Today's date, formatted dd/mm/yyyy, is passed with mClasseBD to oLib.CR_fFormatDataEdit,
        ' and its result is written into the statement as the third value.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        ' sTab still holds the label of the last CREATE, or is blank if none ran, so the delete
        ' and insert are shown and reported under that label.
        pilhaRetorno.Push(6)
        GoTo JUMP
Retorno6:

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack628 = ""
fSair:
        oProg.CR_Termina()

        Exit Function

Err_:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTab & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack628 = sMsg

        Resume fSair

JUMP:

        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        ' INSERT and DELETE text never contains the CREATE ... TABLE key, so only the three table
        ' creations reach sSetPermiteStrNula.
        If (mClasseBD = 0) Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iParenteses = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iParenteses - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        i = i + 1
        iPos = oProg.CR_SetProgresso(sTab, i * nRegra)
        VB6Methods.DoEvents6()

        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Push numbers 1 to 6 map to these labels, and 4 resumes at s0. The six possible
        ' statements match the six shares in nRegra.
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo s0
            Case 5
                GoTo Retorno5
            Case 6
                GoTo Retorno6
        End Select

    End Function

    ''' <summary>
    ''' Creates SINDICATO_DIAS_EXCL_FCOLET, keyed on sdeCodSindicato and sdeDiaExcluido together,
    ''' when it is missing. Otherwise it only sets progress to 100 and returns an empty string.
    ''' </summary>
    Public Function fSvcPack629() As String
        'ATE 628
        Dim pilhaRetorno As New Stack(Of Integer)
        On Error GoTo Err_

        Dim sSQL As String = ""
        Dim sMsg As String = ""
        Dim sTabela As String = ""
        Dim i As Short
        Dim nRegra As Double
        Dim iPos As Short
        Dim iParenteses As Short
        Dim sInc As String = ""
        Dim sTab As String = ""
        Dim sAlt As String = ""

        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização " & "629"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With at most one statement, progress shows 3.33 at the check, stays at 1 * 3.33 after
        ' the CREATE, and then goes to 100.
        nRegra = 100 / 30
        i = 0
        oProg.CR_SetProgresso("Verificação", nRegra * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack629 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If (Not fSeJaExisteTabela("SINDICATO_DIAS_EXCL_FCOLET")) Then
            sTab = "Criando SINDICATO_DIAS_EXCL_FCOLET"
            sSQL = "CREATE " & mTableComplemento & " TABLE SINDICATO_DIAS_EXCL_FCOLET "
            sSQL = sSQL & "("
            sSQL = sSQL & "sdeCodSindicato " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "sdeDiaExcluido " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "CONSTRAINT PK_SINDDEXCLFCO "
            sSQL = sSQL & "PRIMARY KEY(sdeCodSindicato, sdeDiaExcluido) "
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            pilhaRetorno.Push(1)
            GoTo JUMP

        End If
Retorno1:

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack629 = ""
sair:
        oProg.CR_Termina()

        Exit Function

Err_:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTab & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack629 = sMsg

        Resume sair

JUMP:

        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        If (mClasseBD = 0) Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iParenteses = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iParenteses - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        i = i + 1
        iPos = oProg.CR_SetProgresso(sTab, i * nRegra)
        VB6Methods.DoEvents6()

        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Only 1 is pushed in this function, so a single test takes the place of the Select Case
        ' used by the other two.
        If pilhaRetorno.Pop() = 1 Then
            GoTo Retorno1
        End If

    End Function

End Module
