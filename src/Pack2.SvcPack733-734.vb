' Runs two schema update steps that share the oProg progress window; each returns an empty string
' on success or a message otherwise. fSvcPack733 creates WEB_SOLIC_ALTERACAO_HORARIO when it is
' absent. fSvcPack734 drops and recreates WEB_MENU_PORTAL, fills it with fixed rows plus rows
' chosen by fRetornaCst, and then calls fSvcPack740. Both use GoTo in place of subroutine calls: a
' step pushes a number onto a local Stack and jumps to the ExecutaSQL label. After the statement
' runs, the popped number selects the label to continue at. Column types come from fTpDado and the
' database kind from mClasseBD; the Oracle branch (1) also needs tablespace names before any DDL
' runs.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Partial Module Pack2
    ''' <summary>
    ''' Returns an empty string once the table exists or has been created, even when the user
    ''' continued past an error with Yes. It returns the tablespace message if gfTSStatus is False
    ''' after the prompt, or the TrataErro text if the user answers No.
    ''' </summary>
    Public Function fSvcPack733() As String
        On Error GoTo TrataErro

        Dim ssql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sTableName As String = ""
        Dim sNomeTabela As String = ""
        Dim sMsg As String = ""
        Dim iItem As Short
        Dim dVlrItem As Double
        Dim sTabela As String = ""
        ' Holds the return point for the ExecutaSQL block: a step pushes its number before jumping
        ' there, and the Select at the end pops it. Each push is matched by one pop before the
        ' next push, so the stack holds at most one entry.
        Dim stack As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 733"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        dVlrItem = 100
        ' iItem counts statements that reached the progress update after ExecutaSQL; with one
        ' statement here, the bar reads 1 * 100 = 100 after the CREATE as well.
        iItem = 0

        ' The first progress value is 100 (dVlrItem * 1). fSvcPack734 uses 100 / 86, so its
        ' statements stay within 100 before "Setando Versão" sets 100.
        oProg.CR_SetProgresso("Verificação", dVlrItem * 1)
        DoEvents6()

        'Verifica se informou as tablespaces caso ORACLE
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Set before the dialog so that an error raised while it is shown names this step in
            ' the TrataErro message.
            sTableName = "Solicitação Tablespaces"
            ' gfTSStatus is read right after Show returns, so it must hold the dialog's result by
            ' then.
            SPTablespace.Show(1, Nothing)
            ' Without tablespaces the function closes the progress window and returns before any
            ' DDL runs.
            If gfTSStatus = False Then
                fSvcPack733 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        If mClasseBD = 1 Then
        End If


        sTabela = "WEB_SOLIC_ALTERACAO_HORARIO"
        ' If the table already exists, no statement runs: control falls through to AtualizarVersao
        ' and the bar stays at the 100 set by Verificação.
        If Not fSeJaExisteTabela(sTabela) Then
            sTableName = "Criando " + sTabela
            ' No separator is added between the pieces here, so each fTpDado result sits directly
            ' before the next column name or the Constraint clause.
            ssql = "CREATE " + mTableComplemento + " TABLE " + sTabela + "("
            ssql = ssql & "sahCodPes " & fTpDado(4, 0, True, 0)
            ssql = ssql & "sahCodHorario " & fTpDado(10, 8, True, 0)
            ssql = ssql & "sahDataAlt " & fTpDado(8, 0, False, 0)
            ssql = ssql & "sahObservacao " & fTpDado(10, 250, False, 0)
            ssql = ssql & "sahStatus " & fTpDado(3, 0, False, 0)
            ssql = ssql & "sahDataRetorno " & fTpDado(8, 0, False, 0)
            ' The primary key allows one row per (sahCodPes, sahCodHorario) pair; the database
            ' rejects a repeated pair.
            ssql = ssql & "Constraint PK_" + sTabela + " "
            ssql = ssql & "Primary Key(sahCodPes, sahCodHorario)"
            ' On the Oracle branch the key index goes to gsTSINDEX inside the parentheses. The
            ' closing parenthesis comes before TABLESPACE, so gsTSDADOS applies to the table
            ' itself; other kinds just close the column list.
            If mClasseBD = 1 Then
                ssql = ssql & " USING INDEX TABLESPACE " + gsTSINDEX
                ssql = ssql & ") TABLESPACE " + gsTSDADOS
            Else
                ssql = ssql & ")"
            End If
            ' Push 1 so that, after ExecutaSQL, Case 1 sends control to AtualizarVersao.
            stack.Push(1)
            GoTo ExecutaSQL
        End If

AtualizarVersao:
        ' Reached after the CREATE and also directly when the table already existed; the empty
        ' return marks success for the caller.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack733 = ""

Final1:
        ' The normal path and a No answer in TrataErro both end here, so the progress window is
        ' closed in both cases.
        oProg.CR_Termina()

Final0:
        Exit Function

        '=== Tratamento de erro durante a alteração
TrataErro:
        ' The message joins the error number and description, the current sTableName step and the
        ' full statement text, so the failing command is visible to the user.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTableName & vbNewLine & ssql
        If MsgBox6(sMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the failing one. After a failed
            ' Execute, the Access check, the progress update and the stack pop still run, so the
            ' chain moves on as if the command had worked.
            Resume Next
        Else
            fSvcPack733 = sMsg
            ' On No, the error text becomes the return value, and Resume Final1 clears the error
            ' state before the progress window is closed.
            Resume Final1
        End If

        '=== Execução do comando declarado tanto para Access quanto o SQL Server
ExecutaSQL:
        ' AtualizaPostgres receives the statement before the SQL Server descriptions below are
        ' appended, so it gets only the CREATE text.
        AtualizaPostgres(ssql)
        If mClasseBD = 0 Then 'Access
        ElseIf mClasseBD = 1 Then 'Oracle
        Else
            ' When mClasseBD is 2, three sp_addextendedproperty calls are appended to the same
            ' batch. They attach MS_Description text to the table and to the sahCodPes and
            ' sahCodHorario columns, and run in the one Execute call with the CREATE.
            If mClasseBD = 2 Then
                ssql = ssql & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = 'guarda solic alt horario', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = '" & sTabela & "', @level2type = null, @level2name = null "
                ssql = ssql & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = 'codPessoa SolicitaDO', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = '" & sTabela & "', @level2type = N'COLUMN', @level2name = 'sahCodPes'; "
                ssql = ssql & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = 'codHorario a ser vinculado ao solicitaDO', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = '" & sTabela & "', @level2type = N'COLUMN', @level2name = 'sahCodHorario' "
            End If
        End If
        mHdlADO.Execute(ssql)

        If mClasseBD = 0 Then 'Se for Access e comando DDL
            ' Only a CREATE TABLE command gets the NOT NULL handling. On Access the inserts in
            ' fSvcPack734 skip this block.
            iPos1 = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 > 0 Then 'Seta SET NOT NULL
                ' Example: the prefix matches at position 1. With L as the prefix length, "(" sits
                ' at L + 29 because " WEB_SOLIC_ALTERACAO_HORARIO" is 28 characters. Mid takes
                ' those 28 characters from L + 1, and Trim yields WEB_SOLIC_ALTERACAO_HORARIO.
                iPos2 = InStr(ssql, "(")
                ' The name runs from the end of the CREATE prefix up to the first "(", so it follows
                ' the length of mTableComplemento.
                sNomeTabela = Trim(Mid(ssql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Progress advances after every statement that gets here, including one the user chose to
        ' continue past.
        iItem += 1
        iPos1 = oProg.CR_SetProgresso(sTableName, iItem * dVlrItem)
        DoEvents6()

        ' Entering ExecutaSQL without a pushed step raises error 3 into TrataErro, so Stack.Pop is
        ' never called on an empty stack.
        If stack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Case 1 is the only value pushed in this function, and it ends the chain at
        ' AtualizarVersao.
        Select Case stack.Pop
            Case 1
                GoTo AtualizarVersao
        End Select
    End Function

    ''' <summary>
    ''' Returns an empty string after the table is rebuilt and filled and fSvcPack740 has also
    ''' returned empty. Otherwise it returns the tablespace message, the text from fSvcPack740, or
    ''' the TrataErro text.
    ''' </summary>
    Public Function fSvcPack734() As String
        On Error GoTo TrataErro

        Dim ssql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sTableName As String = ""
        Dim sNomeTabela As String = ""
        Dim sMsg As String = ""
        Dim iItem As Short
        Dim dVlrItem As Double
        Dim sTabela As String = ""
        ' The same single-entry return stack as in fSvcPack733, but here the popped number picks
        ' one of many numeric labels.
        Dim stack As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 734"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each statement adds about 1.163. The CREATE plus the 79 fixed inserts bring the bar to
        ' 80 * 100 / 86 ≈ 93.0. The CST0003 rows raise that to 82 steps ≈ 95.3, and the CST0027
        ' rows to 84 steps ≈ 97.7.
        dVlrItem = 100 / 86
        iItem = 0

        oProg.CR_SetProgresso("Verificação", dVlrItem * 1)
        DoEvents6()

        'Verifica se informou as tablespaces caso ORACLE
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTableName = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack734 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        If mClasseBD = 1 Then
        End If


        sTabela = "WEB_MENU_PORTAL"
        ' The table is dropped and rebuilt whenever it is present, so earlier rows are discarded
        ' and the fixed codes below cannot collide with leftover keys on a rerun.
        If fSeJaExisteTabela(sTabela) Then
            mHdlADO.Execute("DROP TABLE " & sTabela)
        End If
        ' Normally true after the DROP. If the DROP failed and the user chose Yes, the table still
        ' exists, and the Else branch skips the CREATE and every insert, going straight to
        ' AtualizarVersao.
        If Not fSeJaExisteTabela(sTabela) Then
            sTableName = "Criando " + sTabela
            ssql = "CREATE " + mTableComplemento + " TABLE " + sTabela + "("
            ssql = ssql & "wmpCodMenu " & fTpDado(4, 0, True, 0)
            ' wmpNome allows 50 characters; the longest names inserted below are 37.
            ssql = ssql & "wmpNome " & fTpDado(10, 50, True, 0)
            ssql = ssql & "Constraint PK_" + sTabela + " "
            ssql = ssql & "Primary Key(wmpCodMenu)"
            If mClasseBD = 1 Then
                ssql = ssql & " USING INDEX TABLESPACE " + gsTSINDEX
                ssql = ssql & ") TABLESPACE " + gsTSDADOS
            Else
                ssql = ssql & ")"
            End If
            ' Push 1 so the dispatch after ExecutaSQL continues at label 30, the first insert.
            stack.Push(1)
            GoTo ExecutaSQL
        Else
            GoTo AtualizarVersao
        End If

30:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1000,'Pessoal') ;"
        ' Each insert pushes the number whose Case names the next label; here 2 leads to label 40.
        ' sTableName is not changed for the inserts, so the progress text and error messages show
        ' Criando WEB_MENU_PORTAL for all of them.
        stack.Push(2)
        GoTo ExecutaSQL

40:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1001,'Dados Pessoais') ;"
        stack.Push(3)
        GoTo ExecutaSQL

50:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1002,'Dados Funcionais') ;"
        stack.Push(4)
        GoTo ExecutaSQL

60:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1003,'Filiação') ;"
        stack.Push(5)
        GoTo ExecutaSQL

70:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1004,'Características Físicas') ;"
        stack.Push(6)
        GoTo ExecutaSQL

85:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1005,'Estrangeiro') ;"
        stack.Push(7)
        GoTo ExecutaSQL

90:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1007,'Minha Equipe') ;"
        stack.Push(8)
        GoTo ExecutaSQL

95:     ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1008,'Manut. Acesso do colaborador') ;"
        stack.Push(9)
        GoTo ExecutaSQL

100:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1009,'Extensão do Colaborador') ;"
        stack.Push(10)
        GoTo ExecutaSQL

105:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1010,'Encargos Atribuídos') ;"
        stack.Push(11)
        GoTo ExecutaSQL

110:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1011,'Ocorrências Disciplinares') ;"
        stack.Push(12)
        GoTo ExecutaSQL

120:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1013,'Atribuir Encargos') ;"
        stack.Push(13)
        GoTo ExecutaSQL

135:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2000,'Cargos e Salários') ;"
        stack.Push(14)
        GoTo ExecutaSQL

140:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2001,'Histórico') ;"
        ' Histórico appears under codes 2001 and 3001; only wmpCodMenu is the key, so the repeated
        ' name does not conflict.
        stack.Push(15)
        GoTo ExecutaSQL

145:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2002,'Descrição do Cargo') ;"
        stack.Push(16)
        GoTo ExecutaSQL

150:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2003,'Colaboradores por Faixa de Referência') ;"
        stack.Push(17)
        GoTo ExecutaSQL

155:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2004,'Faixas Salariais por Classe de Cargos') ;"
        stack.Push(18)
        GoTo ExecutaSQL

160:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(3000,'Férias') ;"
        stack.Push(19)
        GoTo ExecutaSQL

165:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(3001,'Histórico') ;"
        stack.Push(20)
        GoTo ExecutaSQL

170:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(3002,'Programação') ;"
        stack.Push(21)
        GoTo ExecutaSQL

180:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(4000,'Benefícios') ;"
        stack.Push(22)
        GoTo ExecutaSQL

185:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(4001,'Contratados') ;"
        stack.Push(23)
        GoTo ExecutaSQL

195:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(5000,'Emissão') ;"
        stack.Push(24)
        GoTo ExecutaSQL

200:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(5001,'Recibos de Pagamento') ;"
        stack.Push(25)
        GoTo ExecutaSQL

205:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(5002,'Comprovante de Rendimentos') ;"
        stack.Push(26)
        GoTo ExecutaSQL

210:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(5003,'Relação de Aniversariantes') ;"
        stack.Push(27)
        GoTo ExecutaSQL

230:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6000,'Currículo') ;"
        ' Label 230 pushes 29, not 28: the pushed values and the dispatch define the chain, not
        ' the order of the labels.
        stack.Push(29)
        GoTo ExecutaSQL

235:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6001,'Emissão Currículos') ;"
        stack.Push(30)
        GoTo ExecutaSQL

240:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6002,'Formação Escolar') ;"
        stack.Push(31)
        GoTo ExecutaSQL

245:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6003,'Cursos') ;"
        stack.Push(32)
        GoTo ExecutaSQL

250:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6004,'Experiências Profissionais') ;"
        stack.Push(33)
        GoTo ExecutaSQL

255:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6005,'Outras Experiências') ;"
        stack.Push(34)
        GoTo ExecutaSQL

275:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(7000,'Transferência') ;"
        stack.Push(35)
        GoTo ExecutaSQL

280:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(7001,'Interesses e Preferências') ;"
        stack.Push(36)
        GoTo ExecutaSQL

290:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(8000,'Treinamentos') ;"
        stack.Push(37)
        GoTo ExecutaSQL

295:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(8001,'Planejados e Realizados') ;"
        stack.Push(38)
        GoTo ExecutaSQL

300:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(9000,'Ponto Eletrônico') ;"
        stack.Push(39)
        GoTo ExecutaSQL

305:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(9001,'Meu Cartão Ponto') ;"
        stack.Push(40)
        GoTo ExecutaSQL

310:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(9002,'Meu Banco de Horas') ;"
        stack.Push(41)
        GoTo ExecutaSQL

315:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(9003,'Minhas Ocorrências do Ponto') ;"
        stack.Push(42)
        GoTo ExecutaSQL

325:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(10000,'Avaliação Desempenho') ;"
        stack.Push(43)
        GoTo ExecutaSQL

330:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(10001,'Avaliar') ;"
        stack.Push(44)
        GoTo ExecutaSQL

335:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(10002,'Editar Minhas Metas') ;"
        stack.Push(45)
        GoTo ExecutaSQL

340:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(11000,'Quadro de Pessoal') ;"
        stack.Push(46)
        GoTo ExecutaSQL

345:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(11001,'Vagas e Requisições') ;"
        stack.Push(47)
        GoTo ExecutaSQL

350:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(12000,'Indicadores') ;"
        stack.Push(48)
        GoTo ExecutaSQL

355:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(12001,'Afastamentos') ;"
        stack.Push(49)
        GoTo ExecutaSQL

360:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(12002,'Movimentação') ;"
        stack.Push(50)
        GoTo ExecutaSQL

365:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(12003,'Absenteísmo') ;"
        stack.Push(51)
        GoTo ExecutaSQL

370:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(12004,'Financeiro') ;"
        stack.Push(52)
        GoTo ExecutaSQL

380:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(13000,'Procedimentos e Políticas') ;"
        stack.Push(53)
        GoTo ExecutaSQL

385:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(13001,'Procedimentos') ;"
        stack.Push(54)
        GoTo ExecutaSQL

390:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(13002,'Políticas') ;"
        stack.Push(55)
        GoTo ExecutaSQL

400:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(14000,'Solicitações') ;"
        stack.Push(56)
        GoTo ExecutaSQL

405:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(14001,'Movimento de Pessoal') ;"
        stack.Push(57)
        GoTo ExecutaSQL

410:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(14002,'Rescisões') ;"
        stack.Push(58)
        GoTo ExecutaSQL

415:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(14003,'Alteração Salarial') ;"
        stack.Push(59)
        GoTo ExecutaSQL

420:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(15000,'Pesquisa de Clima') ;"
        stack.Push(60)
        GoTo ExecutaSQL

430:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(16000,'Relatórios Equipe') ;"
        stack.Push(61)
        GoTo ExecutaSQL

433:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(16001,'Programação de férias') ;"
        stack.Push(62)
        GoTo ExecutaSQL

437:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(16002,'Relação de funcionários') ;"
        stack.Push(63)
        GoTo ExecutaSQL

440:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(16003,'Situação das férias do colaborador') ;"
        stack.Push(64)
        GoTo ExecutaSQL

445:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(16004 ,'Vencimento de contrato de experiencia') ;"
        stack.Push(65)
        GoTo ExecutaSQL

460:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(50000,'Folha de Pagamento') ;"
        stack.Push(66)
        GoTo ExecutaSQL

465:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(50001,'Movimentos para Folha') ;"
        stack.Push(67)
        GoTo ExecutaSQL

470:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(50002,'Relatórios para conferência') ;"
        stack.Push(68)
        GoTo ExecutaSQL

500:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(94000,'Seleção de Empresa') ;"
        stack.Push(69)
        GoTo ExecutaSQL

505:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(95000,'Pendências') ;"
        stack.Push(70)
        GoTo ExecutaSQL

510:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(96000,'Troca Senha') ;"
        stack.Push(71)
        GoTo ExecutaSQL

515:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(97000,'Manual do Portal') ;"
        stack.Push(72)
        GoTo ExecutaSQL

520:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(98000,'Mapa do Site') ;"
        stack.Push(73)
        GoTo ExecutaSQL

525:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(99000,'Sair') ;"
        stack.Push(74)
        GoTo ExecutaSQL

530:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(10,'Férias') ;"
        ' Rows are not inserted in code order: codes 10 to 70 come after 99000, and 6008 after
        ' them.
        stack.Push(75)
        GoTo ExecutaSQL

535:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(20,'Contratos') ;"
        stack.Push(76)
        GoTo ExecutaSQL

540:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(30,'Val. de ponto') ;"
        stack.Push(77)
        GoTo ExecutaSQL

545:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(40,'Val. ponto Eq') ;"
        stack.Push(78)
        GoTo ExecutaSQL

550:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(50,'Vagas') ;"
        stack.Push(79)
        GoTo ExecutaSQL

555:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(70,'Proc. Seletivos') ;"
        stack.Push(80)
        GoTo ExecutaSQL

560:    ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6008,'Idiomas') ;"
        ' Push 81 leads to label 567, where fRetornaCst decides which extra rows are added.
        stack.Push(81)
        GoTo ExecutaSQL

567:    Select Case fRetornaCst()
            ' fRetornaCst is called once. CST0003 adds two rows and CST0027 adds four. Any other
            ' value falls past End Select to label 575 and on to AtualizarVersao with no extra
            ' rows.
            Case "CST0003"
                ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(1012,'Preferências Pessoais') ;"
                ' Push 82 returns to label 568 inside this same Case block.
                stack.Push(82)
                GoTo ExecutaSQL

568:            ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(9004,'Minha Valorização de Horas') ;"
                ' Push 83 maps straight to AtualizarVersao, so the CST0003 path ends without
                ' passing label 575.
                stack.Push(83)
                GoTo ExecutaSQL

            Case "CST0027"
569:            ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(2005,'Competências Organizacionais') ;"
                ' The CST0027 rows form the chain 569, 571, 572, 574 through pushes 84, 85 and 86.
                stack.Push(84)
                GoTo ExecutaSQL

571:            ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6006,'Histórico Profissional') ;"
                stack.Push(85)
                GoTo ExecutaSQL

572:            ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6007,'Divulgações e Palestras') ;"
                stack.Push(86)
                GoTo ExecutaSQL

574:            ssql = "insert into web_menu_portal(wmpcodmenu, wmpNome) values(6009,'Emissão Currículos - Modelo 2 ') ;"
                ' Push 88 leads to label 575, which only jumps to AtualizarVersao.
                stack.Push(88)
                GoTo ExecutaSQL
        End Select

575:    GoTo AtualizarVersao

AtualizarVersao:
        ' fSvcPack740 runs before the version step. A non-empty result becomes this function's
        ' return value and skips Setando Versão; an empty result lets the bar go to 100.
        fSvcPack734 = fSvcPack740()
        If fSvcPack734 <> "" Then GoTo Final1
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack734 = ""

Final1:
        ' Closes the progress window after fSvcPack740 returns, whatever its result, and after a
        ' No in TrataErro.
        oProg.CR_Termina()

Final0:
        Exit Function

        '=== Tratamento de erro durante a alteração
