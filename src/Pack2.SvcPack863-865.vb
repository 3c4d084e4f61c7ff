' Three database update steps for the service pack, numbered 863 to 865. Each one opens the shared
' progress window oProg. When mClasseBD is 1 and a tablespace name is missing, it asks for the
' tablespaces. It then adds each table or column only if the database does not already have it,
' and finally replaces its own row in SIS_CONTROLE_SERVICO for version '7770'. An empty return
' value means success; otherwise the return value is the text to show. fSvcPack864 runs
' fSvcPack870 before its own work. fSvcPack865 runs all of its SQL through one shared block and
' uses a stack to jump back to the right place afterwards.
Imports VBLibrary

Partial Module Pack2

    Public Function fSvcPack863() As String

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim mvarTitulo As String = ""
        Dim iPasso As Short
        Dim vSql() As String
        Dim iCont As Short
        Dim xPercent As Double
        Dim sTabAux As String = ""
        Dim gTexto As String = ""
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #863"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iPasso = 0

        ' The progress bar is split into fixed steps: 100 / 5 gives 20 points per step, so
        ' "Verificação" first shows 20%.
        xPercent = 100 / 5
        oProg.CR_SetProgresso("Verificação", 1 * xPercent)
        VB6Methods.DoEvents6()

        ' When mClasseBD is 1, the CREATE statements add tablespace clauses, so both names must be
        ' set first. If the dialog ends with gfTSStatus False, the function closes the progress
        ' window and returns a message before changing anything.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mvarTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Fills the clause pieces sAlt, sInc, sAP and sFP. Only fSvcPack865 uses them, to build
        ' its ALTER TABLE statement.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The table, the delete and the insert all run only when CODCBO is missing, so running the
        ' step again does not change an existing install.
        If Not fSeJaExisteTabela("CODCBO") Then

            mvarTitulo = "Criando CODCBO"
            sSql = "CREATE " & mTableComplemento & " TABLE CODCBO ("
            ' Each fTpDado result is joined straight onto the next column name or the Constraint
            ' clause, so it must include its own separator.
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_CODCBO "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"
            ' When mClasseBD is 1, the primary key index and the table data are placed in the
            ' chosen tablespaces. Any other value just closes the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)

            mvarTitulo = "Atualizando Características..."
            ' Deleting before inserting leaves exactly one header row for 'CODCBO', even if one
            ' was left by an earlier run.
            sSql = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CODCBO'"
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)

            sSql = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CODCBO','Cadastro de CBO',1,NULL)"
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)

        End If

        '============================================================
        'Controle dos Serviços
        '============================================================
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 863"
        ' Deleting and then inserting the service row makes the registration repeatable: running
        ' the step twice still leaves one row for '7770' / 863.
        Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",863"
        ' Today's date is formatted as dd/mm/yyyy and then passed to CR_fFormatDataEdit with
        ' mClasseBD, which builds the date literal for the current database class.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result tells the caller the step finished without a reported error.
        fSvcPack863 = ""
