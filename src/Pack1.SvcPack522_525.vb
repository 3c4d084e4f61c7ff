' Two schema updates. fSvcPack522 drops PROJETO_PESSOA_ATIV_HORAS if it exists and then recreates
' it, and fSvcPack525 does the same for PESSOA_PREFERENCIA. Both open the oProg progress window
' and ask for tablespace names when mClasseBD is 1 and either name is blank. Each DDL statement is
' built in sSql and run by a shared ProcessaTry block, which works like a subroutine call: the
' caller pushes a return code, jumps there, and the block pops the code to jump back. An empty
' return string means success; any other value is a tablespace or error message.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary
Imports CRLib80
Imports System.Collections.Generic
Imports System.Reflection

Partial Module Pack1

    Function fSvcPack522() As String
        ' Return-address stack for the ProcessaTry block. Each push names the ProcessaCatch label
        ' to resume at once the statement has run.
        Dim liErrStack As New Generic.Stack(Of Integer)
        '<CR-SCHEMA>-------------------------
        On Error GoTo TrataErro
        Dim sSql As String = ""

        Dim lIndice1 As Short
        Dim lIndice2 As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sErro As String = ""

        Dim lContador As Short
        ' Percentage added to the progress bar per executed statement. At 50, the first statement
        ' brings the bar to 50 and the second to 100.
        Dim liIncremento As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 522"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        '</CR-SCHEMA>-------------------------

        liIncremento = 50 / 1
        lContador = 0
        '<CR-SCHEMA>-------------------------
        oProg.CR_SetProgresso("Verificação", liIncremento * 1)
        VB6Methods.DoEvents6()
        ' Tablespace names are needed only when mClasseBD is 1. The modal dialog fills gsTSDADOS
        ' and gsTSINDEX, and gfTSStatus reports whether the user supplied them. If not, the update
        ' stops and returns the message.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack522 = "Tablespaces não informadas!"
                GoTo Saida
            End If
        End If

        ' Filled by InicializaVariaveis, but neither function uses sAlt, sInc, sAP or sFP
        ' afterwards.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        '</CR-SCHEMA>-------------------------
        If fSeJaExisteTabela("PROJETO_PESSOA_ATIV_HORAS") = True Then
            sProcesso = "Removendo PROJETO_PESSOA_ATIV_HORAS"
            sSql = "DROP TABLE PROJETO_PESSOA_ATIV_HORAS"
            ' Return code 1 brings control back to ProcessaCatch1 after the DROP runs. If the
            ' table is absent, execution falls straight through to that label.
            liErrStack.Push(1)
            GoTo ProcessaTry
        End If

