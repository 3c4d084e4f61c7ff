' Applies database update #2: it creates two system tables and adds columns to three others, each
' only when a probe column is missing, then rewrites the '7700SP2' row in DB_VERSAO. Each step
' builds its statement in sStmt, pushes a resume number onto pilhaRetorno and jumps to one shared
' executor, which runs it, advances the progress window and pops the number to jump back. Errors
' reach one handler that lets the user continue or abort. The result is an empty string on success
' or the error text otherwise.
Imports VBLibrary

Partial Module Pack2
    Function fSvcPack02() As String
        ' Return stack that stands in for GoSub: each step pushes the number of the label to
        ' resume at, and LRetorno pops it, so at most one entry is pending at a time.
        Dim pilhaRetorno As New Stack(Of Integer)
        On Error GoTo LgoErro
        Dim sStmt As String = ""
        Dim sProcesso As String = ""
        Dim iProgresso As Short
        Dim sNomeTabela As String = ""
        Dim iTem As Short
        Dim iPosParentese As Short
        Dim sMensagem As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #2"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' At most six statements run, so the bar reaches at most 6 × 14.29 ≈ 85.7 before the final
        ' call sets it to 100.
        Dim fpProgresso As Double = 100 / 7
        iProgresso = 0
        oProg.CR_SetProgresso("Verificação", fpProgresso * 1)
        VB6Methods.DoEvents6()

        ' Only class 1 needs tablespace names, since its CREATE statements append tablespace
        ' clauses. If the modal form leaves gfTSStatus false, the update stops before any change.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack02 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' Guarding each step with a probe column lets a rerun skip work that is already applied.
        If Not fSeJaExisteColuna("SIS_USUARIO_ESTACAO", "Codigo") Then
            sProcesso = "Criando SIS_USUARIO_ESTACAO"
            sStmt = "CREATE " & mTableComplemento & " TABLE SIS_USUARIO_ESTACAO ("
            sStmt = sStmt & "Codigo " & fTpDado(10, 15, True, 0)
            sStmt = sStmt & "Estacao " & fTpDado(10, 60, True, 0)
            sStmt = sStmt & "Modulo " & fTpDado(3, 0, True, 0)
            sStmt = sStmt & "Constraint PK_USR_ESTACAO "
            sStmt = sStmt & "Primary Key(Codigo,Estacao,Modulo)"
            If mClasseBD = 1 Then
                sStmt = sStmt & " USING INDEX TABLESPACE " & gsTSINDEX
                ' The index clause stays inside the column list as part of the primary key, and
                ' the data tablespace follows the closing parenthesis.
                sStmt = sStmt & ") TABLESPACE " & gsTSDADOS
            Else
                sStmt = sStmt & ")"
            End If
            pilhaRetorno.Push(1)
            GoTo LtemComando
        End If
