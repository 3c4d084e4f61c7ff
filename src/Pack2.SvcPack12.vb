' Applies database update number 12: it changes some existing columns, adds missing columns,
' creates missing tables, and then records the version row in DB_VERSAO. fSvcPack12 builds each
' statement in vSQL, pushes the number of the label it should resume at onto a stack, and jumps to
' a shared ExecutaSQL block. That block runs the statement, advances the progress window, pops the
' number and jumps back to the next step. A step guarded by a column or table existence check is
' skipped by falling through to the next label without pushing anything. An empty return string
' means success; any other string is a message for the caller.
Imports VBLibrary

Partial Module Pack2

    Public Function fSvcPack12() As String
        ' Return-address stack for the GoTo-based subroutine. Each push is followed at once by the
        ' jump to ExecutaSQL and then the pop at Retorno, so at most one number is on it at a
        ' time.
        Dim pilhaRetorno As New Stack(Of Integer)

        ' Any runtime error lands in ErrorHandler, which lets the user either continue or abort.
        ' This includes a failing statement and the error raised at Retorno when the stack is
        ' empty.
        On Error GoTo ErrorHandler

        ' vSQL and vProcesso are the only inputs ExecutaSQL reads, and both appear in the error
        ' message. Each step must set them before jumping; the INSERT step reuses the vProcesso
        ' text left by the DELETE step.
        Dim vSQL As String = ""
        Dim vProcesso As String = ""

        ' Counts statements actually executed; skipped steps do not increment it.
        Dim nQtde As Short
        ' Progress units added per executed statement. With 2, the bar value after the 10th
        ' executed statement is 20.
        Dim nQtdeProcessos As Double

        Dim sTabela As String = ""
        ' nPosIni and nPosFim hold 1-based InStr positions used to cut the table name out of a
        ' CREATE statement. nPosIni is also overwritten by the result of the progress call.
        Dim nPosIni As Short
        Dim nPosFim As Short

        Dim vErro As String = ""

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        ' Interruption is turned off on the progress window, so the user cannot stop the sequence
        ' from it midway; the titles stay on screen while the steps run.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #12"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' The step size does not depend on the number of steps. With at most 29 executed
        ' statements the bar reaches 58, and it only gets to 100 through the explicit call at the
        ' end.
        nQtdeProcessos = 2
        nQtde = 0

        ' First progress value is 2, shown before any statement runs; DoEvents6 lets the window
        ' repaint before the work continues.
        oProg.CR_SetProgresso("Verificação", CShort(nQtdeProcessos * 1))
        VB6Methods.DoEvents6()

        ' Tablespaces matter only when mClasseBD is 1, because only that branch of each CREATE
        ' appends TABLESPACE clauses. The prompt appears only if either name is still empty, so
        ' names already set are reused.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            ' Show with 1 opens the form modally, so execution waits here until the form has set
            ' gfTSStatus.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' This early exit bypasses Final, so the progress window is closed here. No
                ' statement has run yet, so the database is unchanged when this message is
                ' returned.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' The fragments are filled once here. sAlt is used only to change columns that already
        ' exist, and sInc only to add guarded new columns. sAP and sFP wrap every column list.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Change of an existing column with no existence check; it runs on every call.
        vProcesso = "Alterando PESSOA_PESS"
        ' Every ALTER is assembled as table name, sAlt or sInc, sAP, one or more column
        ' definitions, then sFP.
        vSQL = "ALTER TABLE PESSOA_PESS" & sAlt & sAP
        vSQL = vSQL & "pesEndComplem " & fTpDado(10, 50, False, 2)
        vSQL = vSQL & sFP
        ' ExecutaSQL pops 1 after running the statement and jumps back to Ret1.
        pilhaRetorno.Push(1)
        GoTo ExecutaSQL
Ret1:
        vProcesso = "Alterando TRN_TPQUESTAO_TITCOL"
        vSQL = "ALTER TABLE TRN_TPQUESTAO_TITCOL" & sAlt & sAP
        vSQL = vSQL & "titTituloColuna " & fTpDado(10, 80, False, 2)
        vSQL = vSQL & sFP
        pilhaRetorno.Push(2)
        GoTo ExecutaSQL
Ret2:
        vProcesso = "Alterando TRN_AVALREACAO_QUESTAO"
        vSQL = "ALTER TABLE TRN_AVALREACAO_QUESTAO" & sAlt & sAP
        vSQL = vSQL & "qarTexto " & fTpDado(10, 250, False, 2)
        vSQL = vSQL & sFP
        pilhaRetorno.Push(3)
        GoTo ExecutaSQL
