' Two schema update routines, each returning an empty string on success or the text of the error
' that stopped it. fSvcPack820 creates the missing eLearning tables and moves rows from
' ELEARNING_SESSAO_CONTEUDO_TEXTO into ELEARNING_SESSAO_CONT_TEXTO, dropping the old table
' afterwards. It then adds course columns to TRN_CURSO and, when they are absent, seeds the
' eLearning portal menus. fSvcPack822 runs its statements through one shared execution block and
' keeps step numbers on a stack to know where to jump back. Both routines first set up the
' progress window oProg, ask for tablespaces when mClasseBD is 1 and none are set, and fill the
' ALTER fragments with InicializaVariaveis; On Error then sends any failure to a prompt that can
' resume at the next statement.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ''' <summary>
    ''' Each CREATE is guarded by fSeJaExisteTabela and the ALTER by fSeJaExisteColuna, so a second
    ''' run skips work already done. Every statement goes through Executa with the current sProcesso
    ''' as its label.
    ''' </summary>
    Public Function fSvcPack820() As String
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim sDescricao As String = ""
        Dim sErro As String = ""
        Dim iErro As Short
        Dim dPercentual As Double
        
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim rsAux As ADODB.Recordset
        ' Set only by TrataErro when a failure happens while sProcesso still holds the copy label;
        ' it is read just before the old table would be dropped.
        Dim bFalhaCopia As Boolean = False
        
        On Error GoTo TrataErro
        
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 820"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Executa caps the count at 100 (its last argument), so a step of 1 keeps the value within
        ' 100 however many rows and companies are processed.
        dPercentual = 1
        iErro = 0
        
        oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        DoEvents6()

        ' With mClasseBD 1 the CREATE statements append tablespace clauses, so both names must be
        ' known first. SPTablespace is shown and gfTSStatus afterwards tells whether they were
        ' supplied; on False the function closes the progress window and returns that message.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack820 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        
        ' Fills sAlt, sInc, sAP and sFP, which wrap the column list of each ALTER TABLE below; it
        ' has to run before the first ALTER is built.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        
        ' ELEARNING_SESSAO - Inicio
        If Not fSeJaExisteTabela("ELEARNING_SESSAO") Then
            sProcesso = "Criando ELEARNING_SESSAO"
            ' The statement is built as text: fTpDado supplies what follows each column name, and
            ' the primary key clause closes the list. For mClasseBD 1 the parenthesis closes after
            ' USING INDEX TABLESPACE, so the key index goes to gsTSINDEX and the table to
            ' gsTSDADOS; other classes just close the parenthesis.
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_SESSAO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3, , True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "Titulo " & fTpDado(10, 250)
            sSQL = sSQL & "ConteudoVideo " & fTpDado(10, 250, False)
            sSQL = sSQL & "Posicao " & fTpDado(3)
            sSQL = sSQL & "Constraint PK_ELEARNING_SESSAO "
            sSQL = sSQL & "Primary Key(CodEmpresa, CodSessao, CodCurso)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        ' ELEARNING_SESSAO_CONT_TEXTO - Inicio
        If Not fSeJaExisteTabela("ELEARNING_SESSAO_CONT_TEXTO") Then
            sProcesso = "Criando ELEARNING_SESSAO_CONT_TEXTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_SESSAO_CONT_TEXTO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3, , True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, , True)
            sSQL = sSQL & "Conteudo " & fTpDado(10, 250, False)
            sSQL = sSQL & "Constraint PK_ELRN_SESSAO_CONTEUDO_TEXTO "
            sSQL = sSQL & "Primary Key(CodEmpresa, CodSessao, CodCurso, NroSequencial)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim
        
        If fSeJaExisteTabela("ELEARNING_SESSAO_CONTEUDO_TEXTO") Then
            ' Runs only while the old table still exists; because a clean copy ends by dropping
            ' it, later runs skip this whole block.
            sProcesso = "Movendo dados para ELEARNING_SESSAO_CONT_TEXTO"
            sSQL = "SELECT * FROM ELEARNING_SESSAO_CONTEUDO_TEXTO "
            ' Ordering by the target's full primary key inserts the rows in key order.
            sSQL = sSQL & " ORDER BY CodEmpresa ASC, CodSessao ASC, CodCurso ASC, NroSequencial ASC "
            rsAux = mHdlADO.Execute(sSQL, , 0)
            Do While Not rsAux.EOF
                sSQL = "INSERT INTO ELEARNING_SESSAO_CONT_TEXTO ("
                sSQL = sSQL & "CodEmpresa, CodSessao, CodCurso, NroSequencial, Conteudo"
                sSQL = sSQL & ") values ("
                ' Text fields are turned into strings with & "" and each single quote is doubled
                ' so the value can sit inside an SQL literal, e.g. a Conteudo of it's goes in as
                ' 'it''s'. CodSessao and NroSequencial are appended unquoted, as numbers.
                sSQL = sSQL & "'" & Replace(rsAux.Fields("CodEmpresa").Value & "", "'", "''") & "', "
                sSQL = sSQL & rsAux.Fields("CodSessao").Value & ", '"
                sSQL = sSQL & Replace(rsAux.Fields("CodCurso").Value & "", "'", "''") & "', "
                sSQL = sSQL & rsAux.Fields("NroSequencial").Value & ", '"
                sSQL = sSQL & Replace(rsAux.Fields("Conteudo").Value & "", "'", "''") & "') "
                ' One INSERT per source row. If Executa raises and the user chooses to continue,
                ' Resume Next lands on MoveNext, so the remaining rows are still copied.
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
                rsAux.MoveNext()
            Loop
            rsAux.Close()
            ' The drop runs only after every row has been sent to Executa. If any step of the
            ' copy failed, the old table is kept.
            If Not bFalhaCopia Then
                sSQL = "DROP TABLE ELEARNING_SESSAO_CONTEUDO_TEXTO"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
            End If
        End If
        
        ' ELEARNING_QUESTAO - Inicio
        If Not fSeJaExisteTabela("ELEARNING_QUESTAO") Then
            sProcesso = "Criando ELEARNING_QUESTAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_QUESTAO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodQuestao " & fTpDado(3, , True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3, , True)
            sSQL = sSQL & "Titulo " & fTpDado(10, 250)
            sSQL = sSQL & "Conteudo " & fTpDado(10, 250)
            sSQL = sSQL & "Constraint PK_ELEARNING_QUESTAO "
            sSQL = sSQL & "Primary Key(CodEmpresa, CodQuestao, CodCurso, CodSessao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " Using INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        ' ELEARNING_QUESTAO_RESP - Inicio
        If Not fSeJaExisteTabela("ELEARNING_QUESTAO_RESP") Then
            sProcesso = "Criando ELEARNING_QUESTAO_RESP"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_QUESTAO_RESP ("
            sSQL = sSQL & "CodQuestaoResp " & fTpDado(3, , True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3, , True)
            sSQL = sSQL & "CodQuestao " & fTpDado(3, , True)
            sSQL = sSQL & "Conteudo " & fTpDado(10, 250)
            sSQL = sSQL & "Correta " & fTpDado(3)
            sSQL = sSQL & "Constraint PK_ELEARNING_QUESTAO_RESP "
            sSQL = sSQL & "Primary Key(CodQuestaoResp, CodEmpresa, CodCurso, CodSessao, CodQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " Using INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        ' ELEARNING_SESSAO_USUARIO - Inicio
        If Not fSeJaExisteTabela("ELEARNING_SESSAO_USUARIO") Then
            sProcesso = "Criando ELEARNING_SESSAO_USUARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_SESSAO_USUARIO ("
            sSQL = sSQL & "CodSessaoUsuario " & fTpDado(3, , True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodEvento " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3, , True)
            sSQL = sSQL & "CodUsuario " & fTpDado(10, 10, True)
            sSQL = sSQL & "Finalizado " & fTpDado(3)
            sSQL = sSQL & "ProgressoVideo " & fTpDado(10, 10, False)
            sSQL = sSQL & "Constraint PK_ELEARNING_SESSAO_USUARIO "
            sSQL = sSQL & "Primary Key(CodSessaoUsuario, CodEmpresa, CodCurso, CodEvento, CodSessao, CodUsuario)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " Using INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        ' ELEARNING_QUESTAO_RESP_USUARIO - Inicio
        If Not fSeJaExisteTabela("ELEARNING_QUESTAO_RESP_USUARIO") Then
            sProcesso = "Criando ELEARNING_QUESTAO_RESP_USUARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_QUESTAO_RESP_USUARIO ("
            sSQL = sSQL & "CodQuestaoUsuarioResp " & fTpDado(3, , True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodEvento " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodUsuario " & fTpDado(10, 10, True)
            sSQL = sSQL & "CodSessao " & fTpDado(3)
            sSQL = sSQL & "CodQuestao " & fTpDado(3, , True)
            sSQL = sSQL & "CodQuestaoResp " & fTpDado(3)
            sSQL = sSQL & "Constraint PK_ELRN_QUESTAO_RESP_USUARIO "
            sSQL = sSQL & "Primary Key(CodQuestaoUsuarioResp, CodEmpresa, CodCurso, CodEvento, CodUsuario, CodQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " Using INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        ' ELEARNING_PROVA_FINAL - Inicio
        If Not fSeJaExisteTabela("ELEARNING_PROVA_FINAL") Then
            sProcesso = "Criando ELEARNING_PROVA_FINAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE  ELEARNING_PROVA_FINAL ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodEvento " & fTpDado(10, 8, True)
            sSQL = sSQL & "CodUsuario " & fTpDado(10, 10, True)
            sSQL = sSQL & "Tentativa " & fTpDado(3)
            sSQL = sSQL & "Nota " & fTpDado(7)
            sSQL = sSQL & "DataInicio " & fTpDado(8, , False)
            sSQL = sSQL & "HoraInicio " & fTpDado(10, 8, False)
            sSQL = sSQL & "DataFim " & fTpDado(8, , False)
            sSQL = sSQL & "HoraFim " & fTpDado(10, 8, False)
            sSQL = sSQL & "Aprovado " & fTpDado(3)
            sSQL = sSQL & "Reprovado " & fTpDado(3)
            sSQL = sSQL & "Constraint PK_ELEARNING_PROVA_FINAL "
            sSQL = sSQL & "Primary Key(CodEmpresa, CodCurso, CodEvento, CodUsuario)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " Using INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim
        
        ' Alterando TRN_CURSO - Inicio
        If Not fSeJaExisteColuna("TRN_CURSO", "TentativasProvaFinal") Then
            ' Only TentativasProvaFinal is checked, yet the statement adds five columns in one
            ' ALTER between sAP and sFP; if that column already exists, none of the five are sent.
            sProcesso = "Alterando TRN_CURSO"
            sSQL = "ALTER TABLE TRN_CURSO" & sInc & sAP
            sSQL = sSQL & "CursoOnline " & fTpDado(3, , False, 3)
            sSQL = sSQL & "ProvaFinal " & fTpDado(3, , False, 3)
            sSQL = sSQL & "TentativasProvaFinal " & fTpDado(3, , False, 3)
            sSQL = sSQL & "TempoProvaFinal " & fTpDado(3, , False, 3)
            sSQL = sSQL & "NotaProvaFinal " & fTpDado(10, 2, False, 2)
            sSQL = sSQL & sFP
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
        End If
        ' --- Fim

        'Sincronizar menus do eLearning
        sSQL = "SELECT * FROM WEB_MENU_PORTAL "
        sSQL = sSQL & " WHERE wmpcodmenu = 17000"
        rsAux = mHdlADO.Execute(sSQL, , 0)
        
        ' Menu 17000 stands for the whole eLearning set: the six menus 17000 to 17005 and their
        ' per-company settings are inserted only when it is missing.
        If rsAux.EOF Then
            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17000, 'eLearning')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
            
            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17001, 'Cursos')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
            
            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17002, 'Eventos')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)
            
            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17003, 'Sessões')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17004, 'Colaboradores')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

            sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(17005, 'Meus Cursos')"
            Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

            ' Company codes are gathered into Codigos first, so rsFx is closed before the
            ' per-company inserts run. flgcodigos is both the next index and the count, and ReDim
            ' Preserve grows the array by one per row. With no companies the array stays empty and
            ' the loop below does nothing.
            Dim rsFx As ADODB.Recordset
            Dim flgcodigos As Short = 0
            Dim Codigos() As String = {}
            sSQL = "SELECT empCodEmpresa FROM EMPRESA"
            rsFx = mHdlADO.Execute(sSQL, , 0)
            Dim codigo
            Do While Not rsFx.EOF
                ReDim Preserve Codigos(flgcodigos)
                Codigos(flgcodigos) = Replace(rsFx.Fields("empCodEmpresa").Value, "'", "''")
                flgcodigos += 1   'Conta quantos códigos tem
                rsFx.MoveNext()
            Loop
            rsFx.Close()
            sSQL = ""
            ' Six config rows per company, each with wmcExibe 1; for example, three companies give
            ' 18 rows here on top of the six menu rows above. Quotes in the codes were already
            ' doubled when they were collected.
            For Each codigo In Codigos
                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17000, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17001, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17002, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17003, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17004, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

                sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('" & codigo & "', 17005, 1)"
                Call Executa(sSQL, sDescricao, iErro, sProcesso, dPercentual, 100)

            Next
        End If
        ' Closes the recordset opened for the 17000 check on both branches.
        sFechaRecordset769(rsAux)

        fSvcPack820 = ""
