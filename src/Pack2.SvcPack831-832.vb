' Creates and registers database service packs 831 and 832 for training requests. Pack 831 creates
' three request tables. Pack 832 adds a portal menu option and enables it for each company in
' EMPRESA. fSvcPack832 calls fSvcPack831 first and stops on a non-empty result, so the tables
' exist before the menu rows are written. Each function skips its work when SIS_CONTROLE_SERVICO
' already has a row for version '7770' and its service number, and writes that row last. Both
' share module state: the oProg progress window, the mHdlADO connection, mClasseBD (which decides
' the tablespace clauses) and the gsTSDADOS and gsTSINDEX names.
Partial Module Pack2

    ''' <summary>
    ''' Creates the training request tables if missing, then records service 831 in
    ''' SIS_CONTROLE_SERVICO. It is run by fSvcPack832, which adds the menu rows afterwards.
    ''' Returns "" on success, or the error or tablespace message otherwise.
    ''' </summary>
    Public Function fSvcPack831() As String ' 7770.831.01.00 17/04/2019  Solicitação de Treinamento
        On Error GoTo Trata_Erro

        Dim sSql As String = ""
        Dim iPosFim As Short
        Dim iPosIni As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sErr As String = ""
        Dim i As Short
        Dim dTotal As Double
        Dim sTabela As String = ""
        Dim oRs As ADODB.Recordset
        ' Stack of return codes. Each step builds sSql, pushes the code of the step to run next
        ' and jumps to the shared block at Comum_Prox_Servico. That block runs the statement and
        ' pops the code to decide where control continues.
        Dim oPilhaRetorno As New Stack(Of Integer)
        '....................................................................................................

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 831"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress is split into five slices of 20. The check below shows 20, and each executed
        ' statement moves progress to i * 20, so three new tables plus the delete and insert reach
        ' 100.
        dTotal = 100 / 5
        i = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dTotal * 1)
        DoEvents6()

        ' Only mClasseBD = 1 needs both tablespace names for the CREATE statements. If either is
        ' blank, SPTablespace is shown modally and gfTSStatus tells whether the names were
        ' supplied. Without them the function returns the message and creates nothing.
        If mClasseBD = 1 And _
            (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack831 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' 1
step1:
        sSql = "Select * FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 831"
        oRs = mHdlADO.Execute(sSql, , 0)

        ' A row for version '7770' and service 831 means the pack already ran, so the function
        ' leaves at once and skips the table checks and the control row.
        If oRs.EOF Then
            GoTo step2
        Else
            Exit Function
        End If

        ' 2
step2:
        ' Each table is created only when fSeJaExisteTabela reports it missing, so a rerun after a
        ' partial failure creates just the absent tables. An existing table falls through to the
        ' next step without running a statement or moving progress.
        sTabela = "TRN_SOLIC_TREIN"
        If Not fSeJaExisteTabela(sTabela) Then
            sProcesso = "Criando " & sTabela
            sSql = "CREATE " & mTableComplemento & " TABLE " & sTabela & "("

            sSql &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql &= "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSql &= "CodPessoasSel1 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel2 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel3 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel4 " & fTpDado(10, 250, False, 0)
            sSql &= "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSql &= "CodSolicitante " & fTpDado(4, 0, False, 0)
            sSql &= "NomeTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo1 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo2 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo3 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo4 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSql &= "TipoProva " & fTpDado(3, 0, False, 0)
            sSql &= "TipoFichaAvalEfic " & fTpDado(3, 0, False, 0)
            sSql &= "TipoMiniAudit " & fTpDado(3, 0, False, 0)
            sSql &= "TipoResultIndicador " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutro " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutroDescricao " & fTpDado(10, 250, False, 0)
            sSql &= "TipoSemNecessidade " & fTpDado(3, 0, False, 0)
            sSql &= "PrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "TipoPrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "ValorTreinamento " & fTpDado(7, 0, False, 0)
            sSql &= "CentrosCustosDescontados " & fTpDado(10, 250, False, 0)
            sSql &= "ReservaSala " & fTpDado(3, 0, False, 0)
            sSql &= "CoffeBreak " & fTpDado(3, 0, False, 0)
            sSql &= "DatasTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "CargaHoraria " & fTpDado(10, 50, False, 0)
            sSql &= "LocalTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "HorarioRealizacao " & fTpDado(10, 50, False, 0)
            sSql &= "ResponsavelInstrutor " & fTpDado(10, 250, False, 0)
            sSql &= "Idioma " & fTpDado(10, 250, False, 0)
            sSql &= "DataEnvio " & fTpDado(8, 0, False, 0)
            sSql &= "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSql &= "DataAprov " & fTpDado(8, 0, False, 0)
            sSql &= "Status " & fTpDado(3, 0, False, 0)

            ' The column fragments are joined with no separator of their own, so the constraint
            ' clause follows the last fTpDado text directly. The key pairs CodEmpresa with
            ' NroSolicitacao, so each company has one row per request number.
            sSql &= "Constraint PK_" & sTabela & " "
            sSql &= "Primary Key(CodEmpresa, NroSolicitacao)"
            ' With mClasseBD = 1 the key index goes to gsTSINDEX and the table to gsTSDADOS. For
            ' any other class only the closing parenthesis is added.
            If mClasseBD = 1 Then
                sSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                sSql &= ") TABLESPACE " & gsTSDADOS
            Else

                sSql &= ")"
            End If

            ' Code 1 makes the shared block continue at step3 once this CREATE has run.
            oPilhaRetorno.Push(1)
            GoTo Comum_Exec
        End If

        ' 3
step3:
        ' Same column set and key shape as TRN_SOLIC_TREIN, under a separate table name.
        sTabela = "WEB_TRN_SOLIC_TREIN"
        If Not fSeJaExisteTabela(sTabela) Then
            sProcesso = "Criando " & sTabela
            sSql = "CREATE " & mTableComplemento & " TABLE " & sTabela & "("

            sSql &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql &= "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSql &= "CodPessoasSel1 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel2 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel3 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel4 " & fTpDado(10, 250, False, 0)
            sSql &= "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSql &= "CodSolicitante " & fTpDado(4, 0, False, 0)
            sSql &= "NomeTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo1 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo2 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo3 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo4 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSql &= "TipoProva " & fTpDado(3, 0, False, 0)
            sSql &= "TipoFichaAvalEfic " & fTpDado(3, 0, False, 0)
            sSql &= "TipoMiniAudit " & fTpDado(3, 0, False, 0)
            sSql &= "TipoResultIndicador " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutro " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutroDescricao " & fTpDado(10, 250, False, 0)
            sSql &= "TipoSemNecessidade " & fTpDado(3, 0, False, 0)
            sSql &= "PrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "TipoPrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "ValorTreinamento " & fTpDado(7, 0, False, 0)
            sSql &= "CentrosCustosDescontados " & fTpDado(10, 250, False, 0)
            sSql &= "ReservaSala " & fTpDado(3, 0, False, 0)
            sSql &= "CoffeBreak " & fTpDado(3, 0, False, 0)
            sSql &= "DatasTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "CargaHoraria " & fTpDado(10, 50, False, 0)
            sSql &= "LocalTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "HorarioRealizacao " & fTpDado(10, 50, False, 0)
            sSql &= "ResponsavelInstrutor " & fTpDado(10, 250, False, 0)
            sSql &= "Idioma " & fTpDado(10, 250, False, 0)
            sSql &= "DataEnvio " & fTpDado(8, 0, False, 0)
            sSql &= "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSql &= "DataAprov " & fTpDado(8, 0, False, 0)
            sSql &= "Status " & fTpDado(3, 0, False, 0)

            sSql &= "Constraint PK_" & sTabela & " "
            sSql &= "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = 1 Then
                sSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                sSql &= ") TABLESPACE " & gsTSDADOS
            Else

                sSql &= ")"
            End If

            oPilhaRetorno.Push(2)
            GoTo Comum_Exec
        End If


        ' 4
step4:
        sTabela = "HIST_WEB_TRN_SOLIC_TREIN"
        If Not fSeJaExisteTabela(sTabela) Then
            sProcesso = "Criando " & sTabela
            sSql = "CREATE " & mTableComplemento & " TABLE " & sTabela & "("

            sSql &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            ' NroSolic is the first key column here, so one request (CodEmpresa, NroSolicitacao)
            ' can hold several history rows told apart by NroSolic.
            sSql &= "NroSolic " & fTpDado(4, 0, True, 0)
            sSql &= "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSql &= "CodPessoasSel1 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel2 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel3 " & fTpDado(10, 250, False, 0)
            sSql &= "CodPessoasSel4 " & fTpDado(10, 250, False, 0)
            sSql &= "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSql &= "CodSolicitante " & fTpDado(4, 0, False, 0)
            sSql &= "NomeTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSql &= "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo1 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo2 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo3 " & fTpDado(10, 250, False, 0)
            sSql &= "Objetivo4 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSql &= "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSql &= "TipoProva " & fTpDado(3, 0, False, 0)
            sSql &= "TipoFichaAvalEfic " & fTpDado(3, 0, False, 0)
            sSql &= "TipoMiniAudit " & fTpDado(3, 0, False, 0)
            sSql &= "TipoResultIndicador " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutro " & fTpDado(3, 0, False, 0)
            sSql &= "TipoOutroDescricao " & fTpDado(10, 250, False, 0)
            sSql &= "TipoSemNecessidade " & fTpDado(3, 0, False, 0)
            sSql &= "PrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "TipoPrazoAval " & fTpDado(3, 0, False, 0)
            sSql &= "ValorTreinamento " & fTpDado(7, 0, False, 0)
            sSql &= "CentrosCustosDescontados " & fTpDado(10, 250, False, 0)
            sSql &= "ReservaSala " & fTpDado(3, 0, False, 0)
            sSql &= "CoffeBreak " & fTpDado(3, 0, False, 0)
            sSql &= "DatasTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "CargaHoraria " & fTpDado(10, 50, False, 0)
            sSql &= "LocalTreinamento " & fTpDado(10, 250, False, 0)
            sSql &= "HorarioRealizacao " & fTpDado(10, 50, False, 0)
            sSql &= "ResponsavelInstrutor " & fTpDado(10, 250, False, 0)
            sSql &= "Idioma " & fTpDado(10, 250, False, 0)
            sSql &= "DataEnvio " & fTpDado(8, 0, False, 0)
            sSql &= "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSql &= "DataAprov " & fTpDado(8, 0, False, 0)
            sSql &= "Status " & fTpDado(3, 0, False, 0)

            sSql &= "Constraint PK_" & sTabela & " "
            sSql &= "Primary Key(NroSolic, CodEmpresa, NroSolicitacao)"
            If mClasseBD = 1 Then
                sSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                sSql &= ") TABLESPACE " & gsTSDADOS
            Else

                sSql &= ")"
            End If

            ' Code 3 leads to step5, which sets progress to 100 before the control row is
            ' rewritten.
            oPilhaRetorno.Push(3)
            GoTo Comum_Exec
        End If

        ' 5
step5:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' 6
step6:
        ' Any existing 831 row is deleted before the insert in step7, so the control table ends
        ' with a single row for the service. Code 4 sends the shared block on to step7.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 831"
        oPilhaRetorno.Push(4)
        GoTo Comum_Exec

        ' 7
step7:
        ' The values are positional: the version, the service number and today's date as formatted
        ' by CR_fFormatDataEdit for the database class in mClasseBD.
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql &= " VALUES "
        sSql &= "("
        sSql &= "'" & "7770" & "'"
        sSql &= "," & "831" & ""
        sSql &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql &= ")"
        ' Code 5 ends the sequence at Fim_Servicos. No jump follows, so control falls through
        ' Comum_Exec into the shared block.
        oPilhaRetorno.Push(5)

Comum_Exec:

        GoTo Comum_Prox_Servico

        ' Fim da verificação dos serviços ---------------------------------------------------------------------------
Fim_Servicos:
        ' Reached only through code 5, after the control row insert, and gives the empty success
        ' result.
        fSvcPack831 = ""

Fim_Fim:

        oProg.CR_Termina()

        Exit Function
Trata_Erro:

        ' The message holds the error number, the description, the current process name and the
        ' SQL being run. It also becomes the return value when the user declines to continue.
        sErr = "(" & Err.Number & ")" & "-" & Err.Description & ControlChars.CrLf & "Processo: " & sProcesso & ControlChars.CrLf & sSql

        ' Yes resumes at the statement after the one that failed. A failed Execute in the shared
        ' block is therefore skipped, progress still advances and the popped code still chooses
        ' the next step, so later tables and the control row are still attempted.
        If MsgBox6(sErr & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack831 = sErr

        Resume Fim_Fim

Comum_Prox_Servico:

        ' Every statement built above, whether CREATE, DELETE or INSERT, is handed to
        ' AtualizaPostgres and then run on mHdlADO here.
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' Only for mClasseBD = 0 and only after a CREATE TABLE, sSetPermiteStrNula receives a
        ' trimmed slice of the statement. The slice starts right after the CREATE prefix and ends
        ' before the first "(".
        If mClasseBD = 0 Then

            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni > 0 Then
                iPosFim = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' i counts the statements run so far, so progress is i * 20 and reaches 60 after the third
        ' one. On a rerun where all tables already exist, step5 sets 100 first, then the delete
        ' shows 20 and the insert 40.
        i = i + 1

        ' The value grows by dTotal per executed statement: after the third statement it is 3 *
        ' 100 = 300. iPosIni is reused to hold the result.
        iPosIni = oProg.CR_SetProgresso(sProcesso, i * dTotal)

        DoEvents6()

        ' Every jump into this block pushes a code first, so the stack holds one entry here. An
        ' empty stack raises error 3 and goes to Trata_Erro instead of popping.
        If oPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' The popped code is the return point: 1 to 3 move to the next table step, 4 to the
        ' control row insert and 5 to the success exit.
        Select Case oPilhaRetorno.Pop()
            Case 1
                GoTo step3
            Case 2
                GoTo step4
            Case 3
                GoTo step5
            Case 4
                GoTo step7
            Case 5
                GoTo Fim_Servicos
        End Select

    End Function

    ''' <summary>
    ''' Adds menu option 14007 to WEB_MENU_PORTAL and enables it in WEB_MENU_PORTAL_CONFIG for each
    ''' company, after service 831 has run. If either menu table is missing, it stops before calling
    ''' fSvcPack831.
    ''' </summary>
    Public Function fSvcPack832() As String ' 7770.832.01.00 18/04/2019  Solicitação de Treinamento
        On Error GoTo Trata_Erro

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sTabAux As String = ""
        Dim sErr As String = ""
        Dim i As Short
        Dim dTotal As Double
        Dim sTabela As String = ""
        Dim oRs As ADODB.Recordset
        Dim tabelas As String() = {}
        Dim totTab As Short

        '....................................................................................................

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 832"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Here dTotal is 1, and it is passed to Executa with each statement along with the counter
        ' i.
        dTotal = 1
        i = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dTotal * 1)
        DoEvents6()

        ' Same tablespace check as in fSvcPack831, done here before that function is called.
        If mClasseBD = 1 And _
            (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack832 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' Both menu tables must already exist. If either is missing, the function goes to Fim_Fim
        ' before running 831 or writing any row.
        sTabela = "WEB_MENU_PORTAL"
        If Not fSeJaExisteTabela(sTabela) Then
            GoTo Fim_Fim
        End If

        sTabela = "WEB_MENU_PORTAL_CONFIG"
        If Not fSeJaExisteTabela(sTabela) Then
            GoTo Fim_Fim
        End If

        ' Service 831 runs first, so the training tables exist before their menu option is added.
        ' A non-empty result, such as its error text, becomes this function's result and ends the
        ' run here.
        fSvcPack832 = fSvcPack831()
        If fSvcPack832 <> "" Then GoTo Fim_Fim

        sSql = "Select * FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 832"
        oRs = mHdlADO.Execute(sSql, , 0)

        ' A row for service 832 means the menu rows were already added, so the function leaves
        ' here.
        If Not oRs.EOF Then
            Exit Function
        End If

        ' Company codes are read into tabelas before any insert. ReDim Preserve grows the array by
        ' one per row, so three companies give indexes 0 to 2 and totTab = 3. With no companies,
        ' tabelas stays empty and only the WEB_MENU_PORTAL row is inserted.
        totTab = 0
        sSql = "SELECT empCodEmpresa FROM EMPRESA"
        oRs = mHdlADO.Execute(sSql, , 0)
        ' Ex de insert Tela Solicitação de Treinamento: INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('01', 14007, 1)

        While Not oRs.EOF
            ReDim Preserve tabelas(totTab)
            tabelas(totTab) = oRs.Fields("empCodEmpresa").Value
            totTab += 1
            oRs.MoveNext()
        End While


        '=================================================================================
        '  Incluir Opção 'Solicitação de Treinamento' no menu
        sSql = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(14007, 'Solicitações de Treinamento')"
        Executa(sSql, sTabAux, i, sProcesso, dTotal, 100)

        '=================================================================================
        '  Configurar nova opção Solicitação de Treinamento mostrar

        sSql = ""
        For Each chave As String In tabelas
            ' Single quotes in a company code are doubled so the literal stays intact; for
            ' example, a code A'B is written as 'A''B'.
            sSql = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(chave, "'", "''") & "', 14007, 1)"
            Executa(sSql, sTabAux, i, sProcesso, dTotal, 100)
        Next


        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' As in service 831, the control row is deleted and reinserted with today's date. It is
        ' written last, so a run stopped before this point is repeated in full the next time.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 832"
        Executa(sSql, sTabAux, i, sProcesso, dTotal, 100)

        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql &= " VALUES "
        sSql &= "("
        sSql &= "'" & "7770" & "'"
        sSql &= "," & "832" & ""
        sSql &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql &= ")"
        Executa(sSql, sTabAux, i, sProcesso, dTotal, 100)

        fSvcPack832 = ""

Fim_Fim:
        sFechaRecordset769(oRs)

        oProg.CR_Termina()

        Exit Function
Trata_Erro:

        sErr = "(" & Err.Number & ")" & "-" & Err.Description & ControlChars.CrLf & "Processo: " & sProcesso & ControlChars.CrLf & sSql

        ' Yes resumes at the next statement, so a rejected menu insert, for example, does not stop
        ' the config rows or the control row. No returns the message after passing through
        ' Fim_Fim.
        If MsgBox6(sErr & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack832 = sErr

        Resume Fim_Fim

    End Function

End Module