TrataFim:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        ' The message combines the error number, its description, the current step title and the
        ' SQL that failed, so the user can decide whether to go on.
        gTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                    "Processo: " & mvarTitulo & vbNewLine & _
                    sSql
        If VB6Methods.MsgBox6(gTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the one that failed, so the later
            ' steps still run and the function can still return an empty string.
            Resume Next
        End If

        fSvcPack863 = gTexto
        ' Returning through TrataFim makes sure the progress window is closed before the error
        ' text is returned.
        Resume TrataFim

    End Function

    Public Function fSvcPack864() As String

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim mvarTitulo As String = ""
        Dim iPasso As Short
        Dim rs As ADODB.Recordset
        Dim xPercent As Double
        Dim sTabAux As String = ""
        Dim gTexto As String = ""
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #864"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iPasso = 0

        ' This step uses eight progress units of 12.5 points each.
        xPercent = 100 / 8
        oProg.CR_SetProgresso("Verificação", 1 * xPercent)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mvarTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Runs before the tables are created. A message it returns ends this step.
        fSvcPack864 = fSvcPack870()
        ' A non-empty result from fSvcPack870 becomes this function's result. The tables, the menu
        ' and service row 864 are then skipped, and only the cleanup at TrataFim runs.
        If fSvcPack864 <> "" Then GoTo TrataFim

        '========================
        If Not fSeJaExisteTabela("CONSIGALINX_DEPARA_COLABORADOR") Then
            mvarTitulo = "Criando CONSIGALINX_DEPARA_COLABORADOR"
            sSql = "CREATE " & mTableComplemento & " TABLE CONSIGALINX_DEPARA_COLABORADOR("
            sSql = sSql & "dcCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "dcIdConsigaLinx " & fTpDado(10, 70, True, 0)
            sSql = sSql & "dcOrigemExportacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "dcUltimoEnvio " & fTpDado(10, 20, False, 0)
            sSql = sSql & "dcAceitouTermoPrivacidade " & fTpDado(3, 0, False, 0)
            sSql = sSql & "dcAceitouTermoConsultaSCR " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_CONSIGALINX_DEPARA_COLAB "
            sSql = sSql & "Primary Key(dcCodPessoa)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        End If
        '========================
        If Not fSeJaExisteTabela("CONSIGALINX_INFORME_HEADER") Then
            mvarTitulo = "Criando CONSIGALINX_INFORME_HEADER"
            sSql = "CREATE " & mTableComplemento & " TABLE CONSIGALINX_INFORME_HEADER("
            sSql = sSql & "iphCodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "iphCompetencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "iphIdLote " & fTpDado(10, 70, True, 0)
            sSql = sSql & "iphCNPJ " & fTpDado(10, 20, False, 0)
            sSql = sSql & "iphStatus " & fTpDado(10, 50, False, 0)
            sSql = sSql & "iphTotalPrevisto " & fTpDado(7, 0, False, 0)
            sSql = sSql & "iphTotalRepassado " & fTpDado(7, 0, False, 0)
            sSql = sSql & "iphTotalNaoConsignado " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_CONSIGALINX_INFORME_HEADER "
            sSql = sSql & "Primary Key(iphCodEmpresa, iphCompetencia, iphIdLote)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        End If
        '========================
        If Not fSeJaExisteTabela("CONSIGALINX_INFORME_DETALHE") Then
            mvarTitulo = "Criando CONSIGALINX_INFORME_DETALHE"
            sSql = "CREATE " & mTableComplemento & " TABLE CONSIGALINX_INFORME_DETALHE("
            sSql = sSql & "ipdIdLote " & fTpDado(10, 70, True, 0)
            sSql = sSql & "ipdCompetencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "ipdCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "ipdIdContrato " & fTpDado(10, 70, True, 0)
            sSql = sSql & "ipdIdParcela " & fTpDado(10, 70, True, 0)
            sSql = sSql & "ipdCPF " & fTpDado(10, 15, False, 0)
            sSql = sSql & "ipdValor " & fTpDado(7, 0, False, 0)
            sSql = sSql & "ipdStatus " & fTpDado(10, 70, False, 0)
            sSql = sSql & "ipdDataVencimento " & fTpDado(8, 0, False, 0)
            sSql = sSql & "ipdStatusDesconto " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ipdValorIncluidoNaFolha " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_CONSIGALINX_INFORME_DETALHE "
            sSql = sSql & "Primary Key(ipdCompetencia, ipdCodPessoa, ipdIdContrato)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        End If
        '========================
        If Not fSeJaExisteTabela("CONSIGALINX_INFORME_NOTIFICA") Then
            mvarTitulo = "Criando CONSIGALINX_INFORME_NOTIFICA"
            sSql = "CREATE " & mTableComplemento & " TABLE CONSIGALINX_INFORME_NOTIFICA("
            sSql = sSql & "ipnIdLote " & fTpDado(10, 70, True, 0)
            sSql = sSql & "ipnIdParcela " & fTpDado(10, 70, True, 0)
            sSql = sSql & "ipnStatus " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ipnEnviado " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_CONSIGALINX_INFORME_NOTIFIC "
            sSql = sSql & "Primary Key(ipnIdLote, ipnIdParcela)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        End If
        '========================

        sSql = String.Format("SELECT * FROM WEB_MENU_PORTAL WHERE wmpcodmenu = {0}", 4002)
        rs = mHdlADO.Execute(sSql, , 0)
        If rs.EOF Then
            ' The probe recordset is closed here because rs is about to be reused for the company
            ' list.
            sFechaRecordset769(rs)
            sSql = String.Format("INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES({0}, 'Consiga Linx')", 4002)
            Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 100)

            sSql = "SELECT empCodEmpresa FROM EMPRESA"
            rs = mHdlADO.Execute(sSql, , 0)
            Do While Not rs.EOF
                ' Each company gets its own settings row with wmcExibe set to 0. Single quotes in
                ' the company code are doubled so the value stays inside the SQL string literal.
                sSql = String.Format("INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('{0}', {1}, 0)", Replace(Convert.ToString(rs.Fields("empCodEmpresa").Value), "'", "''"), 4002)
                Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 100)
                rs.MoveNext()
            Loop
        End If

        '============================================================
        'Controle dos Serviços
        '============================================================
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 864"
        Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",864"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Executa(sSql, sTabAux, iPasso, mvarTitulo, xPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack864 = ""
TrataFim:
        ' rs holds whichever recordset was opened last, either the probe or the company list, and
        ' it is closed on every exit that passes through here.
        sFechaRecordset769(rs)
        oProg.CR_Termina()

        Exit Function

TrataErro:
        gTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                    "Processo: " & mvarTitulo & vbNewLine & _
                    sSql
        If VB6Methods.MsgBox6(gTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack864 = gTexto
        Resume TrataFim

    End Function

    Public Function fSvcPack865() As String

        ' Each stack entry records which return label ExecutaSql must jump back to. This emulates
        ' GoSub and Return with GoTo.
        Dim GoSubStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim mvarTitulo As String = ""
        Dim iPasso As Short
        Dim rs As ADODB.Recordset
        Dim iPosIni As Short
        Dim iPosFim As Short
        Dim vSql() As String
        Dim iCont As Short
        Dim xPercent As Double
        Dim gTexto As String = ""
        Dim sNomeTabela As String = ""
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #865"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iPasso = 0

        ' There are three progress units of about 33.3 points each. They match the ALTER, the
        ' DELETE and the INSERT, each of which moves iPasso forward by one inside ExecutaSql.
        xPercent = 100 / 3
        oProg.CR_SetProgresso("Verificação", 1 * xPercent)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mvarTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only pcaObjetivo1 is checked. If it already exists, none of the four columns are added
        ' and the step goes straight to the service row.
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObjetivo1") Then

            mvarTitulo = "Alterando PESSOA_CANDIDATO"
            ' sInc and sAP from InicializaVariaveis open the add-columns clause, and sFP at the
            ' end closes it.
            sSql = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            sSql = sSql & "pcaObjetivo1 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "pcaObjetivo2 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "pcaObjetivo3 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "pcaObjetivo4 " & fTpDado(10, 250, False, 4)
            sSql = sSql & sFP
            '==>Foi adicionado finalização da cláusula
            sSql = sSql
            ' Pushing 1 before the jump makes ExecutaSql return to RetornoExecuta1. The push has
            ' to come before the GoTo, or the shared block would raise error 3.
            GoSubStack.Push(1)
            GoTo ExecutaSql

        End If
RetornoExecuta1:

        '============================================================
        'Controle dos Serviços
        '============================================================
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 865"
        ' Pushing 2 makes ExecutaSql return to RetornoExecuta2, where the INSERT is built.
        GoSubStack.Push(2)
        GoTo ExecutaSql
RetornoExecuta2:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",865"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        ' Pushing 3 makes ExecutaSql return to RetornoExecuta3. From there the progress is set to
        ' 100% and the function exits before reaching the shared block.
        GoSubStack.Push(3)
        GoTo ExecutaSql
RetornoExecuta3:

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack865 = ""
TrataFim:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        gTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                    "Processo: " & mvarTitulo & vbNewLine & _
                    sSql
        If VB6Methods.MsgBox6(gTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack865 = gTexto
        Resume TrataFim

' The shared block is reached only through GoTo, because the code above it ends with Exit Function
' or Resume. It sends the statement to AtualizaPostgres and then runs it on mHdlADO.
ExecutaSql:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            ' For a CREATE TABLE statement, the table name is the text between the keyword and the
            ' first "(". For example, with "CREATE <c> TABLE T1(...", iPosIni is 1 and, with L as
            ' the keyword length, Mid takes iPosFim - 1 - L characters starting at 1 + L, which
            ' trims to "T1".
            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPosFim = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' iPasso counts the executed statements to drive the progress bar.
        iPasso = iPasso + 1
        iPosIni = oProg.CR_SetProgresso(mvarTitulo, iPasso * xPercent)
        VB6Methods.DoEvents6()

        ' An empty stack means the block was entered without a matching push. Error 3 then sends
        ' control to TrataErro instead of jumping back to an unknown label.
        If GoSubStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Popping removes the entry, so each push matches exactly one return. If a statement in
        ' the block failed and the user chose Resume Next, execution still reaches this point and
        ' returns to the caller's label.
        Select Case GoSubStack.Pop()
            Case 1
                GoTo RetornoExecuta1
            Case 2
                GoTo RetornoExecuta2
            Case 3
                GoTo RetornoExecuta3
        End Select
    End Function

End Module
