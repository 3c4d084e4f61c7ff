' Applies two schema update packs. Each is a series of guarded steps that queries the catalog and,
' when a table or column is missing, builds a CREATE TABLE or ALTER TABLE statement, runs it and
' advances the shared oProg progress window. fSvcPack554 holds fourteen steps and fSvcPack555 one.
' Both use the same control path: a step pushes its number on ListaEtapas, jumps to the Atualiza
' block that executes tSQL, and is sent back to the label that follows it. Because every step
' first checks for the object it adds, a repeated run executes only what is still missing.
' mClasseBD, gsTSDADOS, gsTSINDEX and mTableComplemento shape every statement built here.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Returns "" when every step ran or was skipped because its object already existed. Otherwise
    ''' it returns the text shown in the error dialog, or the tablespace message when the prompt is
    ''' refused.
    ''' </summary>
    Public Function fSvcPack554() As String
        Dim tSQL As String
        ' Holds the return point for the Atualiza block: a step pushes its own number, and
        ' Atualiza pops it to jump to the label after that step. At most one number is held at a
        ' time, because each step returns before the next one starts.
        Dim ListaEtapas As New Stack(Of Integer)

        ' Any runtime error, including a statement rejected by the database, lands in TrataErro,
        ' where the user chooses to skip it and go on or to stop.
        On Error GoTo TrataErro

        fSvcPack554 = ""
        tSQL = ""

        Dim n1 As Short
        Dim n2 As Short

        Dim tEtapa As String = ""
        Dim tTabela As String = ""
        Dim tMsgErro As String = ""
        Dim nTot As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        ' The window is set up before any check runs. It is closed through ExitProcess or on the
        ' tablespace refusal below.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 554"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 100 is split evenly over the 14 steps, about 7.142857 per step.
        Dim nSomaTot As Double = 100 / 14    '---- Total em 100%
        nTot = 0    '---- Total percorrido até agora
        ' The first mark is one share, about 7.14, before any statement runs; the first executed
        ' step then sets the same value again (nTot 1 × 7.14).
        oProg.CR_SetProgresso("Verificação", nSomaTot * 1)
        VB6Methods.DoEvents6()

        '------------------------------- Verifica se foram informas as definições dos Tablespaces --------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            tEtapa = "Solicitação Tablespaces"
            ' On mClasseBD 1 every CREATE statement below appends tablespace clauses, so both
            ' names must be known first. The modal SPTablespace dialog collects them, and
            ' gfTSStatus False after it ends the update before any statement runs.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack554 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills sInc, sAP and sFP, which wrap the column list of every ALTER TABLE
        ' below.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '------------------------------- Verifica se a tabela SINDICATO já possui o campo sinForCalcMed13 --------------------------
        If fSeJaExisteColuna("SINDICATO", "sinForCalcMed13") = False Then
            ' Only sinForCalcMed13 is checked. If it already exists, none of the twelve columns
            ' below is added: the whole set goes in one statement or not at all.
            tEtapa = "Alterando SINDICATO"
            tSQL = "ALTER TABLE SINDICATO" & sInc & sAP
            ' The fourth fTpDado argument follows the column's position throughout these ALTER
            ' statements: 3 for each column before the last, 4 for the last, and 2 for a lone
            ' column. CREATE TABLE columns use 0. A column added to any list must keep this
            ' pattern.
            tSQL = tSQL & "sinForCalcMed13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinForApurBase13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinQtdeMeses13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinMaioresMeses13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinForCalcMedFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinForApurBaseFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinQtdeMesesFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinMaioresMesesFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinForCalcMedAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinForApurBaseAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinQtdeMesesAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "sinMaioresMesesAvPrv " & fTpDado(3, 0, False, 4)
            tSQL = tSQL & sFP
            ' Atualiza pops this number and returns to label 1, where the next step begins.
            ListaEtapas.Push(1)
            GoTo Atualiza
        End If
1:

        '------------------------------- Verifica se a tabela SELECAO_RESCISAO já possui o campo rscForCalcMed13 --------------------------------
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscForCalcMed13") = False Then
            ' Steps 2 to 5 all alter SELECAO_RESCISAO in separate statements, each guarded by its
            ' own column, so a later one is still added when an earlier one already exists. Only
            ' rscForCalcMed13 is checked for the nineteen columns of this step.
            tEtapa = "Alterando SELECAO_RESCISAO"
            tSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            tSQL = tSQL & "rscForCalcMed13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscForApurBase13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscQtdeMeses13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscMaioresMeses13 " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscForCalcMedFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscForApurBaseFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscQtdeMesesFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscMaioresMesesFer " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscForCalcMedAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscForApurBaseAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscQtdeMesesAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscMaioresMesesAvPrv " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscJorSemAfastCumpr " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscJorSabCumprSemAfast " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscComprovNovoEmpr " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscDispCumprAvPrevio " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscContrTempoParcial " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscTipoTrabUrbanoRural " & fTpDado(3, 0, False, 3)
            tSQL = tSQL & "rscSalMesAntPago " & fTpDado(3, 0, False, 4)
            tSQL = tSQL & sFP
            ListaEtapas.Push(2)
            GoTo Atualiza
        End If
2:

        '------------------------------- Verifica se a tabela SELECAO_RESCISAO já possui o campo rscCausaRscHomologNet --------------------------------
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscCausaRscHomologNet") = False Then
            tEtapa = "Alterando SELECAO_RESCISAO"
            tSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            tSQL = tSQL & "rscCausaRscHomologNet " & fTpDado(10, 3, False, 2)
            tSQL = tSQL & sFP
            ListaEtapas.Push(3)
            GoTo Atualiza
        End If
3:

        '------------------------------- Verifica se a tabela SELECAO_RESCISAO já possui o campo rscGeracaoHomologNet --------------------------------
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscGeracaoHomologNet") = False Then
            tEtapa = "Alterando SELECAO_RESCISAO"
            tSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            tSQL = tSQL & "rscGeracaoHomologNet " & fTpDado(3, 0, False, 2)
            tSQL = tSQL & sFP
            ListaEtapas.Push(4)
            GoTo Atualiza
        End If
4:

        '------------------------------- Verifica se a tabela SELECAO_RESCISAO já possui o campo rscTipoContrTRCT --------------------------------
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscTipoContrTRCT") = False Then
            tEtapa = "Alterando SELECAO_RESCISAO"
            tSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            tSQL = tSQL & "rscTipoContrTRCT " & fTpDado(10, 2, False, 2)
            tSQL = tSQL & sFP

            ListaEtapas.Push(5)
            GoTo Atualiza
        End If
5:

        '------------------------------- Verifica se a tabela TIPO_AFASTAMENTO já possui o campo tafCodHomologNet --------------------------------
        If fSeJaExisteColuna("TIPO_AFASTAMENTO", "tafCodHomologNet") = False Then
            tEtapa = "Alterando TIPO_AFASTAMENTO"
            tSQL = "ALTER TABLE TIPO_AFASTAMENTO" & sInc & sAP
            ' Only tafCodHomologNet is checked; tafCodRetHomologNet is added with it in the same
            ' statement.
            tSQL = tSQL & "tafCodHomologNet " & fTpDado(10, 3, False, 3)
            tSQL = tSQL & "tafCodRetHomologNet " & fTpDado(10, 3, False, 4)
            tSQL = tSQL & sFP

            ListaEtapas.Push(6)
            GoTo Atualiza
        End If
6:

        '------------------------------------- Cria tabela TPAFHNET ------------------------------------
        If fSeJaExisteTabela("TPAFHNET") = False Then
            tEtapa = "Criando TPAFHNET"
            ' mTableComplemento sits between CREATE and TABLE. Atualiza searches for exactly this
            ' prefix to find the table name, so the two texts must stay identical.
            tSQL = "CREATE " & mTableComplemento & " TABLE TPAFHNET ("
            ' In every CREATE TABLE here, the third fTpDado argument is True for exactly the
            ' columns named in the primary key, here cadCodDetAssunto alone. Keep the two in step
            ' when changing a key.
            tSQL = tSQL & "cadCodDetAssunto " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            tSQL = tSQL & "cadCausaRescHumanus " & fTpDado(10, 2, False, 0)
            tSQL = tSQL & "Constraint PK_TPAFHNET "
            tSQL = tSQL & "Primary Key(cadCodDetAssunto)"
            ' With mClasseBD 1, the key index goes to gsTSINDEX and the table to gsTSDADOS, both
            ' obtained at the top. Otherwise the column list is just closed.
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(7)
            GoTo Atualiza
        End If
7:

        '------------------------------- Verifica se existe a tabela HOMOLOG_HEADER --------------------------------
        If fSeJaExisteTabela("HOMOLOG_HEADER") = False Then
            tEtapa = "Criando HOMOLOG_HEADER"
            tSQL = "CREATE " & mTableComplemento & " TABLE HOMOLOG_HEADER ("
            tSQL = tSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "DataGeracao " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "HoraGeracao " & fTpDado(10, 8, False, 0)
            tSQL = tSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "Competencia " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "TipoRescisao " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "ChaveAgrupamento " & fTpDado(10, 250, False, 0)
            tSQL = tSQL & "JorSemAfastCumpr " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "JorSabCumprSemAfast " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForCalcMed13 " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForApurBase13 " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "QtdeMeses13 " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "MaioresMeses13 " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForCalcMedFer " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForApurBaseFer " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "QtdeMesesFer " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "MaioresMesesFer " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForCalcMedAvPrv " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "ForApurBaseAvPrv " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "QtdeMesesAvPrv " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "MaioresMesesAvPrv " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "PIS " & fTpDado(10, 15, False, 0)
            tSQL = tSQL & "CPF " & fTpDado(10, 15, False, 0)
            tSQL = tSQL & "NomeColaborador " & fTpDado(10, 70, False, 0)
            tSQL = tSQL & "DataNascimento " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "DataAdmissao " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "DataRescisao " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "TpInscrEmpr " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "InscrEmpr " & fTpDado(10, 20, False, 0)
            tSQL = tSQL & "TpInscrTom " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "InscrTom " & fTpDado(10, 20, False, 0)
            tSQL = tSQL & "NroDiasAviso " & fTpDado(7, 0, False, 0)
            tSQL = tSQL & "Constraint PK_HMLGHEA "
            tSQL = tSQL & "Primary Key(CodEmpresa, CodPessoa, Competencia, TipoRescisao) "
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(8)
            GoTo Atualiza
        End If
8:

        '------------------------------- Verifica se existe a tabela HOMOLOG_DETALHE --------------------------------
        If fSeJaExisteTabela("HOMOLOG_DETALHE") = False Then
            tEtapa = "Criando HOMOLOG_DETALHE"
            tSQL = "CREATE " & mTableComplemento & " TABLE HOMOLOG_DETALHE ("
            tSQL = tSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "DataGeracao " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "HoraGeracao " & fTpDado(10, 8, False, 0)
            tSQL = tSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "Competencia " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "TipoRescisao " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "NroRegistro " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "TagInicio " & fTpDado(10, 100, False, 0)
            tSQL = tSQL & "Informacao " & fTpDado(10, 250, False, 0)
            tSQL = tSQL & "TagFim " & fTpDado(10, 100, False, 0)
            tSQL = tSQL & "Constraint PK_HMLGDET "
            ' This key repeats the HOMOLOG_HEADER key and adds NroRegistro, so several detail rows
            ' can share one header key.
            tSQL = tSQL & "Primary Key(CodEmpresa, CodPessoa, Competencia, TipoRescisao, NroRegistro) "
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(9)
            GoTo Atualiza
        End If
9:

        '------------------------------------- Cria tabela RUBHOMLG ------------------------------------
        If fSeJaExisteTabela("RUBHOMLG") = False Then
            tEtapa = "Criando RUBHOMLG"
            tSQL = "CREATE " & mTableComplemento & " TABLE RUBHOMLG ("
            tSQL = tSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            tSQL = tSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            tSQL = tSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            tSQL = tSQL & "Constraint PK_RUBHOMLG "
            tSQL = tSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(10)
            GoTo Atualiza
        End If
10:

        '------------------------------- Verifica se existe a tabela HOMOLOG_TRAB --------------------------------
        If fSeJaExisteTabela("HOMOLOG_TRAB") = False Then
            tEtapa = "Criando HOMOLOG_TRAB"
            tSQL = "CREATE " & mTableComplemento & " TABLE HOMOLOG_TRAB ("
            tSQL = tSQL & "grtCodEmpresa " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "grtCodPessoa " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "grtTpInscrEmpr " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "grtNroFilial " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "grtInscrEmpr " & fTpDado(10, 20, False, 0)
            tSQL = tSQL & "grtTpInscrTom " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "grtInscrTom " & fTpDado(10, 20, False, 0)
            tSQL = tSQL & "grtInscrColab " & fTpDado(10, 15, False, 0)
            tSQL = tSQL & "grtDtAdmissao " & fTpDado(8, 0, False, 0)
            tSQL = tSQL & "grtCodGrps " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "grtReserva " & fTpDado(10, 30, False, 0)
            tSQL = tSQL & "Constraint PK_HMLGTRA "
            tSQL = tSQL & "Primary Key(grtCodEmpresa, grtCodPessoa) "
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(11)
            GoTo Atualiza
        End If
11:

        '------------------------------- Verifica se existe a tabela de ocorrÊncias --------------------------------
        If fSeJaExisteTabela("HOMOLOG_OCORR") = False Then
            tEtapa = "Criando HOMOLOG_OCORR"
            tSQL = "CREATE " & mTableComplemento & " TABLE HOMOLOG_OCORR ("
            tSQL = tSQL & "groFaseProc " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "groCodEmpresa " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "groNroFilial " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "groCodTipoPessoa " & fTpDado(10, 2, True, 0)
            tSQL = tSQL & "groNroMatrExterno " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "groNroSeql " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "groCodPessoa " & fTpDado(4, 0, False, 0)
            tSQL = tSQL & "groNroFilialAtu " & fTpDado(3, 0, False, 0)
            tSQL = tSQL & "groOcorrencia " & fTpDado(10, 250, False, 0)

            tSQL = tSQL & "Constraint PK_HMLGOCR "
            ' Six columns form this key; groCodPessoa and groNroFilialAtu stay outside it.
            tSQL = tSQL & "Primary Key(groFaseProc, groCodEmpresa,groNroFilial,groCodTipoPessoa,groNroMatrExterno,groNroSeql) "

            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(12)
            GoTo Atualiza
        End If
12:

        '------------------------------- Verifica se a tabela HIST_AFASTAMENTO já possui o campo hafCodHomologNet --------------------------------
        If fSeJaExisteColuna("HIST_AFASTAMENTO", "hafCodHomologNet") = False Then
            tEtapa = "Alterando HIST_AFASTAMENTO"
            ' As in TIPO_AFASTAMENTO, only hafCodHomologNet is checked; hafCodRetHomologNet comes
            ' with it in one statement.
            tSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            tSQL = tSQL & "hafCodHomologNet " & fTpDado(10, 3, False, 3)
            tSQL = tSQL & "hafCodRetHomologNet " & fTpDado(10, 3, False, 4)
            tSQL = tSQL & sFP

            ListaEtapas.Push(13)
            GoTo Atualiza
        End If
13:

        '------------------------------- Verifica se a tabela TIPOSAL já possui o campo cadTipoSalHmlg --------------------------------
        If fSeJaExisteColuna("TIPOSAL", "cadTipoSalHmlg") = False Then
            tEtapa = "Alterando TIPOSAL"
            tSQL = "ALTER TABLE TIPOSAL" & sInc & sAP
            tSQL = tSQL & "cadTipoSalHmlg " & fTpDado(10, 2, False, 2)
            tSQL = tSQL & sFP
            ListaEtapas.Push(14)
            GoTo Atualiza
        End If
14:

        ' Reached once step 14 has run or been skipped. The return value stays "" even when an
        ' earlier error was skipped by answering Yes.
        fSvcPack554 = ""

ExitProcess:
        ' Shared by normal completion and the No branch of the error handler.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message carries the error number, the description, the current step name and the
        ' statement text, so the user sees which SQL failed.
        tMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & tEtapa & vbNewLine & tSQL
        ' Yes resumes at the statement after the one that failed. A failed Execute therefore
        ' continues inside Atualiza, which still pops the stack and jumps back, so the remaining
        ' steps run.
        If VB6Methods.MsgBox6(tMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        ' No stores the message as the return value and leaves through ExitProcess.
        fSvcPack554 = tMsgErro
        Resume ExitProcess

Atualiza:
        ' AtualizaPostgres is handed the same statement text before it is executed on mHdlADO.
        AtualizaPostgres(tSQL)
        mHdlADO.Execute(tSQL)

        If mClasseBD = 0 Then
            n1 = InStr(tSQL, "CREATE " & mTableComplemento & " TABLE")
            If n1 <> 0 Then
                ' Worked example with a prefix of P characters at n1 = 1 and "... TABLE TPAFHNET
                ' (": the "(" is at P + 11, so Mid takes 10 characters from P + 1, " TPAFHNET ",
                ' and Trim leaves TPAFHNET.
                n2 = InStr(tSQL, "(")
                ' The table name is cut from just after the CREATE prefix up to the first "(". This
                ' depends on the exact CREATE prefix text and on no "(" appearing before the
                ' column list.
                tTabela = Trim(Mid(tSQL, n1 + Len("CREATE " & mTableComplemento & " TABLE"), n2 - n1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(tTabela)
            End If
        End If

        ' nTot counts the statements executed in this run, not step numbers.
        nTot = nTot + 1
        ' The value grows by nSomaTot (100 / 14) per executed step, so it reaches 100 only when all
        ' 14 steps run. Skipped steps add nothing.
        n1 = oProg.CR_SetProgresso(tEtapa, nTot * nSomaTot)
        VB6Methods.DoEvents6()

        ' Atualiza is meant to be entered only by a step's GoTo right after its Push. An empty
        ' stack means it was reached some other way, and error 3 sends that case to TrataErro.
        If ListaEtapas.Count = 0 Then Err.Raise(3)

        ' Pop both reads and clears the return point, leaving the stack empty for the next step. A
        ' new step needs its own Push, label and Case entry.
        Select Case ListaEtapas.Pop()
            Case 1
                GoTo 1
            Case 2
                GoTo 2
            Case 3
                GoTo 3
            Case 4
                GoTo 4
            Case 5
                GoTo 5
            Case 6
                GoTo 6
            Case 7
                GoTo 7
            Case 8
                GoTo 8
            Case 9
                GoTo 9
            Case 10
                GoTo 10
            Case 11
                GoTo 11
            Case 12
                GoTo 12
            Case 13
                GoTo 13
            Case 14
                GoTo 14
        End Select

        ' Reached only when the popped number matches no Case.
        Exit Function

    End Function

    ''' <summary>
    ''' Same layout as fSvcPack554 with a single step that creates SAU_CTL_EML_EXAME. It returns ""
    ''' on success or skip, otherwise the error or tablespace text.
    ''' </summary>
    Public Function fSvcPack555() As String

        Dim tSQL As String
        Dim ListaEtapas As New Stack(Of Integer)

        On Error GoTo TrataErro

        fSvcPack555 = ""
        tSQL = ""

        Dim n1 As Short
        Dim n2 As Short

        Dim tEtapa As String = ""
        Dim tTabela As String = ""
        Dim tMsgErro As String = ""
        Dim nTot As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 555"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With one step the whole 100 is one share, so the first mark below already shows 100, and
        ' the executed step sets 100 again.
        Dim nSomaTot As Double = 100    '---- Total em 100%
        nTot = 0    '---- Total percorrido até agora
        oProg.CR_SetProgresso("Verificação", nSomaTot * 1)
        VB6Methods.DoEvents6()

        '------------------------------- Verifica se foram informas as definições dos Tablespaces --------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            tEtapa = "Solicitação Tablespaces"
            ' Same tablespace prompt as in fSvcPack554: a refusal returns before the CREATE
            ' statement is built.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack555 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '------------------------------- Verifica se existe a tabela SAU_CTL_EML_EXAME --------------------------------
        If fSeJaExisteTabela("SAU_CTL_EML_EXAME") = False Then
            tEtapa = "Criando SAU_CTL_EML_EXAME"
            ' The trailing space after the name stays inside the text that Atualiza cuts out, and
            ' its Trim removes it.
            tSQL = "CREATE " & mTableComplemento & " TABLE SAU_CTL_EML_EXAME "
            tSQL = tSQL & "("
            ' All five columns are created with True, and all five form the primary key.
            tSQL = tSQL & "P_EmpExMed " & fTpDado(10, 3, True, 0)
            tSQL = tSQL & "CodExameMedico " & fTpDado(10, 10, True, 0)
            tSQL = tSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            tSQL = tSQL & "DataExame " & fTpDado(8, 0, True, 0)
            tSQL = tSQL & "TipoVcto " & fTpDado(3, 0, True, 0)
            tSQL = tSQL & "CONSTRAINT PK_SAU_CTL_EML "
            tSQL = tSQL & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodPessoa, DataExame, TipoVcto) "
            If mClasseBD = 1 Then
                tSQL = tSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                tSQL = tSQL & ") TABLESPACE " & gsTSDADOS
            Else
                tSQL = tSQL & ")"
            End If
            ListaEtapas.Push(1)
            GoTo Atualiza
        End If
1:

        ' Reached once the only step has run or been skipped.
        fSvcPack555 = ""

ExitProcess:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        tMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & tEtapa & vbNewLine & tSQL
        ' Yes resumes after the failing statement; No returns the message through ExitProcess.
        If VB6Methods.MsgBox6(tMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack555 = tMsgErro
        Resume ExitProcess

Atualiza:
        ' Runs the statement exactly as in fSvcPack554.
        AtualizaPostgres(tSQL)
        mHdlADO.Execute(tSQL)

        If mClasseBD = 0 Then
            ' Only CREATE statements get sSetPermiteStrNula, and only when mClasseBD is 0. The
            ' name is cut from just after the CREATE prefix up to the first "(".
            n1 = InStr(tSQL, "CREATE " & mTableComplemento & " TABLE")
            If n1 <> 0 Then
                n2 = InStr(tSQL, "(")
                tTabela = Trim(Mid(tSQL, n1 + Len("CREATE " & mTableComplemento & " TABLE"), n2 - n1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(tTabela)
            End If
        End If

        nTot = nTot + 1
        ' nTot is 1 here, so the bar is set to 100 under the step name.
        n1 = oProg.CR_SetProgresso(tEtapa, nTot * nSomaTot)
        VB6Methods.DoEvents6()

        ' Error 3 hands a missing return point to TrataErro.
        If ListaEtapas.Count = 0 Then Err.Raise(3)

        ' The only number ever pushed is 1, so this returns to the label after the single step.
        Select Case ListaEtapas.Pop()
            Case 1
                GoTo 1
        End Select

        ' Reached only when the popped value is not 1.
        Exit Function

    End Function


End Module
