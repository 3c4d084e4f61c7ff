' Drops and recreates three tables, MOV_FINANCEIRO_HEADER, MOV_FINANCEIRO_DETALHE and
' CONTABIL_TRAB_PROJ_ATIV_CPAG, in that order, reporting progress through oProg. Each step puts
' its statement in sSQL and its name in sProcesso, pushes the number of the label to come back to
' onto nPilha, and jumps to ExecutaDDL. ExecutaDDL runs the statement, advances the progress bar,
' pops the number and jumps back, so the stack and GoTo work as a subroutine call and return. The
' tablespace check must come before any DDL, because the CREATE statements for mClasseBD = 1
' splice in gsTSDADOS and gsTSINDEX. The function returns an empty string on success and a message
' otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack1
    ' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Const ADC_SHORT As Short = 3
    Private Const ADC_LONG As Short = 4
    Private Const ADC_DOUBLE As Short = 7
    Private Const ADC_DATA As Short = 8
    Private Const ADC_STR As Short = 10

    ''' <summary>
    ''' Returns "" once every step has run, "Tablespaces não informadas!" when the tablespace dialog
    ''' does not confirm, or the formatted error text when the user declines to continue after a
    ''' failure.
    ''' </summary>
    Function fSvcPack519() As String

        Dim sSQL As String

        Dim lInStr As Short
        Dim lInStr1 As Short
        Dim sNomeTab As String
        Dim sMsgErro As String

        Dim sProcesso As String

        Dim sAlt As String

        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        ' Holds the label number to return to after ExecutaDDL. Each push is popped before the
        ' next push, so it never holds more than one entry here.
        Dim nPilha As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo TrataErro

        '----------------------------------------------------------------------
        sSQL = ""

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 519"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        Dim pct_pasta As Double
        Dim pct_pas As Short
        pct_pasta = 100 / 6
        pct_pas = 0

        ' pct_pasta is one share for each of the six statements this update can run, and pct_pas
        ' counts executed statements, so the progress value stays within 100.
        oProg.CR_SetProgresso("Verificação", pct_pasta * 1)
        DoEvents6()


        'Verificação dos lugares de dados e de índices
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' This path goes to Fim, so CR_Termina is called here too.
            If (Not gfTSStatus) Then
                fSvcPack519 = "Tablespaces não informadas!"
                GoTo Fim
            End If
        End If


        '----------------------------------------------------------------------
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '----------------------------------------------------------------------
        If fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
            ' Dropping first means the table is rebuilt from the column list below on every run,
            ' and its existing rows are discarded. After the DROP runs, the pop returns to label
            ' 1.
            sProcesso = "Removendo MOV_FINANCEIRO_HEADER"
            sSQL = "DROP TABLE MOV_FINANCEIRO_HEADER"
            nPilha.Push(1)
            GoTo ProcDML
        End If
1:
        ' This is checked again after the drop. On a database without the table the drop is
        ' skipped and control arrives here directly.
        If Not fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
            sProcesso = "Criando MOV_FINANCEIRO_HEADER"

            ' The text between CREATE and TABLE must match the prefix ExecutaDDL searches for when
            ' it extracts the table name for Access.
            sSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_HEADER ("
            ' Column fragments are joined with no separator in between, so each fTpDado result has
            ' to carry its own trailing separator for the statement to parse. True is passed
            ' exactly for the seven columns named in the primary key below.
            sSQL = sSQL & "ID_DATA_GERACAO " & fTpDado(ADC_DATA, 0, True, 0)
            sSQL = sSQL & "ID_HORA_GERACAO " & fTpDado(ADC_STR, 8, True, 0)
            sSQL = sSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(ADC_STR, 3, True, 0)
            sSQL = sSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(ADC_STR, 3, False, 0)
            sSQL = sSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(ADC_STR, 4, True, 0)
            sSQL = sSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_COMPETENCIA " & fTpDado(ADC_STR, 7, True, 0)
            sSQL = sSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(ADC_STR, 4, True, 0)
            sSQL = sSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_SIGLA_AREA " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_TITULO " & fTpDado(ADC_STR, 50, True, 0)
            sSQL = sSQL & "ID_SERIE " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_CALENDARIO " & fTpDado(ADC_STR, 4, False, 0)
            sSQL = sSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_FLOUT " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_FLOUT_SINAL " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_FLOUT_A_P " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_NATUREZA_DESPESA " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_DATA_EMISSAO " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_PATR_AFETACAO_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_DATA_VENCIMENTO " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_INVOICE " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_STATUS_TITULO " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_VALOR_TOTAL_TITULO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_TEXTO_ERRO " & fTpDado(ADC_STR, 2000, False, 0)
            sSQL = sSQL & "ID_DATA_SYSTEM " & fTpDado(ADC_STR, 10, False, 0)
            ' Both branches build the same primary key; only the mClasseBD = 1 branch places the
            ' index and the table in the tablespaces chosen at the start.
            If mClasseBD = 1 Then
                sSQL = sSQL & "Constraint PK_MOVFINHEA "
                sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO, ID_TITULO)"
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & "Constraint PK_MOVFINHEA "
                sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO, ID_TITULO)"
                sSQL = sSQL & ")"
            End If


            ' Returning to label 2 moves on to the detail table.
            nPilha.Push(2)
            GoTo ProcDML
        End If
2:
        ' Same drop-then-create pattern as the header, with return labels 3 and 4.
        If fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
            sProcesso = "Removendo MOV_FINANCEIRO_DETALHE"
            sSQL = "DROP TABLE MOV_FINANCEIRO_DETALHE"
            nPilha.Push(3)
            GoTo ProcDML
        End If
3:
        If Not fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
            sProcesso = "Criando MOV_FINANCEIRO_DETALHE"

            ' The detail table repeats most header columns and adds line, supplier, employee,
            ' accounting and approver columns.
            sSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_DETALHE ("
            sSQL = sSQL & "ID_DATA_GERACAO " & fTpDado(ADC_DATA, 0, True, 0)
            sSQL = sSQL & "ID_HORA_GERACAO " & fTpDado(ADC_STR, 8, True, 0)
            sSQL = sSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(ADC_STR, 3, True, 0)
            sSQL = sSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(ADC_STR, 3, False, 0)
            sSQL = sSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(ADC_STR, 4, True, 0)
            sSQL = sSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_COMPETENCIA " & fTpDado(ADC_STR, 7, True, 0)
            sSQL = sSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(ADC_STR, 4, True, 0)
            sSQL = sSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_SIGLA_AREA " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_TITULO " & fTpDado(ADC_STR, 50, True, 0)
            sSQL = sSQL & "ID_SERIE " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_CALENDARIO " & fTpDado(ADC_STR, 4, False, 0)
            sSQL = sSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_FLOUT " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_FLOUT_SINAL " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_FLOUT_A_P " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_NATUREZA_DESPESA " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_DATA_EMISSAO " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_DATA_VENCIMENTO " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_INVOICE " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_STATUS_TITULO " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_STATUS_TITULO_DENOMINACAO " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_LINHA " & fTpDado(ADC_STR, 10, True, 0)
            sSQL = sSQL & "ID_TIPO_FORNECEDOR " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_FORNECEDOR_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_TIPO_PESSOA_COLABORADOR " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_MATRICULA_COLABORADOR " & fTpDado(ADC_STR, 10, False, 0)
            sSQL = sSQL & "ID_CPF_COLABORADOR " & fTpDado(ADC_STR, 11, False, 0)
            sSQL = sSQL & "ID_SITUACAO_COLABORADOR " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_SIT_COLAB_DENOMINACAO " & fTpDado(ADC_STR, 30, False, 0)
            sSQL = sSQL & "ID_RAZAO_SOCIAL_FORNECEDOR " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_NATUREZA_LANCAMENTO " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "ID_CONTA_CONTABIL " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_HISTORICO_CONTABIL " & fTpDado(ADC_STR, 130, False, 0)
            sSQL = sSQL & "ID_CLASSE_FINANCEIRA_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_CENTRO_CUSTO_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_CENTRO_CUSTO_DENOMINACAO " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_PATR_AFETACAO_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_MAOOBRA_CODIGO " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "ID_MAOOBRA_DENOMINACAO " & fTpDado(ADC_STR, 50, False, 0)
            sSQL = sSQL & "ID_TIME_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_TIME_DENOMINACAO " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_PROJETO_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_PROJETO_DENOMINACAO " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_PROJETO_ATIVIDADE_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_PROJETO_ATIVIDADE_DENOM " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_VALOR " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_MOEDA " & fTpDado(ADC_STR, 3, False, 0)
            sSQL = sSQL & "ID_APROVADOR_CODIGO " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "ID_APROVADOR_DENOMINACAO " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_APROVADOR_EMAIL " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_USR_HUMANUS_GERADOR " & fTpDado(ADC_STR, 15, False, 0)
            sSQL = sSQL & "ID_USR_HUMANUS_GERADOR_DENOM " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_USR_HUMANUS_GERADOR_EMAIL " & fTpDado(ADC_STR, 70, False, 0)
            sSQL = sSQL & "ID_TEXTO_ERRO " & fTpDado(ADC_STR, 2000, False, 0)
            sSQL = sSQL & "ID_DATA_SYSTEM " & fTpDado(ADC_STR, 10, False, 0)
            If mClasseBD = 1 Then
                sSQL = sSQL & "Constraint PK_MOVFINDET "
                ' The detail key is the header's seven-column key plus ID_LINHA, so one header
                ' title can have many detail lines.
                sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO,ID_TITULO, ID_LINHA)"
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & "Constraint PK_MOVFINDET "
                sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO,ID_TITULO, ID_LINHA)"
                sSQL = sSQL & ")"
            End If
            nPilha.Push(4)
            GoTo ProcDML
        End If
4:
        ' Third table, with return labels 5 and 6.
        If fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV_CPAG") Then
            sProcesso = "Removendo CONTABIL_TRAB_PROJ_ATIV_CPAG"
            sSQL = "DROP TABLE CONTABIL_TRAB_PROJ_ATIV_CPAG"
            nPilha.Push(5)
            GoTo ProcDML
        End If
5:
        If Not fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV_CPAG") Then
            sProcesso = "Criando CONTABIL_TRAB_PROJ_ATIV_CPAG"

            sSQL = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV_CPAG ("
            ' Unlike the two tables above, this one mixes small and long integers, NUMERIC and
            ' date columns, and its key spans ten columns ending in cttDataHora.
            sSQL = sSQL & "cttCodEmpresa " & fTpDado(ADC_STR, 3, True, 0)
            sSQL = sSQL & "cttNroFilial " & fTpDado(ADC_SHORT, 0, True, 0)
            sSQL = sSQL & "cttCodCentroCusto " & fTpDado(ADC_STR, 17, True, 0)
            sSQL = sSQL & "cttCodLotacao " & fTpDado(ADC_STR, 17, True, 0)
            sSQL = sSQL & "cttCodProjeto " & fTpDado(ADC_STR, 17, True, 0)
            sSQL = sSQL & "cttCodAtividade " & fTpDado(ADC_STR, 17, True, 0)
            sSQL = sSQL & "cttCodPessoa " & fTpDado(ADC_LONG, 0, True, 0)
            sSQL = sSQL & "cttCodGrupo " & fTpDado(ADC_SHORT, 0, False, 0)
            sSQL = sSQL & "cttCodSubGrupo " & fTpDado(ADC_SHORT, 0, True, 0)
            sSQL = sSQL & "cttCodContaEstrutMestra " & fTpDado(ADC_STR, 17, True, 0)
            sSQL = sSQL & "cttValor " & fTpDado(ADC_DOUBLE, 0, False, 0)
            sSQL = sSQL & "cttTipoSalar " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "cttCodReceb " & fTpDado(ADC_STR, 1, False, 0)
            sSQL = sSQL & "cttTipoPessoa " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "cttCodMaoObra " & fTpDado(ADC_STR, 2, False, 0)
            sSQL = sSQL & "cttRefer " & fTpDado(ADC_DOUBLE, 7, False, 0)
            sSQL = sSQL & "cttCodTime " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "cttDataPagto " & fTpDado(ADC_DATA, 0, False, 0)
            sSQL = sSQL & "cttDataGeracao " & fTpDado(ADC_DATA, 0, False, 0)
            sSQL = sSQL & "cttHoraGeracao " & fTpDado(ADC_STR, 8, False, 0)
            sSQL = sSQL & "cttDataHora " & fTpDado(ADC_STR, 28, True, 0)
            sSQL = sSQL & "cttCodPatrAfetado " & fTpDado(ADC_STR, 17, False, 0)
            sSQL = sSQL & "cttDataCompetencia " & fTpDado(ADC_LONG, 0, False, 0)
            If mClasseBD = 1 Then
                sSQL = sSQL & "Constraint PK_CTBTRPRATCPG "
                sSQL = sSQL & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodSubGrupo,cttCodContaEstrutMestra,cttDataHora)"
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & "Constraint PK_CTBTRPRATCPG "
                sSQL = sSQL & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodSubGrupo,cttCodContaEstrutMestra,cttDataHora)"
                sSQL = sSQL & ")"
            End If
            ' No GoTo follows, because ProcDML is the next label and execution falls through to
            ' it. Popping 6 afterwards leads to Versao.
            nPilha.Push(6)

        Else
            ' Reached when the table still exists at this point, for example when its DROP failed
            ' and the user chose to continue. The function then finishes with success without
            ' recreating it.
            GoTo Versao
        End If


ProcDML:
        ' The jump skips the Versao, Fim and TrataErro blocks that sit between here and
        ' ExecutaDDL.
        GoTo ExecutaDDL

Versao:
        ' Forces the bar to 100 even when fewer than six statements ran because some tables were
        ' absent and their DROPs were skipped.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack519 = ""

Fim:
        ' Every ending passes through here: success, a refused tablespace dialog, and an error the
        ' user chose not to continue past.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message combines the error number and description with the current step name and the
        ' exact SQL, so the failing statement can be identified.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description
        sMsgErro = sMsgErro & vbNewLine & "Processo: " & sProcesso
        sMsgErro = sMsgErro & vbNewLine & sSQL
        ' Yes resumes at the statement after the failing one. If mHdlADO.Execute failed, the run
        ' still advances the progress bar, pops the stack and returns to the next step.
        If MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' No returns the message as the result, and Resume Fim clears the error state while still
        ' closing the progress window.
        fSvcPack519 = sMsgErro
        Resume Fim

ExecutaDDL:
        ' The same statement text is passed to AtualizaPostgres and then executed on mHdlADO.
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        ' For Access, each newly created table gets sSetPermiteStrNula applied. DROP statements do
        ' not contain the CREATE prefix, so InStr returns 0 and they are skipped.
        If mClasseBD = 0 Then 'ACCESS
            lInStr = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If lInStr <> 0 Then
                ' The first "(" is the one opening the column list, which follows the table name
                ' directly.
                lInStr1 = InStr(sSQL, "(")
                ' The text is cut between the end of the CREATE prefix and the first "(", and Trim removes
                ' the surrounding spaces.
                sNomeTab = Trim(Mid(sSQL, lInStr + Len("CREATE " & mTableComplemento & " TABLE"), lInStr1 - lInStr - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTab)
            End If
        End If


        '-- barra de progresso --------------------------------------------------
        pct_pas = pct_pas + 1
        ' Each executed statement adds one share. After three statements the bar shows 3 × 16.67 =
        ' 50, and after all six it shows 100.
        lInStr = oProg.CR_SetProgresso(sProcesso, pct_pas * pct_pasta)
        DoEvents6()


        '-- pilha -----------------------------------------------------------
        If nPilha.Count = 0 Then Err.Raise(3)
        ' The popped number selects the label that follows the step just executed. Labels 1 to 5
        ' each check the next table operation.
        Select Case nPilha.Pop()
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
                ' Value 6 is pushed only after the last CREATE, so popping it ends the update
                ' through Versao.
                GoTo Versao

        End Select


    End Function
End Module