Ret3:
        ' qarTexto1 is added only after qarTexto was changed in the previous step. If the column
        ' already exists, control skips the If body and falls through to Ret4 without pushing.
        If Not fSeJaExisteColuna("TRN_AVALREACAO_QUESTAO", "qarTexto1") Then
            vProcesso = "Alterando TRN_AVALREACAO_QUESTAO"
            vSQL = "ALTER TABLE TRN_AVALREACAO_QUESTAO" & sInc & sAP
            vSQL = vSQL & "qarTexto1 " & fTpDado(10, 250, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(4)
            GoTo ExecutaSQL
        End If
Ret4:
        vProcesso = "Alterando TRN_AVALREACAO_TABIMP"
        vSQL = "ALTER TABLE TRN_AVALREACAO_TABIMP" & sAlt & sAP
        vSQL = vSQL & "atiTituloColuna " & fTpDado(10, 80, False, 2)
        vSQL = vSQL & sFP
        pilhaRetorno.Push(5)
        GoTo ExecutaSQL
Ret5:
        If Not fSeJaExisteColuna("BXD_BAIXADA", "DiasUteis") Then
            vProcesso = "Alterando BXD_BAIXADA"
            vSQL = "ALTER TABLE BXD_BAIXADA" & sInc & sAP
            ' Same guarded pattern as qarTexto1. The skip path depends on Ret6 sitting right after
            ' End If.
            vSQL = vSQL & "DiasUteis " & fTpDado(3, 0, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(6)
            GoTo ExecutaSQL
        End If
Ret6:
        If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscGeracaoGRRF") Then
            vProcesso = "Alterando SELECAO_RESCISAO"
            vSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            vSQL = vSQL & "rscGeracaoGRRF " & fTpDado(3, 0, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(7)
            GoTo ExecutaSQL
        End If
Ret7:
        ' Only Observacao1 is checked, so the ten columns are added together or not at all. A
        ' table that already has Observacao1 but lacks later ones gets nothing here.
        If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Observacao1") Then
            vProcesso = "Alterando CPJ_ADVOGADO"
            vSQL = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
            ' The last fTpDado argument follows a fixed pattern here. It is 2 for the only column
            ' of an ALTER list, 3 for each column before the last in a multi-column list, 4 for
            ' the last, and 0 inside CREATE TABLE. Keep this pattern when adding columns.
            vSQL = vSQL & "Observacao1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao4 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao5 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao6 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao7 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao8 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao9 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao10 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(8)
            GoTo ExecutaSQL
        End If
Ret8:
        ' Same ten-column group as CPJ_ADVOGADO, guarded by Observacao1 alone.
        If Not fSeJaExisteColuna("CPJ_JUIZ", "Observacao1") Then
            vProcesso = "Alterando CPJ_JUIZ"
            vSQL = "ALTER TABLE CPJ_JUIZ" & sInc & sAP
            vSQL = vSQL & "Observacao1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao4 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao5 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao6 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao7 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao8 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao9 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao10 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(9)
            GoTo ExecutaSQL
        End If
Ret9:
        ' CodInstancia is the single guard for all eleven columns added to CPJ_TIPO_FASE, and only
        ' Observacao10, being last, gets 4.
        If Not fSeJaExisteColuna("CPJ_TIPO_FASE", "CodInstancia") Then
            vProcesso = "Alterando CPJ_TIPO_FASE"
            vSQL = "ALTER TABLE CPJ_TIPO_FASE" & sInc & sAP
            vSQL = vSQL & "CodInstancia " & fTpDado(10, 10, False, 3)
            vSQL = vSQL & "Observacao1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao4 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao5 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao6 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao7 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao8 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao9 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao10 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(10)
            GoTo ExecutaSQL
        End If
Ret10:
        ' CREATE steps are guarded only by whether the table exists. An existing table with a
        ' different layout is left as it is.
        If Not fSeJaExisteTabela("PROCPED") Then
            vProcesso = "Criando PROCPED"
            ' mTableComplemento sits between CREATE and TABLE. ExecutaSQL searches for the same
            ' prefix to find the table name, so both places must build it identically.
            vSQL = "CREATE " & mTableComplemento & " TABLE PROCPED ("
            vSQL = vSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            vSQL = vSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            vSQL = vSQL & "Constraint PK_PROCPED "
            vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
            ' For mClasseBD 1, the key's index and the table go into the tablespaces gathered at
            ' the start. The closing parenthesis then falls between the two clauses, as in
            ' "Primary Key(x) USING INDEX TABLESPACE i) TABLESPACE d"; otherwise the list simply
            ' closes.
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(11)
            GoTo ExecutaSQL
        End If
Ret11:
        If Not fSeJaExisteTabela("INSTFASE") Then
            vProcesso = "Criando INSTFASE"
            vSQL = "CREATE " & mTableComplemento & " TABLE INSTFASE ("
            vSQL = vSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            vSQL = vSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            vSQL = vSQL & "Constraint PK_INSTFASE "
            vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(12)
            GoTo ExecutaSQL
        End If
Ret12:
        If Not fSeJaExisteTabela("CPJ_PROCESSO_PEDIDO") Then
            vProcesso = "Criando CPJ_PROCESSO_PEDIDO"
            vSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_PEDIDO ("
            ' The composite key of Processo and codPedido allows many pedidos per process, but
            ' each pedido only once per process.
            vSQL = vSQL & "Processo " & fTpDado(10, 30, True, 0)
            vSQL = vSQL & "codPedido " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "ValorEstimado " & fTpDado(7, 0, False, 0)
            vSQL = vSQL & "Status " & fTpDado(10, 10, False, 0)
            vSQL = vSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao6 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao7 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao8 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao9 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Observacao10 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Constraint PK_PROC_PED "
            vSQL = vSQL & "Primary Key(Processo, codPedido)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(13)
            GoTo ExecutaSQL
        End If
Ret13:
        If Not fSeJaExisteTabela("PRAZOSPD") Then
            vProcesso = "Criando PRAZOSPD"
            vSQL = "CREATE " & mTableComplemento & " TABLE PRAZOSPD ("
            vSQL = vSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            vSQL = vSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            vSQL = vSQL & "cadPrazo " & fTpDado(10, 10, False, 0)
            vSQL = vSQL & "Constraint PK_PRAZOSPD "
            vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(14)
            GoTo ExecutaSQL
        End If
Ret14:
        If Not fSeJaExisteTabela("STATUSPD") Then
            vProcesso = "Criando STATUSPD"
            vSQL = "CREATE " & mTableComplemento & " TABLE STATUSPD ("
            vSQL = vSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            vSQL = vSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            vSQL = vSQL & "Constraint PK_STATUSPD "
            vSQL = vSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(15)
            GoTo ExecutaSQL
        End If
Ret15:
        ' TipoSituacao guards all five CPJ_PROCESSO columns; ValorEstimPedido is last, so it gets
        ' 4.
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "TipoSituacao") Then
            vProcesso = "Alterando CPJ_PROCESSO"
            vSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            vSQL = vSQL & "TipoSituacao " & fTpDado(3, 0, False, 3)
            vSQL = vSQL & "TipoProbabilidade " & fTpDado(3, 0, False, 3)
            vSQL = vSQL & "TipoIntegracao " & fTpDado(3, 0, False, 3)
            vSQL = vSQL & "EventoFuturo " & fTpDado(3, 0, False, 3)
            vSQL = vSQL & "ValorEstimPedido " & fTpDado(7, 0, False, 4)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(16)
            GoTo ExecutaSQL
        End If
Ret16:
        If Not fSeJaExisteTabela("CPJ_PROCESSO_PRAZO") Then
            vProcesso = "Criando CPJ_PROCESSO_PRAZO"
            vSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_PRAZO ("
            vSQL = vSQL & "CodProcesso " & fTpDado(10, 30, True, 0)
            vSQL = vSQL & "TipoFase " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "DataFase " & fTpDado(8, 0, True, 0)
            vSQL = vSQL & "CodigoPrazo " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "DataPublicacao " & fTpDado(8, 0, True, 0)
            vSQL = vSQL & "DataVencimento " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "DataProtocolo " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "Constraint PK_PROC_PRAZO "
            ' The key includes both dates, so one deadline code can repeat for the same phase with
            ' different DataFase or DataPublicacao values.
            vSQL = vSQL & "Primary Key(CodProcesso, TipoFase, DataFase, CodigoPrazo, DataPublicacao)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(17)
            GoTo ExecutaSQL
        End If
Ret17:
        If Not fSeJaExisteTabela("EML_AVISO") Then
            vProcesso = "Criando EML_AVISO"
            vSQL = "CREATE " & mTableComplemento & " TABLE EML_AVISO ("
            vSQL = vSQL & "emlCodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "emlCodAviso " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "emlDataEnvio " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "Constraint PK_EML_AVISO "
            vSQL = vSQL & "Primary Key(emlCodPessoa, emlCodAviso)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(18)
            GoTo ExecutaSQL
        End If
Ret18:
        ' A single guarded column, so the guard and the added column are the same.
        If Not fSeJaExisteColuna("CAD_MUNICIPIO", "CodMunIBGE") Then
            vProcesso = "Alterando CAD_MUNICIPIO"
            vSQL = "ALTER TABLE CAD_MUNICIPIO" & sInc & sAP
            vSQL = vSQL & "CodMunIBGE " & fTpDado(10, 20, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(19)
            GoTo ExecutaSQL
        End If
Ret19:
        If Not fSeJaExisteColuna("BXD_BAIXADA_DET", "IdSelecao") Then
            vProcesso = "Alterando BXD_BAIXADA_DET"
            vSQL = "ALTER TABLE BXD_BAIXADA_DET" & sInc & sAP
            vSQL = vSQL & "IdSelecao " & fTpDado(10, 20, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(20)
            GoTo ExecutaSQL
        End If
Ret20:
        ' Four columns guarded by Observacao1; Observacao4 closes the list with 4.
        If Not fSeJaExisteColuna("BXD_HIST_BAIXADA", "Observacao1") Then
            vProcesso = "Alterando BXD_HIST_BAIXADA"
            vSQL = "ALTER TABLE BXD_HIST_BAIXADA" & sInc & sAP
            vSQL = vSQL & "Observacao1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "Observacao4 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(21)
            GoTo ExecutaSQL
        End If
Ret21:
        If Not fSeJaExisteColuna("CONTA_CONTABIL", "ccoCodContabilManad") Then
            vProcesso = "Alterando CONTA_CONTABIL"
            vSQL = "ALTER TABLE CONTA_CONTABIL" & sInc & sAP
            vSQL = vSQL & "ccoCodContabilManad " & fTpDado(10, 17, False, 2)
            vSQL = vSQL & sFP
            pilhaRetorno.Push(22)
            GoTo ExecutaSQL
        End If
Ret22:
        ' The three AVD_FICHA_GESTAO tables share the leading key columns Edicao through
        ' CodLotacao. CORPO and TABULADA add CodMeta to the key.
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_CORPO") Then
            vProcesso = "Criando AVD_FICHA_GESTAO_CORPO"
            vSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_CORPO ("
            vSQL = vSQL & "Edicao " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "CodMeta " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "DataInicial " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "DataFinal " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "Peso " & fTpDado(7, 0, False, 0)
            vSQL = vSQL & "Indicador " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Constraint PK_AFGC "
            vSQL = vSQL & "Primary Key(Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodMeta) "
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(23)
            GoTo ExecutaSQL
        End If
Ret23:
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_HEADER") Then
            vProcesso = "Criando AVD_FICHA_GESTAO_HEADER"
            vSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_HEADER ("
            vSQL = vSQL & "Edicao " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            vSQL = vSQL & "Constraint PK_AFGH "
            vSQL = vSQL & "Primary Key(Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao) "
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(24)
            GoTo ExecutaSQL
        End If
Ret24:
        If Not fSeJaExisteTabela("AVD_FICHA_GESTAO_TABULADA") Then
            vProcesso = "Criando AVD_FICHA_GESTAO_TABULADA"
            vSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_GESTAO_TABULADA ("
            vSQL = vSQL & "Edicao " & fTpDado(10, 10, True, 0)
            vSQL = vSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "P_EmpLotac " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "CodMeta " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "NotaSemestral " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "NotaAnual " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "Constraint PK_AFGT "
            vSQL = vSQL & "Primary Key(Edicao, CodEmpresa, NroFilial, P_EmpLotac, CodLotacao, CodMeta) "
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(25)
            GoTo ExecutaSQL
        End If
Ret25:
        ' CodMeta is the sole key here, matching the CodMeta key column of the ficha tables
        ' created just before.
        If Not fSeJaExisteTabela("AVD_META") Then
            vProcesso = "Criando AVD_META"
            vSQL = "CREATE " & mTableComplemento & " TABLE AVD_META ("
            vSQL = vSQL & "CodMeta " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            vSQL = vSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Constraint PK_AVD_META "
            vSQL = vSQL & "Primary Key(CodMeta) "
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(26)
            GoTo ExecutaSQL
        End If
Ret26:
        If Not fSeJaExisteTabela("AVD_NIVEL_VINC_COMP") Then
            vProcesso = "Criando AVD_NIVEL_VINC_COMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE AVD_NIVEL_VINC_COMP ("
            vSQL = vSQL & "CodNivel " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            vSQL = vSQL & "Constraint PK_NIV_VIN_COMP "
            vSQL = vSQL & "Primary Key(CodNivel, CodCompetencia) "
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            pilhaRetorno.Push(27)
            GoTo ExecutaSQL
        End If
Ret27:
        vProcesso = "Alterando DB_VERSAO"
        ' Deleting the version row first means a repeated run of this step leaves one row, not
        ' two.
        vSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP12'"
        pilhaRetorno.Push(28)
        GoTo ExecutaSQL
Ret28:
        ' The INSERT has no column list, so values must follow the column order of DB_VERSAO: the
        ' version code, then the date.
        vSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and then passed to CR_fFormatDataEdit with
        ' mClasseBD, so the date literal is built according to the database class.
        vSQL = vSQL & "'7750SP12'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        pilhaRetorno.Push(29)
        GoTo ExecutaSQL
Ret29:
        ' Reached once every step has either run or been skipped, or when the user continued past
        ' errors.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack12 = ""

' Common exit for both success and an aborted update; it closes the progress window.
Final:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        ' The message carries the error number, description, current step name and full SQL text,
        ' so the failing statement can be identified.
        vErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & vSQL
        ' Yes resumes at the statement after the one that failed. For a failure inside ExecutaSQL,
        ' that leads on to the progress update and the pop, so the sequence continues with the
        ' next step.
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' On No the message becomes the result. Resume Final clears the error state while leaving
        ' through Final.
        fSvcPack12 = vErro
        Resume Final

' Shared subroutine entered only by GoTo with a label number already pushed. It is never reached
' by falling through, because Exit Function and Resume Final both leave before it.
ExecutaSQL:
        'Grava as atualizações no Postgres também
        Call AtualizaPostgres(vSQL)

        ' Runs after the mirrored call, so a statement rejected here has already been passed to
        ' AtualizaPostgres.
        mHdlADO.Execute(vSQL)

        'Função que seta o tamanho de campo nulo
        If mClasseBD = 0 Then
            ' ALTER statements return 0 here and skip the name lookup; only CREATE statements set
            ' a permission on a new table.
            nPosIni = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                nPosFim = InStr(vSQL, "(")
                ' The name starts right after the prefix and ends just before the first "(", and
                ' Trim removes the spaces around it. For "CREATE <complement> TABLE PROCPED (",
                ' the result is "PROCPED".
                sTabela = Trim(Mid(vSQL, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosFim - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        ' Incremented only after a successful Execute, or after the user chose to continue past an
        ' error in it.
        nQtde += 1
        nPosIni = oProg.CR_SetProgresso(vProcesso, CShort(nQtde * nQtdeProcessos))
        VB6Methods.DoEvents6()

Retorno:
        ' An empty stack means ExecutaSQL was reached without a pushed label. Raising error 3
        ' routes this to ErrorHandler instead of calling Pop on an empty stack.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each number maps to the label right after the step that pushed it. A new step needs a
        ' new number, a new label and a new Case here.
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo Ret1
            Case 2
                GoTo Ret2
            Case 3
                GoTo Ret3
            Case 4
                GoTo Ret4
            Case 5
                GoTo Ret5
            Case 6
                GoTo Ret6
            Case 7
                GoTo Ret7
            Case 8
                GoTo Ret8
            Case 9
                GoTo Ret9
            Case 10
                GoTo Ret10
            Case 11
                GoTo Ret11
            Case 12
                GoTo Ret12
            Case 13
                GoTo Ret13
            Case 14
                GoTo Ret14
            Case 15
                GoTo Ret15
            Case 16
                GoTo Ret16
            Case 17
                GoTo Ret17
            Case 18
                GoTo Ret18
            Case 19
                GoTo Ret19
            Case 20
                GoTo Ret20
            Case 21
                GoTo Ret21
            Case 22
                GoTo Ret22
            Case 23
                GoTo Ret23
            Case 24
                GoTo Ret24
            Case 25
                GoTo Ret25
            Case 26
                GoTo Ret26
            Case 27
                GoTo Ret27
            Case 28
                GoTo Ret28
            Case 29
                GoTo Ret29
        End Select

    End Function

End Module
