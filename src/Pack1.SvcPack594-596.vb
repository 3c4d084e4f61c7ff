' Three schema update steps create or recreate tables and report progress through oProg. Each
' function first checks that both tablespace names are known when mClasseBD is 1, and asks for
' them through SPTablespace if not. It then builds a CREATE or DROP statement for each table that
' needs work. To run a statement, the function pushes a label number, jumps to the shared Trata
' block, and Trata executes the statement, updates progress and pops the number to jump back after
' the calling block. Errors go to TrataErro, where the user chooses to continue or stop. An empty
' return string means the step finished; any other text is the abort or error message.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ''' <summary>
    ''' Creates LINHA_NEGOCIO, LINHA_NEGOCIO_PROJETO and PROJETO_LINHA_NEGOCIO in that order,
    ''' skipping any that already exist.
    ''' </summary>
    Function fSvcPack594() As String
        ' Any runtime error here goes to TrataErro, including a failed mHdlADO.Execute and the
        ' Err.Raise in Trata.
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos As Short
        Dim iFim As Short
        Dim sProcesso As String = ""
        Dim sNmTabela As String = ""
        Dim sMsg As String = ""
        Dim iAtual As Short
        Dim nProgresso As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        ' Holds the return point for the GoTo-based subroutine at Trata: values 1 to 3 stand for
        ' Mnu1 to Mnu3. In normal flow it holds at most one entry, because every push is followed
        ' by a pop before the next block runs.
        Dim st_giro_pilha As New System.Collections.Generic.Stack(Of Integer)
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 594"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Up to three statements can run, so each is worth a third of the bar, and the opening
        ' check already shows about 33.3.
        nProgresso = 100 / 3
        iAtual = 0
        oProg.CR_SetProgresso("Verificação", nProgresso * 1)
        DoEvents6()
        'Verfica as tablespaces
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                ' Returns before any DDL runs; oProg is closed here because this path never
                ' reaches Fim.
                Return "Tablespaces não informadas!"
            End If
        End If
        'Inicializa as variaveis
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' Each block runs only when its table is missing, so rerunning the step after a partial
        ' failure creates just the tables still absent.
        If Not fSeJaExisteTabela("LINHA_NEGOCIO") Then
            sProcesso = "Criando LINHA_NEGOCIO"
            sSql = "CREATE " & mTableComplemento & " TABLE LINHA_NEGOCIO ("
            ' The third fTpDado argument is True exactly for the primary key columns. No commas
            ' are added here, so the text from fTpDado must separate each column from the next one
            ' or from the CONSTRAINT clause.
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodLinha " & fTpDado(10, 17, True, 0)
            sSql = sSql & "Descricao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "Habilitado " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_LINHA_NEGOCIO "
            sSql = sSql & "Primary Key(CodEmpresa, CodLinha)"
            ' With mClasseBD 1, the closing parenthesis comes after the index tablespace clause
            ' and before the table tablespace clause; otherwise it simply closes the column list.
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Trata chooses where to return only from the popped value, so the push must come
            ' before the jump.
            st_giro_pilha.Push(1)
            GoTo Trata
        End If
' Reached directly when LINHA_NEGOCIO already exists, or from Trata after its statement ran.
Mnu1:
        If Not fSeJaExisteTabela("LINHA_NEGOCIO_PROJETO") Then
            sProcesso = "Criando LINHA_NEGOCIO_PROJETO"
            sSql = "CREATE " & mTableComplemento & " TABLE LINHA_NEGOCIO_PROJETO ("
            sSql = sSql & "CodEmpLotac " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSql = sSql & "CodEmpCCusto " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodCentroCusto " & fTpDado(10, 17, True, 0)
            sSql = sSql & "CodEmpLinha " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodLinha " & fTpDado(10, 17, True, 0)
            sSql = sSql & "CodEmpProjeto " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodProjeto " & fTpDado(10, 17, True, 0)
            sSql = sSql & "Constraint PK_LINHA_NEGOCIO_PROJETO "
            ' The key covers all eight columns, so each row must be a distinct combination of the
            ' four company and code pairs.
            sSql = sSql & "Primary Key(CodEmpLotac,CodLotacao,CodEmpCCusto,CodCentroCusto,CodEmpLinha,CodLinha,CodEmpProjeto,CodProjeto)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            st_giro_pilha.Push(2)
            GoTo Trata
        End If
Mnu2:
        If Not fSeJaExisteTabela("PROJETO_LINHA_NEGOCIO") Then
            sProcesso = "Criando PROJETO_LINHA_NEGOCIO"
            sSql = "CREATE " & mTableComplemento & " TABLE PROJETO_LINHA_NEGOCIO ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodProjeto " & fTpDado(10, 17, True, 0)
            sSql = sSql & "Denominacao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "Habilitado " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Reserva " & fTpDado(10, 30, False, 0)
            sSql = sSql & " CONSTRAINT PK_PROJETO_LINHA_NEGOCIO"
            sSql = sSql & " PRIMARY KEY (CodEmpresa,CodProjeto)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            st_giro_pilha.Push(3)
            GoTo Trata
        End If
Mnu3:
        ' An empty result tells the caller the step succeeded; falling through to Fim closes the
        ' progress window.
        fSvcPack594 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The message holds the error number, description, step name and full statement, so both
        ' the dialog and the returned text show which SQL failed.
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        ' Yes resumes at the statement after the one that failed. After a failed Execute, that
        ' continues with the progress update and the pop, so the next block still runs. No returns
        ' the message and closes the window through Fim.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack594 = sMsg
        Resume Fim
Trata:
        ' The statement is passed to AtualizaPostgres and then run on mHdlADO; a failure in either
        ' goes to TrataErro.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        ' Only when mClasseBD is 0 is sSetPermiteStrNula called, with the table name cut out of
        ' the CREATE statement.
        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iFim = InStr(sSql, "(")
                ' iPos is 1 here because every statement starts with CREATE. The name runs from the
                ' end of that prefix up to the first "(".
                sNmTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iFim - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNmTabela)
            End If
        End If
        iAtual = iAtual + 1
        ' Each executed statement adds nProgresso (100 / 3), so the third statement passes 100.
        iPos = oProg.CR_SetProgresso(sProcesso, iAtual * nProgresso)
        DoEvents6()
        ' An empty stack means Trata was reached without a pushed return label, so an error is
        ' raised into TrataErro instead of popping.
        If st_giro_pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Jumps back to the label just after the block that pushed this value, so the next table
        ' check runs.
        Select Case st_giro_pilha.Pop()
            Case 1
                GoTo Mnu1
            Case 2
                GoTo Mnu2
            Case 3
                GoTo Mnu3
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds REM_SOLICITACAO_RESCISAO from scratch. An existing table is dropped first, so after
    ''' a normal run the table has the column layout below and no earlier rows.
    ''' </summary>
    Function fSvcPack595() As String
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos As Short
        Dim iFim As Short
        Dim sProcesso As String = ""
        Dim sNmTabela As String = ""
        Dim sMsg As String = ""
        Dim iAtual As Short
        Dim nProgresso As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim st_giro_pilha As New System.Collections.Generic.Stack(Of Integer)
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 595"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' At most two statements run, the drop and the create, each worth 50; the opening check
        ' already shows 50.
        nProgresso = 100 / 2
        iAtual = 0
        oProg.CR_SetProgresso("Verificação", nProgresso * 1)
        DoEvents6()
        'Verfica as tablespaces
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        'Inicializa as variaveis
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Dropping the table makes the next existence check false, so Mnu1 recreates it.
        If fSeJaExisteTabela("REM_SOLICITACAO_RESCISAO") Then
            sProcesso = "Removendo tabela REM_SOLICITACAO_RESCISAO"
            sSql = "DROP TABLE REM_SOLICITACAO_RESCISAO "
            st_giro_pilha.Push(1)
            GoTo Trata
        End If
Mnu1:
        ' After a successful drop this check is always true; on a first install, where nothing was
        ' dropped, it creates the table directly.
        If Not fSeJaExisteTabela("REM_SOLICITACAO_RESCISAO") Then
            sProcesso = "Criando REM_SOLICITACAO_RESCISAO"
            sSql = "CREATE " & mTableComplemento & " TABLE REM_SOLICITACAO_RESCISAO ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSql = sSql & "DataInclusao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "CodPessoaRescisao " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "CodSolicitante " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ObservacaoSolic1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoSolic2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoSolic3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoSolic4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "CodAprovador " & fTpDado(4, 0, False, 0)
            sSql = sSql & "DataAprovacao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Situacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "TipoAvisoPrevio " & fTpDado(3, 0, False, 0)
            sSql = sSql & "CodCausaRescisao " & fTpDado(10, 2, False, 0)
            sSql = sSql & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
            sSql = sSql & "DataRescisao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DataPagamento " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DataInicioAviso " & fTpDado(8, 0, False, 0)
            sSql = sSql & "Constraint PK_SOLICRESCISAO "
            sSql = sSql & "Primary Key(CodEmpresa, NroSolicitacao)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            st_giro_pilha.Push(2)
            GoTo Trata
        End If
Mnu2:
        ' Moves the bar to full even when only the create ran; for example, the create alone
        ' reaches 1 × 50 = 50 and this sets 100.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack595 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack595 = sMsg
        Resume Fim
Trata:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            ' A DROP statement has no CREATE prefix, so InStr gives 0 and no table name is taken
            ' from it.
            If iPos Then
                iFim = InStr(sSql, "(")
                ' Example: for "CREATE <complement> TABLE REM_SOLICITACAO_RESCISAO (", the
                ' substring starts just past the prefix and ends before the first parenthesis, so
                ' Trim leaves REM_SOLICITACAO_RESCISAO.
                sNmTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iFim - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNmTabela)
            End If
        End If
        iAtual = iAtual + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iAtual * nProgresso)
        DoEvents6()
        ' Same guard as in fSvcPack594: raise an error rather than pop an empty stack.
        If st_giro_pilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case st_giro_pilha.Pop()
            Case 1
                GoTo Mnu1
            Case 2
                GoTo Mnu2
        End Select
    End Function

    ''' <summary>
    ''' Creates AVD_FICHA_MEDIA_COLABORADOR when it is missing, and runs at most one statement.
    ''' </summary>
    Function fSvcPack596() As String
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos As Short
        Dim iFim As Short
        Dim sProcesso As String = ""
        Dim sNmTabela As String = ""
        Dim sMsg As String = ""
        Dim iAtual As Short
        Dim nProgresso As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim st_giro_pilha As New System.Collections.Generic.Stack(Of Integer)
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 596"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With only one possible statement, nProgresso is 100, so the opening check already shows
        ' a full bar and the create sets 100 again.
        nProgresso = 100
        iAtual = 0
        oProg.CR_SetProgresso("Verificação", nProgresso * 1)
        DoEvents6()
        'Verfica as tablespaces
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        'Inicializa as variaveis
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("AVD_FICHA_MEDIA_COLABORADOR") Then
            sProcesso = "Criando AVD_FICHA_MEDIA_COLABORADOR"
            sSql = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_MEDIA_COLABORADOR ("
            sSql = sSql & "CodEmpresaLocal " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroEstacaoLocal " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Edicao " & fTpDado(10, 10, True, 0)
            sSql = sSql & "CodNivel " & fTpDado(3, 0, True, 0)
            sSql = sSql & "Periodo " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSql = sSql & "MediaGeral " & fTpDado(7, 0, False, 0)
            sSql = sSql & "CodTendencia " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_AFMC "
            ' All nine key columns are declared with True in fTpDado; MediaGeral and CodTendencia
            ' are the only columns outside the key.
            sSql = sSql & "Primary Key(CodEmpresaLocal, NroEstacaoLocal, CodPessoa, Edicao, CodNivel, Periodo, CodEmpresa, NroFilial, CodLotacao)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            st_giro_pilha.Push(1)
            GoTo Trata
        End If
Mnu1:
        ' Reached after the create or directly when the table exists; either way the bar ends at
        ' 100.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack596 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        ' Yes continues after the failing statement, as in the other steps; No returns sMsg
        ' through Fim.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack596 = sMsg
        Resume Fim
Trata:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iFim = InStr(sSql, "(")
                sNmTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iFim - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNmTabela)
            End If
        End If
        iAtual = iAtual + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iAtual * nProgresso)
        DoEvents6()
        If st_giro_pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Label 1 is the only return point here, so a successful pop always goes to Mnu1.
        Select Case st_giro_pilha.Pop()
            Case 1
                GoTo Mnu1
        End Select
    End Function

End Module
