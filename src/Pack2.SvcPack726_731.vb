' Runs two database update steps that insert fixed rows into TIPO_AFASTAMENTO and, in the first
' step, SITUACAO, while driving the oProg progress window. Each function builds one INSERT at a
' time, pushes a step number onto a local stack and jumps to a shared ExecutaSQL label. That label
' runs the statement, advances the progress bar, pops the number and jumps back to the matching
' Retorno label, or to Fim after the last step. Errors go to ErrorHandler, which lets the user
' skip the failing step or stop. An empty return value means the step finished.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    Function fSvcPack726() As String
        '-------------------------------------------------------------------------------
        Dim objPilha As New Stack(Of Integer)
        ' This is set before any work, so failures in the tablespace dialog, the inserts or the
        ' progress calls all reach ErrorHandler.
        On Error GoTo ErrorHandler
        Dim ssql As String = "", spos As Short, tpos As Short
        Dim sTableName As String = "", sAP As String = ""
        Dim sFP As String = ""
        Dim sProcesso As String = "", sMsg As String = ""
        Dim iProx As Short
        Dim nPercent As Double
        Dim sTablesToCreate As String
        Dim sqlTableToCreate(0) As String
        Dim sqlTableDescto(0) As String
        Dim bolProsseguir As Boolean = False
        Dim sqlConstraintIDX(0) As String
        Dim sqlConstraintPK(0) As String
        Dim sqlConstraintFK(0) As String
        Dim sqlConstraintCK(0) As String
        Dim sqlIndexCreat(0) As String
        Dim sqlViewCreat(0) As String
        Dim sAlt As String = ""
        Dim sMensagem As String = ""
        Dim sInc As String = ""


        With oProg

            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 726"
            .CR_iTituloProcesso = "Atualizando tabelas..."

        End With
        ' There are four statements, so each executed one adds 25. The initial "Verificação" call
        ' already shows 25, and after the fourth insert iProx * nPercent = 4 * 25 = 100.
        nPercent = 100 / 4

        iProx = 0
        oProg.CR_SetProgresso("Verificação", 1 * nPercent)
        DoEvents6()
        ' When mClasseBD is 1 and either tablespace global is empty, SPTablespace is shown with
        ' Show(1). If gfTSStatus stays False, the progress window is closed and a non-empty
        ' message is returned without running any insert.
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        '------------------------------------------------------------------------------------------------------
        ssql = "INSERT INTO TIPO_AFASTAMENTO("
        ssql = ssql & "tafTipoAfastamento,"
        ssql = ssql & "tafDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'13',"
        ssql = ssql & "'Licença Paternidade Legal - 5 dias')"
        ' Pushing 1 makes ExecutaSQL return to Retorno1, which builds the next insert.
        objPilha.Push(1)
        GoTo ExecutaSQL
Retorno1:
        ssql = "INSERT INTO TIPO_AFASTAMENTO("
        ssql = ssql & "tafTipoAfastamento,"
        ssql = ssql & "tafDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'23',"
        ssql = ssql & "'Licença Paternidade Estendida')"
        objPilha.Push(2)
        GoTo ExecutaSQL
Retorno2:
        ssql = "INSERT INTO SITUACAO("
        ssql = ssql & "cadCodDetAssunto,"
        ssql = ssql & "cadDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'16',"
        ssql = ssql & "'Licença Paternidade Legal -5 dias')"
        objPilha.Push(3)
        GoTo ExecutaSQL