ProcessaCatch1:
        ' After a successful drop, the column is gone, so the table is created. The check matters
        ' only when the drop failed and the user chose to continue.
        If fSeJaExisteColuna("PROJETO_PESSOA_ATIV_HORAS", "pjpCodPessoa") = False Then
            sProcesso = "Criando PROJETO_PESSOA_ATIV_HORAS"
            sSql = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA_ATIV_HORAS ("
            sSql = sSql & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            sSql = sSql & "pjpCodAtividade " & fTpDado(10, 17, True, 0)
            sSql = sSql & "pjpDataInicial " & fTpDado(8, 0, True, 0)
            sSql = sSql & "pjpDataFinal " & fTpDado(8, 0, False, 0)
            sSql = sSql & "pjpQtdHoras " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PROJETO_PESSOA_ATIV_HORAS "
            sSql = sSql & "Primary Key(pjpCodPessoa,pjpCodProjeto,pjpCodAtividade,pjpDataInicial)"
            ' For mClasseBD 1, the primary-key index and the table data go to the chosen
            ' tablespaces. Every other class just closes the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            liErrStack.Push(2)
            GoTo ProcessaTry
        End If

ProcessaCatch2:
        ' Reached only after the last statement returns here, so the bar is forced to 100 whatever
        ' the counter gave.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack522 = ""
Saida:
        ' Every exit path passes through here, including cancellation and refused tablespaces, so
        ' the progress window is always closed.
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The message bundles the error number and description, the current step and the failing
        ' SQL, so the user can see what was being run.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Yes resumes at the statement after the one that failed. A failed Execute therefore
            ' still reaches the progress update and the stack pop, and the update carries on.
            Resume Next
        Else
            fSvcPack522 = sErro
            ' No returns the message as the function result and leaves through Saida.
            Resume Saida
        End If
ProcessaTry:
        ' AtualizaPostgres is called before the statement is executed, with the same SQL text.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' For mClasseBD 0 only, and only for CREATE statements, the new table's name is taken from
        ' the SQL and passed to sSetPermiteStrNula. DROP statements give InStr 0 and are skipped.
        If mClasseBD = 0 Then
            ' só grava create
            lIndice2 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lIndice2 <> 0 Then
                lIndice1 = InStr(sSql, "(")
                ' The name is the text between the end of the CREATE … TABLE keyword and the first
                ' "(". If the keyword starts at 1 and is k characters long, Mid starts at k+1 and
                ' takes the "(" position minus 1 minus k characters. Trim then removes the spaces
                ' around the name.
                sNomeTabela = Trim(Mid(sSql, lIndice2 + Len("CREATE " & mTableComplemento & " TABLE"), lIndice1 - lIndice2 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        ' The step label is sProcesso, and the bar value grows by liIncremento per executed
        ' statement.
        lIndice2 = oProg.CR_SetProgresso(sProcesso, lContador * liIncremento)
        VB6Methods.DoEvents6()
        ' Reaching here without a pushed return code is treated as an error and routed to
        ' TrataErro.
        If liErrStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes 1 and 2 map to ProcessaCatch1 and ProcessaCatch2. Each caller pushes exactly one
        ' code before jumping, so the stack holds at most one entry.
        Select Case liErrStack.Pop()
            Case 1
                GoTo ProcessaCatch1
            Case 2
                GoTo ProcessaCatch2
        End Select
    End Function

    Function fSvcPack525() As String
        Dim liErrStack As New Generic.Stack(Of Integer)
        '<CR-SCHEMA>-------------------------
        On Error GoTo TrataErro
        Dim sSql As String = ""

        Dim lIndice1 As Short
        Dim lIndice2 As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sErro As String = ""

        Dim lContador As Short
        Dim liIncremento As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 525"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        '</CR-SCHEMA>-------------------------

        liIncremento = 100 / 2
        ' 100 / 2 gives 50 per statement. As in fSvcPack522, the DROP and the CREATE together
        ' bring the bar to 100.
        lContador = 0
        '<CR-SCHEMA>-------------------------
        oProg.CR_SetProgresso("Verificação", liIncremento * 1)
        VB6Methods.DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack525 = "Tablespaces não informadas!"
                GoTo Saida
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        '</CR-SCHEMA>-------------------------
        If fSeJaExisteTabela("PESSOA_PREFERENCIA") = True Then
            ' Return code 1 resumes at ProcessaCatch1. Without the table, execution falls through
            ' to the CREATE directly.
            sProcesso = "Removendo PESSOA_PREFERENCIA"
            sSql = "DROP TABLE PESSOA_PREFERENCIA"
            liErrStack.Push(1)
            GoTo ProcessaTry
        End If

ProcessaCatch1:
        ' Unlike fSvcPack522, there is no column check here, so the CREATE always runs after the
        ' optional drop.
        sProcesso = "Criando PESSOA_PREFERENCIA"
        sSql = "CREATE " & mTableComplemento & " TABLE PESSOA_PREFERENCIA ("
        sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
        sSql = sSql & "Hobbies1 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Hobbies2 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Hobbies3 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Hobbies4 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Preferencias1 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Preferencias2 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Preferencias3 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Preferencias4 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Reconhecimento1 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Reconhecimento2 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Reconhecimento3 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Reconhecimento4 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Restricoes1 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Restricoes2 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Restricoes3 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Restricoes4 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Sugestoes1 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Sugestoes2 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Sugestoes3 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "Sugestoes4 " & fTpDado(10, 255, False, 0)
        sSql = sSql & "TamCalcado " & fTpDado(3, 0, False, 0)
        sSql = sSql & "TamCamisa " & fTpDado(3, 0, False, 0)
        sSql = sSql & "TamCalca " & fTpDado(3, 0, False, 0)
        ' The primary key is added without a Constraint name, unlike PK_PROJETO_PESSOA_ATIV_HORAS
        ' in fSvcPack522.
        sSql = sSql & "Primary Key(CodPessoa)"
        If mClasseBD = 1 Then
            sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
            sSql = sSql & ") TABLESPACE " & gsTSDADOS
        Else
            sSql = sSql & ")"
        End If
        ' Return code 2 resumes at ProcessaCatch2, which sets the final progress and the empty
        ' success result.
        liErrStack.Push(2)
        GoTo ProcessaTry

ProcessaCatch2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack525 = ""
Saida:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The same prompt and continue-or-stop behaviour as fSvcPack522 apply to this update.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack525 = sErro
            Resume Saida
        End If
ProcessaTry:
        Call AtualizaPostgres(sSql)
        ' Execution and name extraction match fSvcPack522, so changes to this block should be made
        ' in both functions.
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            ' só grava create
            lIndice2 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lIndice2 <> 0 Then
                lIndice1 = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, lIndice2 + Len("CREATE " & mTableComplemento & " TABLE"), lIndice1 - lIndice2 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lIndice2 = oProg.CR_SetProgresso(sProcesso, lContador * liIncremento)
        VB6Methods.DoEvents6()
        ' An empty stack raises error 3 and is handled by TrataErro like any other failure.
        If liErrStack.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case liErrStack.Pop()
            Case 1
                GoTo ProcessaCatch1
            Case 2
                GoTo ProcessaCatch2
        End Select
    End Function

End Module
