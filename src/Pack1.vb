' Applies two schema update steps to the database, each returning an empty string when it
' completes and a message otherwise. fSvcPack546 creates up to nine WFH_ tables and fSvcPack547
' adds one column, each skipping objects that already exist, so a rerun builds only what is
' missing. Both build SQL text with fTpDado, add tablespace clauses when mClasseBD is 1, and pass
' each statement to Executa, which runs it, records new table names when mClasseBD is 0, and
' advances the shared progress window oProg. Each step configures oProg first and calls
' oProg.CR_Termina on its way out.
Imports VBLibrary

Partial Module Pack1

    ' fTpDado's last argument (pVirg): 4 gives the nullability only, for the single column of an ALTER ... ADD.
    Private Enum TpObrigatoriedade
        Complemento = 4
    End Enum

    ''' <summary>
    ''' Runs one statement and then updates the progress display. Cont is the caller's running
    ''' count, passed by reference so each call advances it. ContLimite, when above zero, caps Cont,
    ''' so progress cannot go past ContLimite * Perc. sTabAux is set only for a CREATE TABLE when
    ''' mClasseBD is 0; otherwise it keeps its previous value.
    ''' </summary>
    Private Sub Executa(ByVal Sql As String, ByRef sTabAux As String, ByRef Cont As Short, ByRef sProcesso As String, _
                        ByRef Perc As Double, ByVal ContLimite As Short)

        Dim iPos1 As Short
        Dim iPos2 As Short

        iPos1 = 0

        ' Executa has no error handler, so if either call raises an error the rest of this method
        ' is skipped and the caller's TrataErro runs; Cont is then not advanced for the failed
        ' statement.
        AtualizaPostgres(Sql)
        mHdlADO.Execute(Sql)

        If mClasseBD = 0 Then

            ' The marker is the prefix the callers use to start each CREATE statement, so an ALTER
            ' does not match; InStr then returns 0, which the If treats as false.
            iPos1 = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then

                iPos2 = InStr(Sql, "(")

                ' Takes the text between the end of the marker and the first parenthesis as the
                ' table name. With the marker at position 1, length L, and "(" at position P, Mid
                ' starts at L+1 and takes P-1-L characters, so "... TABLE WFH_PRIVILEGIO (" yields
                ' " WFH_PRIVILEGIO ", which Trim reduces to "WFH_PRIVILEGIO".
                sTabAux = Trim(Mid(Sql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabAux)
            End If
        End If

        Cont = Cont + 1
        ' A ContLimite of 0 or less leaves Cont uncapped.
        If ContLimite > 0 Then
            If Cont > ContLimite Then
                Cont = ContLimite
            End If
        End If

        ' Progress is Cont * Perc. Callers set Perc to 100 divided by the number of statements they
        ' can run, so the value stays within 100.
        iPos1 = oProg.CR_SetProgresso(sProcesso, Cont * Perc)
        ' Lets pending window messages be processed so the progress display can repaint before the
        ' caller builds its next statement.
        VB6Methods.DoEvents6()

    End Sub


    '546()
    Function fSvcPack546()

        ' fSvcPack546 returns an empty string when it reaches the end. It returns "Tablespaces não
        ' informadas!" when gfTSStatus is false after the prompt, and the formatted error text
        ' when the user stops after an error. The function declares no return type, so these
        ' strings come back as Object.
        Dim Sql As String
        Dim iPos1 As Short, iPos2 As Short
        Dim sTabAux As String
        Dim sErro As String
        Dim sProcesso As String
        Dim Cont As Short
        Dim Perc As Double

        Dim sInc As String
        Dim sAP As String
        Dim sAlt As String
        Dim sFP As String

        ' From here on, any runtime error jumps to TrataErro, including one raised inside Executa.
        On Error GoTo TrataErro

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 546"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' There are nine tables, so each executed statement adds 100/9 ≈ 11.11; after the third
        ' executed statement Executa reports 33.33. Skipped tables add nothing, so if the first
        ' two already exist the third table reports only 11.11.
        Perc = 100 / 9

        Cont = 0

        ' Shows one step's share before any statement runs; Executa's first report uses the same
        ' value when Cont becomes 1.
        oProg.CR_SetProgresso("Verificação", Perc * 1)
        VB6Methods.DoEvents6()

        ' Tablespace names are needed only for mClasseBD 1, where each CREATE below appends them.
        ' SPTablespace is shown modally, and the code after it reads only gfTSStatus to decide
        ' whether to go on.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack546 = "Tablespaces não informadas!"
                ' Jumping to TerminaOk closes the progress window without creating anything.
                GoTo TerminaOk
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Each table is created only when fSeJaExisteTabela reports it missing, so rerunning the
        ' step after a partial failure creates only the remaining tables.
        If Not fSeJaExisteTabela("WFH_APROVADOR") Then
            sProcesso = "Criando WFH_APROVADOR"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_APROVADOR ("
            ' In each table below, the third fTpDado argument is True exactly for the columns
            ' named in that table's Primary Key clause. Column texts are appended with no
            ' separator added here, including before the Constraint clause.
            Sql = Sql & "CodPessoa " & fTpDado(4, 0, True, 0)
            Sql = Sql & "Descricao " & fTpDado(10, 50, False, 0)
            Sql = Sql & "Constraint PK_WF_APROVADOR "
            Sql = Sql & "Primary Key(CodPessoa) "
            ' For mClasseBD 1 the primary key index goes to gsTSINDEX and the table to gsTSDADOS.
            ' The index clause has to come before the closing parenthesis and the table clause
            ' after it.
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            ' The last argument is this table's position among the nine, and Executa uses it to
            ' cap Cont; the next calls pass 2 through 9.
            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 1)
        End If

        If Not fSeJaExisteTabela("WFH_APROVADOR_PRIVILEGIO") Then
            sProcesso = "Criando WFH_APROVADOR_PRIVILEGIO"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_APROVADOR_PRIVILEGIO ("
            Sql = Sql & "CodPessoa " & fTpDado(4, 0, True, 0)
            Sql = Sql & "CodPrivilegio " & fTpDado(4, 0, True, 0)
            Sql = Sql & "Constraint PK_WF_APROV_PRIV "
            Sql = Sql & "Primary Key(CodPessoa,CodPrivilegio) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 2)
        End If

        If Not fSeJaExisteTabela("WFH_EMPRESA_ESTRUTURA") Then
            sProcesso = "Criando WFH_EMPRESA_ESTRUTURA"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_EMPRESA_ESTRUTURA ("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Sql = Sql & "CodEstrutura " & fTpDado(10, 15, True, 0)
            Sql = Sql & "CodEstruturaPai " & fTpDado(10, 15, False, 0)
            Sql = Sql & "Nivel " & fTpDado(3, 0, False, 0)
            Sql = Sql & "Ordenacao " & fTpDado(3, 0, False, 0)
            Sql = Sql & "Denominacao " & fTpDado(10, 70, False, 0)
            Sql = Sql & "CodPessoaChefia " & fTpDado(4, 0, False, 0)
            Sql = Sql & "Desabilitado " & fTpDado(3, 0, False, 0)
            Sql = Sql & "Constraint PK_WF_EMP_ESTRUTURA "
            Sql = Sql & "Primary Key(CodEmpresa,CodEstrutura) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 3)
        End If

        If Not fSeJaExisteTabela("WFH_EMPRESA_ESTRUTURA_APROVADOR") Then
            sProcesso = "Criando WFH_EMPRESA_ESTRUTURA_APROVADOR"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_EMPRESA_ESTRUTURA_APROVADOR ("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Sql = Sql & "CodEstrutura " & fTpDado(10, 15, True, 0)
            Sql = Sql & "CodAprovador " & fTpDado(4, 0, True, 0)
            Sql = Sql & "Constraint PK_WF_EMPESTR_APROV "
            Sql = Sql & "Primary Key(CodEmpresa,CodEstrutura,CodAprovador) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 4)
        End If

        If Not fSeJaExisteTabela("WFH_EMPRESA_ESTRUTURA_LOTACAO") Then
            sProcesso = "Criando WFH_EMPRESA_ESTRUTURA_LOTACAO"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_EMPRESA_ESTRUTURA_LOTACAO ("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Sql = Sql & "CodEstrutura " & fTpDado(10, 15, True, 0)
            Sql = Sql & "NroFilial " & fTpDado(3, 0, False, 0)
            Sql = Sql & "CodEmpLotacao " & fTpDado(10, 3, False, 0)
            Sql = Sql & "CodLotacao " & fTpDado(10, 17, False, 0)
            Sql = Sql & "Constraint PK_WF_EMPESTR_LOTAC "
            ' The key is CodEmpresa and CodEstrutura alone, so this table holds at most one row
            ' per structure entry.
            Sql = Sql & "Primary Key(CodEmpresa,CodEstrutura) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 5)
        End If

        If Not fSeJaExisteTabela("WFH_EMPRESA_ESTRUTURA_NIVEL") Then
            sProcesso = "Criando WFH_EMPRESA_ESTRUTURA_NIVEL"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_EMPRESA_ESTRUTURA_NIVEL ("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Sql = Sql & "CodNivel " & fTpDado(3, 0, True, 0)
            Sql = Sql & "Denominacao " & fTpDado(10, 50, False, 0)
            Sql = Sql & "Constraint PK_WF_EMPESTR_NIVEL "
            Sql = Sql & "Primary Key(CodEmpresa,CodNivel) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 6)
        End If

        If Not fSeJaExisteTabela("WFH_HIST_PESSOA_POSICAO") Then
            sProcesso = "Criando WFH_HIST_PESSOA_POSICAO"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_HIST_PESSOA_POSICAO ("
            Sql = Sql & "CodPessoa " & fTpDado(4, 0, True, 0)
            Sql = Sql & "DataAlteracao " & fTpDado(8, 0, True, 0)
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, False, 0)
            Sql = Sql & "CodEstrutura " & fTpDado(10, 15, False, 0)
            Sql = Sql & "Constraint PK_WF_HIST_POSICAO "
            ' DataAlteracao is part of the key, so each person can have one row per date.
            Sql = Sql & "Primary Key(CodPessoa,DataAlteracao) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 7)
        End If

        If Not fSeJaExisteTabela("WFH_PRIVILEGIO") Then
            sProcesso = "Criando WFH_PRIVILEGIO"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_PRIVILEGIO ("
            Sql = Sql & "CodPrivilegio " & fTpDado(4, 0, True, 0)
            Sql = Sql & "Descricao " & fTpDado(10, 70, False, 0)
            Sql = Sql & "Constraint PK_WF_PRIVILEGIO "
            Sql = Sql & "Primary Key(CodPrivilegio) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 8)
        End If

        If Not fSeJaExisteTabela("WFH_RES_VAGA") Then
            sProcesso = "Criando WFH_RES_VAGA"
            Sql = "CREATE " & mTableComplemento & " TABLE WFH_RES_VAGA ("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            Sql = Sql & "CodVaga " & fTpDado(4, 0, True, 0)
            Sql = Sql & "CodEstrutura " & fTpDado(10, 15, False, 0)
            Sql = Sql & "TipoVaga " & fTpDado(3, 0, False, 0)
            Sql = Sql & "OrigemRequisicao " & fTpDado(3, 0, False, 0)
            Sql = Sql & "CodRequisitante " & fTpDado(4, 0, False, 0)
            Sql = Sql & "DataRequisicao " & fTpDado(8, 0, False, 0)
            Sql = Sql & "CodCargo " & fTpDado(10, 8, False, 0)
            Sql = Sql & "Salario " & fTpDado(7, 0, False, 0)
            Sql = Sql & "Turno " & fTpDado(3, 0, False, 0)
            Sql = Sql & "TipoSalario " & fTpDado(10, 1, False, 0)
            Sql = Sql & "CodHorario " & fTpDado(10, 8, False, 0)
            Sql = Sql & "PrivilegioRequerido " & fTpDado(4, 0, False, 0)
            Sql = Sql & "Observacao " & fTpDado(10, 255, False, 0)
            Sql = Sql & "CodAprovador " & fTpDado(4, 0, False, 0)
            Sql = Sql & "DataAprovacao " & fTpDado(8, 0, False, 0)
            Sql = Sql & "Status " & fTpDado(3, 0, False, 0)
            Sql = Sql & "Constraint PK_WF_RES_VAGA "
            Sql = Sql & "Primary Key(CodEmpresa,CodVaga) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If

            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 9)
        End If

        ' Sets 100 however many tables were created, so a run that finds all nine tables goes
        ' straight from the first share to complete.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack546 = ""


TerminaOk:
        oProg.CR_Termina()
        Exit Function

TrataErro:

        ' Sql and sProcesso still hold the last values assigned. If the error came from a later
        ' existence check, before they were reassigned, they belong to an earlier table.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                Sql

        ' Yes resumes at the statement after the one that failed. For a failed Executa call, that
        ' is the next table's existence check, with Cont unchanged. No returns the error text and
        ' still closes the progress window through TerminaOk.
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack546 = sErro
            Resume TerminaOk
        End If

    End Function

    '547()
    Function fSvcPack547()

        ' fSvcPack547 follows the same flow as fSvcPack546 with a single statement; its return
        ' values and error handling match.
        Dim Sql As String
        Dim iPos1 As Short, iPos2 As Short
        Dim sTabAux As String
        Dim sErro As String
        Dim sProcesso As String
        Dim Cont As Short
        Dim Perc As Double

        Dim sInc As String
        Dim sAP As String
        Dim sAlt As String
        Dim sFP As String

        On Error GoTo TrataErro

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 547"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' There is only one statement, so its execution reports 100.
        Perc = 100

        Cont = 0

        oProg.CR_SetProgresso("Verificação", Perc * 1)
        VB6Methods.DoEvents6()

        ' The same tablespace check as in fSvcPack546 runs before any change is made.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack547 = "Tablespaces não informadas!"
                ' This exit closes the progress window directly instead of going through
                ' TerminaOk.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The column is added only when fSeJaExisteColuna reports it missing, so rerunning the
        ' step issues no ALTER.
        If Not fSeJaExisteColuna("CST_RUBRICAS_SIECON", "DiaVencto") Then
            sProcesso = "Alterando CST_RUBRICAS_SIECON"
            ' sInc, sAP and sFP come from InicializaVariaveis and frame the added
            ' column. This is why InicializaVariaveis must run before this statement is built.
            Sql = "ALTER TABLE CST_RUBRICAS_SIECON" & sInc & sAP
            ' The first two arguments follow the same type-code and size pattern as in
            ' fSvcPack546. False is the flag given there to columns outside the primary key.
            Sql = Sql & "DiaVencto " & fTpDado(10, 2, False, TpObrigatoriedade.Complemento)
            Sql = Sql & sFP
            ' ContLimite 1 caps Cont at 1, so progress cannot exceed 1 * 100.
            Executa(Sql, sTabAux, Cont, sProcesso, Perc, 1)
        End If

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack547 = ""

TerminaOk:
        oProg.CR_Termina()
        Exit Function

TrataErro:

        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                Sql

        ' Choosing Yes after a failed ALTER goes on to the final progress report and returns an
        ' empty string.
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack547 = sErro
            Resume TerminaOk
        End If

    End Function

End Module