Retorno3:
        '''OS 30151
        ssql = "INSERT INTO SITUACAO("
        ssql = ssql & "cadCodDetAssunto,"
        ssql = ssql & "cadDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'26',"
        ssql = ssql & "'Licença Paternidade Estendida')"
        ' This is the last step, so its number 4 maps to Fim in the Select Case and ends the
        ' sequence.
        objPilha.Push(4)
        GoTo ExecutaSQL
Fim:
        ' The empty string is the success result; ErrorHandler sets a non-empty message instead.
        fSvcPack726 = ""
' Both the normal path through Fim and the error path that stops with Resume Sair close the
' progress window here.
Sair:
        oProg.CR_Termina()
        Exit Function
ErrorHandler:

        ' The message joins the error number and description, the current sProcesso text and the
        ' SQL being run, so the dialog shows exactly which statement failed.
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & ssql

        ' Yes resumes at the statement after the one that failed. For a failed Execute, this means
        ' the insert is skipped while the progress update and the stack pop still run. No stores
        ' the message as the result and leaves through Sair.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack726 = sMsg
        Resume Sair
ExecutaSQL:
        AtualizaPostgres(ssql)
        mHdlADO.Execute(ssql)
        ' This only applies when mClasseBD is 0 and the statement contains "CREATE " &
        ' mTableComplemento & " TABLE". Mid starts right after that phrase and takes the text up
        ' to the first "(", so " FOO (" yields FOO after Trim. That name is handed to
        ' sSetPermiteStrNula. The INSERT statements here contain no such phrase, so spos stays 0.
        If mClasseBD = 0 Then
            spos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
            If (spos) Then
                tpos = InStr(ssql, "(")
                sTableName = Trim(Mid(ssql, spos + Len("CREATE " & mTableComplemento & " TABLE"), tpos - spos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTableName)
            End If
        End If

        iProx = iProx + 1
        ' The progress value grows by nPercent (100 / 4) per statement, so it stays within 100. spos
        ' only receives the return value here.
        spos = (oProg.CR_SetProgresso(sProcesso, iProx * nPercent))
        DoEvents6()

        ' An empty stack means ExecutaSQL was reached with no pushed return point. Raising error 3
        ' sends control to ErrorHandler rather than popping an empty stack.
        If objPilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case objPilha.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Fim
        End Select
    End Function
    ''' <summary>
    ''' This follows the same stack-and-label pattern as fSvcPack726, but with only the two
    ''' TIPO_AFASTAMENTO inserts, and Case 2 leads to Fim.
    ''' </summary>
    Function fSvcPack731() As String
        '-------------------------------------------------------------------------------
        Dim objPilha As New Stack(Of Integer)
        On Error GoTo ErrorHandler
        Dim ssql As String = "", spos As Short, tpos As Short
        Dim sTableName As String = "", sAP As String = ""
        Dim sFP As String = ""
        Dim sProcesso As String = "", sMsg As String = ""
        Dim iProx As Short
        Dim nPercent As Double
        Dim sTablesToCreate As String
        Dim sqlTableToCreate(0) As String
        Dim sqlTableDescto(0) As String
        Dim bolProsseguir As Boolean = False
        Dim sqlConstraintIDX(0) As String
        Dim sqlConstraintPK(0) As String
        Dim sqlConstraintFK(0) As String
        Dim sqlConstraintCK(0) As String
        Dim sqlIndexCreat(0) As String
        Dim sqlViewCreat(0) As String
        Dim sAlt As String = ""
        Dim sMensagem As String = ""
        Dim sInc As String = ""


        With oProg

            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 731"
            .CR_iTituloProcesso = "Atualizando tabelas..."

        End With
        ' There are two statements, so each adds 50. The first call shows 50 and the second insert
        ' brings the bar to 100.
        nPercent = 100 / 2

        iProx = 0
        oProg.CR_SetProgresso("Verificação", 1 * nPercent)
        DoEvents6()
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        '------------------------------------------------------------------------------------------------------
        ssql = "INSERT INTO TIPO_AFASTAMENTO("
        ssql = ssql & "tafTipoAfastamento,"
        ssql = ssql & "tafDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'13',"
        ssql = ssql & "'Licença Paternidade Legal - 5 dias')"
        objPilha.Push(1)
        GoTo ExecutaSQL
Retorno1:
        ssql = "INSERT INTO TIPO_AFASTAMENTO("
        ssql = ssql & "tafTipoAfastamento,"
        ssql = ssql & "tafDenominacao"
        ssql = ssql & ")"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'23',"
        ssql = ssql & "'Licença Paternidade Estendida')"
        ' Pushing 2 maps to Fim below, because this is the last insert of this step.
        objPilha.Push(2)
        GoTo ExecutaSQL
Fim:
        fSvcPack731 = ""
Sair:
        oProg.CR_Termina()
        Exit Function
ErrorHandler:

        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & ssql

        ' Yes skips the failing statement and continues after it. No returns the message through
        ' Sair.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack731 = sMsg
        Resume Sair
ExecutaSQL:
        AtualizaPostgres(ssql)
        mHdlADO.Execute(ssql)
        ' This repeats the table-name extraction for CREATE TABLE statements. It only applies when
        ' mClasseBD is 0 and has no effect on these inserts.
        If mClasseBD = 0 Then
            spos = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
            If (spos) Then
                tpos = InStr(ssql, "(")
                sTableName = Trim(Mid(ssql, spos + Len("CREATE " & mTableComplemento & " TABLE"), tpos - spos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTableName)
            End If
        End If

        iProx = iProx + 1
        spos = (oProg.CR_SetProgresso(sProcesso, iProx * nPercent))
        DoEvents6()

        ' Raising error 3 on an empty stack routes control to ErrorHandler instead of popping
        ' nothing.
        If objPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Only numbers 1 and 2 are ever pushed in this function, matching the two cases below.
        Select Case objPilha.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Fim
        End Select
    End Function
End Module
