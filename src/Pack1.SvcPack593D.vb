' Creates up to eight database tables in a fixed order, skipping any that already exist. It
' returns an empty string on success, or the error text if the user stops. Each block builds a
' CREATE TABLE statement in lvDDL, pushes its step number on wvPasso and jumps to the shared
' lb_Executa code. That code runs the statement, advances the progress display and pops the step
' number to jump back to the label after the block just handled, so the blocks act like calls to
' one subroutine. Any runtime error goes to Trata_Erro, which lets the user skip the failing
' statement or abort.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Reads the module-level oProg, mHdlADO, mClasseBD, mTableComplemento, gsTSINDEX and
    ''' gsTSDADOS. Running it again only creates the tables that are still missing, because each
    ''' block first checks whether its table exists.
    ''' </summary>
    Public Function fSvcPack593D() As String

        ' Return-address stack for the GoTo-based subroutine. Each block pushes its own step
        ' number before jumping to lb_Executa, and the Pop there chooses the label to come back
        ' to. In the normal path every Push is followed by exactly one Pop, so it holds at most
        ' one entry.
        Dim wvPasso As Stack(Of Integer) = New Stack(Of Integer)

        ' Set before any work, so failures in the existence checks, the DDL building and the
        ' execution all reach Trata_Erro. There, lvTab and lvDDL still describe the step that
        ' failed.
        On Error GoTo Trata_Erro

        ' 1-based positions from InStr, used only in lb_Executa to cut the table name out of
        ' lvDDL.
        Dim lvPosDot As Short
        Dim lvPosCha As Short
        Dim lvNmObj As String = ""
        Dim lvTab As String = ""
        Dim lvDDL As String = ""
        Dim lvMSG As String = ""
        Dim lvAlt As String = ""
        Dim lvInc As String = ""
        Dim lvAP As String = ""
        Dim lvFP As String = ""

        InicializaVariaveis(lvAlt, lvInc, lvAP, lvFP)

        Dim wvCodErr As Short
        Dim wvCnt As Short
        Dim wvQtdeProgresso As Double
        ' Share of the progress bar for each created table: 100 / 8 = 12.5, one share for each
        ' table this function may create.
        wvQtdeProgresso = 100 / 8

        ' Every block follows the same pattern: status text in lvTab for progress and error
        ' messages, DDL in lvDDL with the constraint appended last, then a push of the block's
        ' step number and a jump.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPORTIVO") Then
            lvTab = "Criando ESO_S1800_ESP_DESPORTIVO"
            ' mTableComplemento sits between CREATE and TABLE. lb_Executa searches for exactly
            ' this prefix later, so both places must build it the same way.
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPORTIVO ("

            ' fTpDado returns the type text for each column, and the column name is prepended
            ' here. A given shared column is passed the same three arguments in every table, for
            ' example 8, 0, True for each DataGeracao.
            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)

            lvDDL &= "DtInicioIntervGeracao " & fTpDado(8, 0, False)
            lvDDL &= "DtFinalIntervGeracao " & fTpDado(8, 0, False)
            lvDDL &= "DtGeracao " & fTpDado(8, 0, False)
            lvDDL &= "IndExportacao " & fTpDado(10, 1, False)
            lvDDL &= "Exportado " & fTpDado(10, 1, False)
            lvDDL &= "Evento " & fTpDado(10, 6, False)

            lvDDL &= "versao " & fTpDado(10, 11, False)
            lvDDL &= "idEvento " & fTpDado(10, 30, False)
            lvDDL &= "indRetificacao " & fTpDado(3, 0, False)
            lvDDL &= "nrRecibo " & fTpDado(10, 15, False)
            lvDDL &= "tpAmb " & fTpDado(3, 0, False)
            lvDDL &= "procEmi " & fTpDado(3, 0, False)
            lvDDL &= "indSegmento " & fTpDado(3, 0, False)
            lvDDL &= "verProc " & fTpDado(10, 20, False)
            lvDDL &= "tpInscricao " & fTpDado(3, 0, False)
            lvDDL &= "nrInscricao " & fTpDado(10, 20, False)
            lvDDL &= "tpInscricaoEstab " & fTpDado(3, 0, False)
            lvDDL &= "nrInscricaoEstab " & fTpDado(10, 20, False)
            ' nrBoletim belongs to the six-column primary key even though it comes after the
            ' non-key columns.
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "tpCompeticao " & fTpDado(3, 0, False)
            lvDDL &= "categEvento " & fTpDado(3, 0, False)
            lvDDL &= "nomeCompeticao " & fTpDado(10, 100, False)
            lvDDL &= "cnpjMandante " & fTpDado(10, 20, False)
            lvDDL &= "cnpjVisitante " & fTpDado(10, 20, False)
            lvDDL &= "nomeVisitante " & fTpDado(10, 80, False)
            lvDDL &= "pracaDesportiva " & fTpDado(10, 100, False)
            lvDDL &= "codMunicipio " & fTpDado(10, 10, False)
            lvDDL &= "uf " & fTpDado(10, 2, False)
            lvDDL &= "dtRealizacao " & fTpDado(8, 0, False)
            lvDDL &= "hrRealizacao " & fTpDado(10, 4, False)
            lvDDL &= "qtdePagantes " & fTpDado(4, 0, False)
            lvDDL &= "qtdeNaoPagantes " & fTpDado(4, 0, False)
            lvDDL &= "dtApuracao " & fTpDado(8, 0, False)
            lvDDL &= "indTpContrib " & fTpDado(3, 0, False)
            lvDDL &= "vlrContribuicao " & fTpDado(7, 0, False)
            lvDDL &= "vlrReceitaTotal " & fTpDado(7, 0, False)
            lvDDL &= "vlrReceitaClubes " & fTpDado(7, 0, False)
            lvDDL &= "vlrRetidoParcelamento " & fTpDado(7, 0, False)

            ' The key is the five generation columns plus nrBoletim. The five detail tables that
            ' follow repeat these six columns and extend the key with their own.
            lvDDL &= "Constraint PK_ESO_ESPDE "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim)"

            ' mClasseBD = 1 puts the key index and the table in the tablespaces named by gsTSINDEX
            ' and gsTSDADOS. Any other value just closes the column list. Both branches close the
            ' parenthesis opened after the table name.
            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            ' Step 1 returns to lb_1, so the next table's existence check runs after this
            ' statement executes.
            wvPasso.Push(1)
            GoTo lb_Executa

        End If

lb_1:
        ' The key adds cnpjResponsavel, giving one row per responsible party within a bulletin.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_INGRESSOS") Then
            lvTab = "Criando ESO_S1800_ESP_DESPOR_INGRESSOS"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPOR_INGRESSOS ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "cnpjResponsavel " & fTpDado(10, 20, True)

            lvDDL &= "tpInscricao " & fTpDado(3, 0, False)
            lvDDL &= "nrInscricao " & fTpDado(10, 20, False)
            lvDDL &= "qtdeIngressos " & fTpDado(4, 0, False)
            lvDDL &= "vlrRetidoParcelamento " & fTpDado(7, 0, False)

            lvDDL &= "Constraint PK_ESO_ESPDEIN "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim,cnpjResponsavel)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(2)
            GoTo lb_Executa

        End If

lb_2:
        ' The key adds tpIngresso and tpPreco, giving one row per ticket type and price type
        ' within a bulletin.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_REC_INGR") Then
            lvTab = "Criando ESO_S1800_ESP_DESPOR_REC_INGR"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPOR_REC_INGR ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "tpIngresso " & fTpDado(3, 0, True)
            lvDDL &= "tpPreco " & fTpDado(3, 0, True)

            lvDDL &= "qtdeIngressosVenda " & fTpDado(4, 0, False)
            lvDDL &= "qtdeIngressosVendidos " & fTpDado(4, 0, False)
            lvDDL &= "qtdeIngressosDevolvidos " & fTpDado(4, 0, False)
            lvDDL &= "precoIndividual " & fTpDado(7, 0, False)
            lvDDL &= "vlrTotalArrecadado " & fTpDado(7, 0, False)

            lvDDL &= "Constraint PK_ESO_ESPDERI "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim,tpIngresso, tpPreco)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(3)
            GoTo lb_Executa

        End If

lb_3:
        ' The key adds tpReceita, giving one revenue value per revenue type within a bulletin.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_OUTR_REC") Then
            lvTab = "Criando ESO_S1800_ESP_DESPOR_OUTR_REC"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPOR_OUTR_REC ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "tpReceita " & fTpDado(3, 0, True)
            lvDDL &= "vlrReceita " & fTpDado(7, 0, False)

            lvDDL &= "Constraint PK_ESO_ESPDEOR "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim,tpReceita)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(4)
            GoTo lb_Executa

        End If

lb_4:
        ' The key adds tpDespesa, giving one expense value per expense type within a bulletin.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESPESAS") Then
            lvTab = "Criando ESO_S1800_ESP_DESPOR_DESPESAS"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPOR_DESPESAS ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "tpDespesa " & fTpDado(3, 0, True)
            lvDDL &= "vlrDespesa " & fTpDado(7, 0, False)

            lvDDL &= "Constraint PK_ESO_ESPDEDE "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim,tpDespesa)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(5)
            GoTo lb_Executa

        End If

lb_5:
        ' cpfTrab is part of the key here, giving one row per worker within each expense type of a
        ' bulletin.
        If Not fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESP_MO") Then
            lvTab = "Criando ESO_S1800_ESP_DESPOR_DESP_MO"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_S1800_ESP_DESPOR_DESP_MO ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "Competencia " & fTpDado(4, 0, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)
            lvDDL &= "nrBoletim " & fTpDado(4, 0, True)
            lvDDL &= "tpDespesa " & fTpDado(3, 0, True)
            lvDDL &= "cpfTrab " & fTpDado(10, 20, True)

            lvDDL &= "nomeTrab " & fTpDado(10, 70, False)
            lvDDL &= "vlrRemuneracao " & fTpDado(7, 0, False)
            lvDDL &= "vlrDescCP " & fTpDado(7, 0, False)

            lvDDL &= "Constraint PK_ESO_ESPDEDM "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia,NroFilial,nrBoletim,tpDespesa,cpfTrab)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(6)
            GoTo lb_Executa

        End If

lb_6:
        ' Unlike the tables above, this one has no Competencia or nrBoletim column. Its key ends
        ' with chvIdentificacao and dtAltAtivDesemp.
        If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV") Then
            lvTab = "Criando ESO_CAD_TRABALHADOR_ATIV"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_CAD_TRABALHADOR_ATIV ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)

            lvDDL &= "cpfTrab " & fTpDado(10, 20, False)
            lvDDL &= "nisTrab " & fTpDado(10, 20, False)
            lvDDL &= "CodPessoa " & fTpDado(4, 0, False)
            lvDDL &= "chvIdentificacao " & fTpDado(10, 50, True)
            lvDDL &= "matricula " & fTpDado(10, 30, False)
            lvDDL &= "dtAltAtivDesemp " & fTpDado(8, 0, True)
            ' CodCargo through DenFuncao are passed True, like the key columns, but they are not
            ' in the primary key.
            lvDDL &= "CodCargo " & fTpDado(10, 8, True)
            lvDDL &= "DenCargo " & fTpDado(10, 70, True)
            lvDDL &= "CodFuncao " & fTpDado(4, 0, True)
            lvDDL &= "DenFuncao " & fTpDado(10, 70, True)
            lvDDL &= "ChaveAlteracao " & fTpDado(10, 250, False)

            lvDDL &= "Constraint PK_ESO_CADATV "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAltAtivDesemp)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(7)
            GoTo lb_Executa

        End If

lb_7:
        ' Same leading columns as ESO_CAD_TRABALHADOR_ATIV up to dtAltAtivDesemp. nroSeql is added
        ' to the key, so one change date can hold several rows.
        If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV_SEQL") Then
            lvTab = "Criando ESO_CAD_TRABALHADOR_ATIV_SEQL"
            lvDDL = "CREATE " + mTableComplemento + " TABLE ESO_CAD_TRABALHADOR_ATIV_SEQL ("

            lvDDL &= "DataGeracao " & fTpDado(8, 0, True)
            lvDDL &= "HoraGeracao " & fTpDado(10, 8, True)
            lvDDL &= "CodEmpresa " & fTpDado(10, 3, True)
            lvDDL &= "NroFilial " & fTpDado(3, 0, True)

            lvDDL &= "cpfTrab " & fTpDado(10, 20, False)
            lvDDL &= "nisTrab " & fTpDado(10, 20, False)
            lvDDL &= "CodPessoa " & fTpDado(4, 0, False)
            lvDDL &= "chvIdentificacao " & fTpDado(10, 50, True)
            lvDDL &= "matricula " & fTpDado(10, 30, False)
            lvDDL &= "dtAltAtivDesemp " & fTpDado(8, 0, True)
            lvDDL &= "nroSeql " & fTpDado(3, 0, True)
            ' Each row holds its description in two columns of size 255.
            lvDDL &= "descAtivDesemp1 " & fTpDado(10, 255, True)
            lvDDL &= "descAtivDesemp2 " & fTpDado(10, 255, True)
            lvDDL &= "ChaveAlteracao " & fTpDado(10, 250, False)

            lvDDL &= "Constraint PK_ESO_CADATVNR "
            lvDDL &= "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAltAtivDesemp, nroSeql)"

            If mClasseBD = 1 Then
                lvDDL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lvDDL &= ") TABLESPACE " & gsTSDADOS
            Else
                lvDDL &= ")"
            End If

            wvPasso.Push(8)
            GoTo lb_Executa

        End If

' Reached after the last table whether or not it was created. It sets the bar to 100 because the
' per-table steps only add up to 100 when all eight were created; with only two missing tables the
' bar stood at 25 here.
lb_8:
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result means every step ran or was skipped by the user; any other text is the
        ' message built in Trata_Erro.
        fSvcPack593D = ""

' Both the success path and the abort path end here, so the progress display is closed either way.
Fim:
        oProg.CR_Termina()
        Exit Function

' The message holds the error number, the description, the current step text and the full DDL on
' separate lines, so the failing statement can be seen.
Trata_Erro:
        lvMSG = "(" & Err.Number & ")-" & Err.Description & Chr(13) + Chr(10) +
                "Processo: " & lvTab & Chr(13) + Chr(10) +
                lvDDL

        ' Yes resumes at the statement after the one that failed. A failed Execute still counts
        ' the step and returns to the next table, leaving that table missing. No stores the
        ' message as the result and jumps to Fim.
        If VB6Methods.MsgBox6(lvMSG & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack593D = lvMSG
        Resume Fim

' Reached only by GoTo after a Push. It runs the DDL, adjusts the table for mClasseBD = 0, updates
' progress and returns through the popped step number.
lb_Executa:
        ' AtualizaPostgres gets the statement first, then mHdlADO.Execute runs whatever lvDDL
        ' holds afterwards, which is also the text the name extraction below reads.
        AtualizaPostgres(lvDDL)
        mHdlADO.Execute(lvDDL)

        If mClasseBD = 0 Then
            lvPosDot = InStr(lvDDL, "CREATE " + mTableComplemento + " TABLE")
            ' InStr returns 0 when the prefix is not found, which skips the call.
            If lvPosDot Then
                lvPosCha = InStr(lvDDL, "(")
                ' lvPosDot is 1 here, since lvDDL starts with the prefix, and lvPosCha is the
                ' first "(". Mid takes the text from the end of the prefix up to that parenthesis,
                ' and Trim drops the spaces. For the first table this yields
                ' ESO_S1800_ESP_DESPORTIVO.
                lvNmObj = Trim(Mid(lvDDL, lvPosDot + Len("CREATE " + mTableComplemento + " TABLE"), lvPosCha - lvPosDot - Len("CREATE " + mTableComplemento + " TABLE")))
                sSetPermiteStrNula(lvNmObj)
            End If
        End If

        ' wvCnt counts only executed steps. With all eight tables created, the last call reports 8
        ' * 12.5 = 100.
        wvCnt = wvCnt + 1
        wvCodErr = oProg.CR_SetProgresso(lvTab, wvCnt * wvQtdeProgresso)

        ' Processes pending window messages so the progress display can repaint between
        ' statements.
        VB6Methods.DoEvents6()

lb_Fim:
        ' An empty stack means lb_Executa was entered without a pushed step. Raising error 3 sends
        ' that case to Trata_Erro instead of letting Pop throw.
        If wvPasso.Count = 0 Then
            Err.Raise(3)
        End If

        ' The popped number picks the label just after the block that pushed it. Step 8 leads to
        ' the final progress call and the return.
        Select Case wvPasso.Pop
            Case 1
                GoTo lb_1
            Case 2
                GoTo lb_2
            Case 3
                GoTo lb_3
            Case 4
                GoTo lb_4
            Case 5
                GoTo lb_5
            Case 6
                GoTo lb_6
            Case 7
                GoTo lb_7
            Case 8
                GoTo lb_8
        End Select

    End Function

End Module