TrataErro:
        ' During the inserts, sTableName still reads Criando WEB_MENU_PORTAL, so the statement
        ' text in the message is what identifies the failing row.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTableName & vbNewLine & ssql
        If MsgBox6(sMsg + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' A Yes after a failed insert skips that row: Resume Next lands after Execute, the bar
            ' still advances and the next step is popped.
            Resume Next
        Else
            fSvcPack734 = sMsg
            Resume Final1
        End If

        '=== Execução do comando declarado tanto para Access quanto o SQL Server
ExecutaSQL:
        ' Unlike fSvcPack733, no SQL Server text is appended between the AtualizaPostgres call and
        ' Execute.
        AtualizaPostgres(ssql)

        mHdlADO.Execute(ssql)

        ' Only a CREATE TABLE command gets the NOT NULL handling. On Access the inserts skip
        ' this block.
        If mClasseBD = 0 Then 'Se for Access e comando DDL
            ' Example: "(" follows the prefix at L + 17, with L as the prefix length, since "
            ' WEB_MENU_PORTAL" is 16 characters. Mid returns those 16, and Trim yields
            ' WEB_MENU_PORTAL.
            iPos1 = InStr(ssql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 > 0 Then 'Seta SET NOT NULL
                iPos2 = InStr(ssql, "(")
                sNomeTabela = Trim(Mid(ssql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iItem += 1
        ' After the CREATE, iItem is 1 and the bar reads about 1.16, the value Verificação already
        ' showed; each insert then adds about 1.16.
        iPos1 = oProg.CR_SetProgresso(sTableName, iItem * dVlrItem)
        DoEvents6()


        If stack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Case n continues at the label after the step that pushed n. For example, label 210
        ' pushes 27 and Case 27 goes to 230.
        Select Case stack.Pop
            Case 1
                GoTo 30
            Case 2
                GoTo 40
            Case 3
                GoTo 50
            Case 4
                GoTo 60
            Case 5
                GoTo 70
            Case 6
                GoTo 85
            Case 7
                GoTo 90
            Case 8
                GoTo 95
            Case 9
                GoTo 100
            Case 10
                GoTo 105
            Case 11
                GoTo 110
            Case 12
                GoTo 120
            Case 13
                GoTo 135
            Case 14
                GoTo 140
            Case 15
                GoTo 145
            Case 16
                GoTo 150
            Case 17
                GoTo 155
            Case 18
                GoTo 160
            Case 19
                GoTo 165
            Case 20
                GoTo 170
            Case 21
                GoTo 180
            Case 22
                GoTo 185
            Case 23
                GoTo 195
            Case 24
                GoTo 200
            Case 25
                GoTo 205
            Case 26
                GoTo 210
            Case 27
                GoTo 230
            Case 28
                GoTo 230
            Case 29
                GoTo 235
            Case 30
                GoTo 240
            Case 31
                GoTo 245
            Case 32
                GoTo 250
            Case 33
                GoTo 255
            Case 34
                GoTo 275
            Case 35
                GoTo 280
            Case 36
                GoTo 290
            Case 37
                GoTo 295
            Case 38
                GoTo 300
            Case 39
                GoTo 305
            Case 40
                GoTo 310
            Case 41
                GoTo 315
            Case 42
                GoTo 325
            Case 43
                GoTo 330
            Case 44
                GoTo 335
            Case 45
                GoTo 340
            Case 46
                GoTo 345
            Case 47
                GoTo 350
            Case 48
                GoTo 355
            Case 49
                GoTo 360
            Case 50
                GoTo 365
            Case 51
                GoTo 370
            Case 52
                GoTo 380
            Case 53
                GoTo 385
            Case 54
                GoTo 390
            Case 55
                GoTo 400
            Case 56
                GoTo 405
            Case 57
                GoTo 410
            Case 58
                GoTo 415
            Case 59
                GoTo 420
            Case 60
                GoTo 430
            Case 61
                GoTo 433
            Case 62
                GoTo 437
            Case 63
                GoTo 440
            Case 64
                GoTo 445
            Case 65
                GoTo 460
            Case 66
                GoTo 465
            Case 67
                GoTo 470
            Case 68
                GoTo 500
            Case 69
                GoTo 505
            Case 70
                GoTo 510
            Case 71
                GoTo 515
            Case 72
                GoTo 520
            Case 73
                GoTo 525
            Case 74
                GoTo 530
            Case 75
                GoTo 535
            Case 76
                GoTo 540
            Case 77
                GoTo 545
            Case 78
                GoTo 550
            Case 79
                GoTo 555
            Case 80
                GoTo 560
            Case 81
                GoTo 567
            Case 82
                GoTo 568
            ' Case 83, pushed by the last CST0003 row, ends the chain at AtualizarVersao.
            Case 83
                GoTo AtualizarVersao
            Case 84
                GoTo 571
            Case 85
                GoTo 572
            Case 86
                GoTo 574
            Case 87
                GoTo 574
            Case 88
                GoTo 575
        End Select

    End Function
End Module