FimFuncao:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The message carries the error number, description, current step label and the last SQL
        ' text. Yes resumes at the statement after the one that failed; No returns the message as
        ' the result and still closes the progress window at FimFuncao.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' The match is on the exact label set before the copy, so the two strings must stay
        ' identical; the flag stops the drop of the old table.
        If sProcesso = "Movendo dados para ELEARNING_SESSAO_CONT_TEXTO" Then bFalhaCopia = True
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack820 = sErro
        Resume FimFuncao
    End Function
    
    ''' <summary>
    ''' Each step builds sSQL, pushes its own number on Stack_Versao820 and jumps to Proximo_Passo.
    ''' That block executes the statement, advances the bar, pops the number and jumps to the label
    ''' of the following step, so the stack acts as a return address holding one entry per pass.
    ''' </summary>
    Public Function fSvcPack822() As String
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iErro As Short
        Dim dPercentual As Double
        Dim sNomeTabela As String = ""
        Dim iInicio, iFim As Short
        Dim sErro As String = ""
        
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim Stack_Versao820 As New Stack(Of Integer)

        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #822"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Four steps run through Proximo_Passo, each one a quarter of the total.
        dPercentual = 100 / 4
        iErro = 0

        oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack822 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' When the column already exists, control falls through to AlterarEsoS1000 without passing
        ' Proximo_Passo, so iErro is not incremented for this step.
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "ValorDepRecursais") Then
            sProcesso = "Alterando CPJ_PROCESSO"
            sSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            sSQL = sSQL & "ValorDepRecursais " & fTpDado(7, , False, 4)
            sSQL = sSQL & sFP
            Stack_Versao820.Push(1)
            GoTo Proximo_Passo
        End If

AlterarEsoS1000:
        If Not fSeJaExisteColuna("ESO_S1000_TAB_EMPREGADOR", "indPorte") Then
            sProcesso = "Alterando ESO_S1000_TAB_EMPREGADOR"
            sSQL = "ALTER TABLE ESO_S1000_TAB_EMPREGADOR" & sInc & sAP
            sSQL = sSQL & "indPorte " & fTpDado(10, 1, False, 4)
            sSQL = sSQL & sFP
            Stack_Versao820.Push(2)
            GoTo Proximo_Passo
        End If

ExcluirControleServico:
        ' Deleting first keeps a rerun from leaving two control rows for service 822. This step
        ' and the insert run on every call, unlike the two column steps.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 822"
        Stack_Versao820.Push(3)
        GoTo Proximo_Passo
InserirControleServico:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",822"
        ' Today's date is formatted with Format6, then passed with mClasseBD through
        ' CR_fFormatDataEdit before being appended. With no column list, the three values must
        ' match the table's columns in order.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Stack_Versao820.Push(4)
        GoTo Proximo_Passo

FinalizarVersao820:
        ' Sets the bar to 100 whatever iErro reached, since skipped column steps leave it short of
        ' 4 × 25.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack822 = ""
FimFuncao:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack822 = sErro
        Resume FimFuncao
Proximo_Passo:
        ' Placed after TrataErro's Resume, so it is entered only by a step's GoTo.
        ' AtualizaPostgres receives the statement before mHdlADO.Execute runs it.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        '-- atualiza a lista dos campos que não sao permitidos receberem string de tamanho 0
        If mClasseBD = 0 Then
            ' For mClasseBD 0, the table name of a CREATE TABLE is cut out between the keyword and
            ' the first "(" and passed to sSetPermiteStrNula. With mTableComplemento "X", in
            ' "CREATE X TABLE FOO (" the 14-character keyword starts at 1 and "(" is at 20, so Mid
            ' takes 5 characters from 15, " FOO ", trimmed to FOO. The steps here issue only
            ' ALTER, DELETE and INSERT, so InStr gives 0 and the call is skipped.
            iInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iInicio Then
                iFim = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iInicio + Len("CREATE " & mTableComplemento & " TABLE"), iFim - iInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' iErro counts the steps executed here; with dPercentual at 25 the bar reads 25, 50, 75
        ' and 100 when all four run. The return value of CR_SetProgresso is stored in iInicio,
        ' which is overwritten before its next use.
        iErro = iErro + 1
        iInicio = oProg.CR_SetProgresso(sProcesso, iErro * dPercentual)
        DoEvents6()
        ' Reaching this point with an empty stack raises error 3 and goes to TrataErro instead of
        ' popping an empty stack.
        If Stack_Versao820.Count = 0 Then Err.Raise(3)
        ' The popped number picks the label of the step after the one just run; 4 ends the chain
        ' at FinalizarVersao820.
        Select Case Stack_Versao820.Pop()
            Case 1
                GoTo AlterarEsoS1000
            Case 2
                GoTo ExcluirControleServico
            Case 3
                GoTo InserirControleServico
            Case 4
                GoTo FinalizarVersao820
        End Select

    End Function
End Module