LBL1:
        If Not fSeJaExisteColuna("SIS_PERFIL_RESTRICAO", "CodPerfil") Then
            sProcesso = "Criando SIS_PERFIL_RESTRICAO"
            sStmt = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_RESTRICAO ("
            sStmt = sStmt & "CodPerfil " & fTpDado(10, 8, True, 0)
            sStmt = sStmt & "DiaSemana " & fTpDado(3, 0, True, 0)
            sStmt = sStmt & "InicioRestricao " & fTpDado(10, 4, True, 0)
            sStmt = sStmt & "FimRestricao " & fTpDado(10, 4, False, 0)
            sStmt = sStmt & "Constraint PK_PERFIL_RESTR "
            sStmt = sStmt & "Primary Key(CodPerfil,DiaSemana,InicioRestricao)"
            If mClasseBD = 1 Then
                sStmt = sStmt & " USING INDEX TABLESPACE " & gsTSINDEX
                sStmt = sStmt & ") TABLESPACE " & gsTSDADOS
            Else
                sStmt = sStmt & ")"
            End If
            pilhaRetorno.Push(2)
            GoTo LtemComando
        End If
LBL2:
        If Not fSeJaExisteColuna("SIS_USUARIO", "SenhaValidadeMinima") Then
            sProcesso = "Alterando SIS_USUARIO"
            ' sInc and sAP open the added-column list and sFP closes it. The last column passes 4
            ' to fTpDado where the others pass 3.
            sStmt = "ALTER TABLE SIS_USUARIO" & sInc & sAP
            sStmt = sStmt & "SenhaValidadeMinima " & fTpDado(3, 0, False, 3)
            sStmt = sStmt & "TipoUsuario " & fTpDado(3, 0, False, 3)
            sStmt = sStmt & "DataAcessoAnt " & fTpDado(8, 0, False, 3)
            sStmt = sStmt & "HoraAcessoAnt " & fTpDado(10, 8, False, 3)
            sStmt = sStmt & "EstacaoAcessoAnt " & fTpDado(10, 60, False, 3)
            sStmt = sStmt & "TentativasSemSucessoAnt " & fTpDado(3, 0, False, 3)
            sStmt = sStmt & "DataAcessoAtu " & fTpDado(8, 0, False, 3)
            sStmt = sStmt & "HoraAcessoAtu " & fTpDado(10, 8, False, 3)
            sStmt = sStmt & "EstacaoAcessoAtu " & fTpDado(10, 60, False, 3)
            sStmt = sStmt & "TentativasSemSucessoAtu " & fTpDado(3, 0, False, 4)
            sStmt = sStmt & sFP
            pilhaRetorno.Push(3)
            GoTo LtemComando
        End If
LBL3:
        If Not fSeJaExisteColuna("SIS_PERFIL", "TipoPerfil") Then
            sProcesso = "Alterando SIS_PERFIL"
            sStmt = "ALTER TABLE SIS_PERFIL" & sInc & sAP
            sStmt = sStmt & "TipoPerfil " & fTpDado(3, 0, False, 4)
            sStmt = sStmt & sFP
            pilhaRetorno.Push(4)
            GoTo LtemComando
        End If
LBL4:
        If Not fSeJaExisteColuna("SIS_ADMIN", "DataAcessoAnt") Then
            sProcesso = "Alterando SIS_ADMIN"
            sStmt = "ALTER TABLE SIS_ADMIN" & sInc & sAP
            sStmt = sStmt & "DataAcessoAnt " & fTpDado(8, 0, False, 3)
            sStmt = sStmt & "HoraAcessoAnt " & fTpDado(10, 8, False, 3)
            sStmt = sStmt & "EstacaoAcessoAnt " & fTpDado(10, 60, False, 3)
            sStmt = sStmt & "TentativasSemSucessoAnt " & fTpDado(3, 0, False, 3)
            sStmt = sStmt & "DataAcessoAtu " & fTpDado(8, 0, False, 3)
            sStmt = sStmt & "HoraAcessoAtu " & fTpDado(10, 8, False, 3)
            sStmt = sStmt & "EstacaoAcessoAtu " & fTpDado(10, 60, False, 3)
            sStmt = sStmt & "TentativasSemSucessoAtu " & fTpDado(3, 0, False, 4)
            sStmt = sStmt & sFP
            pilhaRetorno.Push(5)
            GoTo LtemComando
        End If
LBL5:
        sProcesso = "Alterando DB_VERSAO"
        ' Deleting before inserting keeps a single '7700SP2' row however often the update runs.
        ' These two steps always run.
        sStmt = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP2'"
        pilhaRetorno.Push(6)
        GoTo LtemComando
LBL6:
        sStmt = "INSERT INTO DB_VERSAO VALUES("
        ' Pushing 7 and falling through to LtemComando reaches the executor just as the earlier
        ' GoTo steps do.
        sStmt = sStmt & "'7700SP2'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        pilhaRetorno.Push(7)
LtemComando:
        GoTo LprocSmt
LBL7:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack02 = ""
LtermProg:
        oProg.CR_Termina()
        Exit Function
LgoErro:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sStmt
        ' Yes resumes after the failing statement. For a failed Execute that is still inside the
        ' executor, so progress advances and the stack pops to the next step as usual.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack02 = sMensagem
        ' No returns the message and still closes the progress window through LtermProg.
        Resume LtermProg
LprocSmt:
        Call AtualizaPostgres(sStmt)
        mHdlADO.Execute(sStmt)

        If mClasseBD = 0 Then
            ' For a CREATE statement, the table name is the trimmed text between the end of the
            ' CREATE … TABLE prefix and the first "(". With the prefix at position 1 and length L,
            ' Mid takes (paren − 1 − L) characters from position 1+L, giving for example
            ' SIS_PERFIL_RESTRICAO.
            iTem = InStr(sStmt, "CREATE " & mTableComplemento & " TABLE")
            If iTem <> 0 Then
                iPosParentese = InStr(sStmt, "(")
                sNomeTabela = Trim(Mid(sStmt, iTem + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iTem - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        ' Only executed statements advance progress, a seventh each. Skipped steps leave the bar
        ' where it is.
        iProgresso = iProgresso + 1
        iTem = oProg.CR_SetProgresso(sProcesso, iProgresso * fpProgresso)
        VB6Methods.DoEvents6()
        GoTo LRetorno

LRetorno:
        ' An empty stack means no step is pending. Raising error 3 sends control to LgoErro
        ' instead of popping.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case pilhaRetorno.Pop()
            Case 1 : GoTo LBL1
            Case 2 : GoTo LBL2
            Case 3 : GoTo LBL3
            Case 4 : GoTo LBL4
            Case 5 : GoTo LBL5
            Case 6 : GoTo LBL6
            Case 7 : GoTo LBL7
        End Select
    End Function
End Module
