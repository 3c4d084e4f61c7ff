Imports VBLibrary

Partial Module Pack1
    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Enum eTipoBancoDado
        eAccess = 0
        eOracle = 1
    End Enum

    ''' <summary>
    ''' Runs update 509 and returns "" when every step finished, the error text when the user stops
    ''' after an error, or a message when the Oracle tablespaces are not supplied. The header,
    ''' detail and supplier tables are dropped and recreated on every run, so any rows they hold are
    ''' lost; only the added columns are guarded against a second run.
    ''' </summary>
    Function fSvcPack509() As String
On Error GoTo Trata_Erro
    Dim sSQL As String = ""
    Dim lLinCab As Short
    Dim lLenNome As Short
    Dim sNomeTable As String = ""
    Dim mAlt As String = ""
    Dim sProcesso As String = ""
    Dim iPasso As Short
    Dim sPasso As Double
    Dim sText As String = ""

    Dim LeuRegistro As Boolean
    ' Emulates a shared subroutine: each step pushes its return number, jumps to Exec_Proc, and
    ' Exec_Proc pops the number to jump back to the label that follows that step.
    Dim StackProc As Stack(Of Integer) = New Stack(Of Integer)

    Const MAX As Double = 100

    'Manutenção dos campos das tabelas do fluxo financeiro
    Dim mInc As String = ""
    Dim mAP As String = ""
    Dim mFP As String = ""

    oProg.CR_iAtivaGlobal = False
    oProg.CR_iPermiteInterromper = False
    oProg.CR_iTituloJanela = "Atualização 509"
    oProg.CR_iTituloProcesso = "Atualizando tabelas..."

    ' Each executed step moves the progress by sPasso, one ninth of MAX, so with all nine steps
    ' run the value sent reaches 100.
    sPasso = MAX / 9
    iPasso = 0
    'Requisita Tablespace
    oProg.CR_SetProgresso("Verificação", CShort(sPasso * 1))
    VB6Methods.DoEvents6()

    'Se Oracle requisita as tablespaces
    If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
        sProcesso = "Solicitação Tablespaces"
        SPTablespace.Show(1, Nothing)
        ' If the tablespace dialog is cancelled, the function leaves before any SQL runs, so
        ' nothing in the database is changed.
        If gfTSStatus = False Then
            fSvcPack509 = "Tablespaces não informadas!"
            oProg.CR_Termina()
            Exit Function
        End If

    End If

    'Quadro 001 ---------------------------------------------------------------------------------------------------------------------------------------

    Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

    ' The column check lets the update be run again without failing on a column that was already
    ' added.
    If Not fSeJaExisteColuna("FIN_ESPECIE_PAGTO", "GeraHeader") Then

        'FIN_ESPECIE_PAGTO
        sProcesso = "Alterando FIN_ESPECIE_PAGTO"
        ' The ALTER text is built from the fragments InicializaVariaveis fills in, so the same
        ' lines serve every database class.
        sSQL = "ALTER TABLE FIN_ESPECIE_PAGTO" & mInc & mAP
        sSQL = sSQL & "GeraHeader " & fTpDado(3, 0, False, 4) & mFP

        ' The number pushed must match a Case in the Select below that jumps back to the label
        ' after this block.
        StackProc.Push(1)
        GoTo Exec_Proc
    End If
L0:

    If Not fSeJaExisteColuna("FIN_ESPECIE_PAGTO", "UtilizaCalendario") Then
        'FIN_ESPECIE_PAGTO
        sProcesso = "Alterando FIN_ESPECIE_PAGTO"
        sSQL = "ALTER TABLE FIN_ESPECIE_PAGTO" & mInc & mAP
        sSQL = sSQL & "UtilizaCalendario " & fTpDado(3, 0, False, 4) & mFP

        StackProc.Push(2)
        GoTo Exec_Proc
    End If
L1:

    ' If the DROP fails and the user chooses to continue, the table still exists and the following
    ' CREATE block is skipped, so the old layout stays in place.
    If fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
        sProcesso = "Removendo MOV_FINANCEIRO_HEADER"
        sSQL = "DROP TABLE MOV_FINANCEIRO_HEADER"

        StackProc.Push(3)
        GoTo Exec_Proc
    End If
L2:

    ' This check is made after the drop, so it is true on a normal run and the table is always
    ' recreated.
    If Not fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
        sProcesso = "Criando MOV_FINANCEIRO_HEADER"
        sSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_HEADER ("
        sSQL = sSQL & "ID_DATA_GERACAO " & fTpDado(8, 0, True, 0) 'Data em que foi gerado o arquivo (tabela - principal)
        sSQL = sSQL & "ID_HORA_GERACAO " & fTpDado(10, 8, True, 0) 'Hora em que foi gerado o arquivo (tabela - principal)
        sSQL = sSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(10, 3, True, 0) 'Código da empresa (humanus) que será gerada a interface (tabela - principal)
        sSQL = sSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(10, 70, False, 0) 'Razão social da empresa (tabela humanus)
        sSQL = sSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 3, False, 0) 'Código da empresa (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(10, 70, False, 0) 'Razão social da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0) 'Super código da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(10, 4, True, 0) 'Código da filial (humanus) que será gerada a interface (tabela - principal)
        sSQL = sSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(10, 70, False, 0) 'Razão social da empresa (tabela humanus)
        sSQL = sSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(10, 17, False, 0) 'Código da filial (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0) 'Super código da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_COMPETENCIA " & fTpDado(10, 7, True, 0) 'Competencia de pagtos (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(10, 4, True, 0) 'Especie de pagamento (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(10, 50, False, 0) 'Descrição da esp. de pagto (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_SIGLA_AREA " & fTpDado(10, 2, False, 0) 'Sigla de area (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(10, 2, False, 0) 'Sigla de pagamento (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_TITULO " & fTpDado(10, 50, True, 0) 'Título a pagar (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_SERIE " & fTpDado(10, 2, False, 0) 'Série do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_CALENDARIO " & fTpDado(10, 4, False, 0) 'Código do calendário usado para esp.pagto (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(10, 30, False, 0) 'Denominação do calendário usado para esp.pagto (Sistema Financeiro - tabela FIN_CALENDARIO)
        sSQL = sSQL & "ID_FLOUT " & fTpDado(10, 2, False, 0) 'Código do dia de geração de título (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_FLOUT_SINAL " & fTpDado(10, 1, False, 0) 'Sinal do fluxo (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_FLOUT_A_P " & fTpDado(10, 1, False, 0) 'Sinal do fluxo (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_NATUREZA_DESPESA " & fTpDado(10, 10, False, 0) 'Código da natureza de despesa (Sistema Financeiro - tabela FIN_NAT_DESPESA)
        sSQL = sSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(10, 50, False, 0) 'Descrição da natureza de despesa (tabela FIN_NAT_DESPESA)
        sSQL = sSQL & "ID_DATA_EMISSAO " & fTpDado(10, 10, False, 0) 'Data de emissão (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_DATA_VENCIMENTO " & fTpDado(10, 10, False, 0) 'Data de vencimento (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_INVOICE " & fTpDado(10, 50, False, 0) 'Invoice (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_STATUS_TITULO " & fTpDado(10, 2, False, 0) 'Status do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_VALOR_TOTAL_TITULO " & fTpDado(10, 17, False, 0) 'Valor total do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_TEXTO_ERRO " & fTpDado(10, 2000, False, 0) 'Mensagem de erro (tabela temporária)
        sSQL = sSQL & "ID_DATA_SYSTEM " & fTpDado(10, 10, False, 0) 'Campo de data usado no processamento da interface (tabela - principal)

        ' Every column in the primary key is one declared with True as the third argument of
        ' fTpDado; keep the two lists in step when adding or removing key columns.
        sSQL = sSQL & "Constraint PK_MOVFINHEA "
        sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO, ID_TITULO)"

        ' On Oracle the index tablespace clause belongs to the key constraint and must come before
        ' the closing parenthesis, while the data tablespace comes after it. Both names come from
        ' the request made at the start.
        If mClasseBD = eTipoBancoDado.eOracle Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX

            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If

        StackProc.Push(4)
        GoTo Exec_Proc
    End If
L3:

    If fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
        sProcesso = "Removendo MOV_FINANCEIRO_DETALHE"
        sSQL = "DROP TABLE MOV_FINANCEIRO_DETALHE"

        StackProc.Push(5)
        GoTo Exec_Proc
    End If
L4:

    If Not fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
        sProcesso = "Criando MOV_FINANCEIRO_DETALHE"
        sSQL = "CREATE " & mTableComplemento & " TABLE MOV_FINANCEIRO_DETALHE ("
        sSQL = sSQL & "ID_DATA_GERACAO " & fTpDado(8, 0, True, 0) 'Data em que foi gerado o arquivo (tabela - principal)
        sSQL = sSQL & "ID_HORA_GERACAO " & fTpDado(10, 8, True, 0) 'Hora em que foi gerado o arquivo (tabela - principal)
        sSQL = sSQL & "ID_EMP_CODIGO_HUMANUS " & fTpDado(10, 3, True, 0) 'Código da empresa (humanus) que será gerada a interface (tabela - principal)
        sSQL = sSQL & "ID_EMP_RAZAO_SOC_HUMANUS " & fTpDado(10, 70, False, 0) 'Razão social da empresa (tabela humanus)
        sSQL = sSQL & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 3, False, 0) 'Código da empresa (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_EMP_RAZAO_SOC_FIN_CONT " & fTpDado(10, 70, False, 0) 'Razão social da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_EMP_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0) 'Super código da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_FILIAL_CODIGO_HUMANUS " & fTpDado(10, 4, True, 0) 'Código da filial (humanus) que será gerada a interface (tabela - principal)
        sSQL = sSQL & "ID_FILIAL_DENOMINACAO_HUMANUS " & fTpDado(10, 70, False, 0) 'Razão social da empresa (tabela humanus)
        sSQL = sSQL & "ID_FILIAL_COD_FIN_CONTABIL " & fTpDado(10, 17, False, 0) 'Código da filial (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_FILIAL_SUP_FIN_CONTABIL " & fTpDado(10, 30, False, 0) 'Super código da empresa (Sistema Financeiro - tabela CEMPRESA)
        sSQL = sSQL & "ID_COMPETENCIA " & fTpDado(10, 7, True, 0) 'Competencia de pagtos (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_ESPECIE_PAGAMENTO " & fTpDado(10, 4, True, 0) 'Especie de pagamento (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_ESPECIE_PAGAMENTO_DENOM " & fTpDado(10, 50, False, 0) 'Descrição da esp. de pagto (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_SIGLA_AREA " & fTpDado(10, 2, False, 0) 'Sigla de area (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_SIGLA_PAGAMENTO " & fTpDado(10, 2, False, 0) 'Sigla de pagamento (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_TITULO " & fTpDado(10, 50, True, 0) 'Título a pagar (Sistema Financeiro - tabela - principal)
        sSQL = sSQL & "ID_SERIE " & fTpDado(10, 2, False, 0) 'Série do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_CALENDARIO " & fTpDado(10, 4, False, 0) 'Código do calendário usado para esp.pagto (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_CALENDARIO_DENOMINACAO " & fTpDado(10, 30, False, 0) 'Denominação do calendário usado para esp.pagto (Sistema Financeiro - tabela FIN_CALENDARIO)
        sSQL = sSQL & "ID_FLOUT " & fTpDado(10, 2, False, 0) 'Código do dia de geração de título (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_FLOUT_SINAL " & fTpDado(10, 1, False, 0) 'Sinal do fluxo (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_FLOUT_A_P " & fTpDado(10, 1, False, 0) 'Sinal do fluxo (Sistema Financeiro - tabela FIN_ESPECIE_PAGTO)
        sSQL = sSQL & "ID_NATUREZA_DESPESA " & fTpDado(10, 10, False, 0) 'Código da natureza de despesa (Sistema Financeiro - tabela FIN_NAT_DESPESA)
        sSQL = sSQL & "ID_NATUREZA_DESPESA_DENOM " & fTpDado(10, 50, False, 0) 'Descrição da natureza de despesa (tabela FIN_NAT_DESPESA)
        sSQL = sSQL & "ID_DATA_EMISSAO " & fTpDado(10, 10, False, 0) 'Data de emissão (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_DATA_VENCIMENTO " & fTpDado(10, 10, False, 0) 'Data de vencimento (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_INVOICE " & fTpDado(10, 50, False, 0) 'Invoice (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_STATUS_TITULO " & fTpDado(10, 2, False, 0) 'Status do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_STATUS_TITULO_DENOMINACAO " & fTpDado(10, 50, False, 0) 'Denominação do status do titulo (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_LINHA " & fTpDado(10, 10, True, 0) 'Numero da linha (tabela temporária)
        sSQL = sSQL & "ID_TIPO_FORNECEDOR " & fTpDado(10, 1, False, 0) 'Tipo de fornecedor (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_FORNECEDOR_CODIGO " & fTpDado(10, 17, False, 0) 'Código do fornecedor (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_TIPO_PESSOA_COLABORADOR " & fTpDado(10, 10, False, 0) 'Tipo de pessoa (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_MATRICULA_COLABORADOR " & fTpDado(10, 10, False, 0) 'Matricula do colaborador (Humanus - tabela FUN_FUNCIONARIO)
        sSQL = sSQL & "ID_CPF_COLABORADOR " & fTpDado(10, 11, False, 0) 'CPF do colaborador (Humanus - tabela FUN_FUNCIONARIO)
        sSQL = sSQL & "ID_SITUACAO_COLABORADOR " & fTpDado(10, 2, False, 0) 'Situação do titulo (tabela temporária)
        sSQL = sSQL & "ID_SIT_COLAB_DENOMINACAO " & fTpDado(10, 30, False, 0) 'Denominação da Situação do titulo (tabela temporária)
        sSQL = sSQL & "ID_RAZAO_SOCIAL_FORNECEDOR " & fTpDado(10, 70, False, 0) 'Razão Social do Fornecedor (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_NATUREZA_LANCAMENTO " & fTpDado(10, 1, False, 0) 'Natureza (D ou C) (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_CONTA_CONTABIL " & fTpDado(10, 17, False, 0) 'Codigo da conta contabil (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_CLASSE_FINANCEIRA_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo da classe financeira (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_CENTRO_CUSTO_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo do centro de custo (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_CENTRO_CUSTO_DENOMINACAO " & fTpDado(10, 70, False, 0) 'Denominação do centro de custo (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_PATR_AFETACAO_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo patr/afetação (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_MAOOBRA_CODIGO " & fTpDado(10, 2, False, 0) 'Codigo da mão-de-obra (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_MAOOBRA_DENOMINACAO " & fTpDado(10, 50, False, 0) 'Denominação da mão-de-obra (Sistema Financeiro - tabela FIN_MO_PCI_PJ)
        sSQL = sSQL & "ID_TIME_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo do time (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_TIME_DENOMINACAO " & fTpDado(10, 70, False, 0) 'Denominação do time (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_PROJETO_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo do projeto (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_PROJETO_DENOMINACAO " & fTpDado(10, 70, False, 0) 'Denominação do projeto (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_PROJETO_ATIVIDADE_CODIGO " & fTpDado(10, 17, False, 0) 'Codigo da atividade do projeto (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_PROJETO_ATIVIDADE_DENOM " & fTpDado(10, 70, False, 0) 'Denominação da atividade do projeto (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_VALOR " & fTpDado(10, 17, False, 0) 'Valor (Sistema Financeiro - tabela MOV_FINANCEIRO_APROP)
        sSQL = sSQL & "ID_MOEDA " & fTpDado(10, 3, False, 0) 'Código da moeda (Sistema Financeiro - tabela MOV_FINANCEIRO_GR)
        sSQL = sSQL & "ID_APROVADOR_CODIGO " & fTpDado(10, 17, False, 0) 'Aprovador código (Sistema Financeiro - tabela FIN_FORNECFIN)
        sSQL = sSQL & "ID_APROVADOR_DENOMINACAO " & fTpDado(10, 70, False, 0) 'Aprovador denominação (Sistema Financeiro - tabela FIN_FORNECFIN)
        sSQL = sSQL & "ID_APROVADOR_EMAIL " & fTpDado(10, 70, False, 0) 'Aprovador email (Sistema Financeiro - tabela FIN_FORNECFIN)
        sSQL = sSQL & "ID_USR_HUMANUS_GERADOR " & fTpDado(10, 15, False, 0) 'Usuario Humanus Gerador do Titulo(Sistema Central - tabela MOV_FINANCEIRO_LOG)
        sSQL = sSQL & "ID_USR_HUMANUS_GERADOR_DENOM " & fTpDado(10, 70, False, 0) 'Usuario Humanus Gerador do Titulo Denominação (Sistema Central - tabela MOV_FINANCEIRO_LOG)
        sSQL = sSQL & "ID_USR_HUMANUS_GERADOR_EMAIL " & fTpDado(10, 70, False, 0) 'Usuario Humanus Gerador do Titulo e-mail (Sistema Central - tabela MOV_FINANCEIRO_LOG)
        sSQL = sSQL & "ID_TEXTO_ERRO " & fTpDado(10, 2000, False, 0) 'Mensagem de erro (tabela temporária)
        sSQL = sSQL & "ID_DATA_SYSTEM " & fTpDado(10, 10, False, 0) 'Campo de data usado no processamento da interface (tabela - principal)

        ' The detail key repeats the header key and adds ID_LINHA, so one title can hold many
        ' lines.
        sSQL = sSQL & "Constraint PK_MOVFINDET "
        sSQL = sSQL & "Primary Key(ID_DATA_GERACAO, ID_HORA_GERACAO,ID_EMP_CODIGO_HUMANUS,ID_FILIAL_CODIGO_HUMANUS,ID_COMPETENCIA,ID_ESPECIE_PAGAMENTO,ID_TITULO, ID_LINHA)"

        If mClasseBD = eTipoBancoDado.eOracle Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX

            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If

        StackProc.Push(6)
        GoTo Exec_Proc
    End If
L5:
    If fSeJaExisteTabela("FIN_FORNECFIN") Then
        sProcesso = "Removendo FIN_FORNECFIN"
        sSQL = "DROP TABLE FIN_FORNECFIN"

        StackProc.Push(7)
        GoTo Exec_Proc
    End If
L6:
    If Not fSeJaExisteTabela("FIN_FORNECFIN") Then
        sProcesso = "Criando FIN_FORNECFIN"
        sSQL = "CREATE " & mTableComplemento & " TABLE FIN_FORNECFIN ("
        sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Código da empresa  
        sSQL = sSQL & "Codigo " & fTpDado(10, 17, True, 0) 'Código do fornecedor 
        sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0) 'Razão social do fornecedor
        sSQL = sSQL & "Habilitado " & fTpDado(3, 0, False, 0) 'Indica se o fornecedor está habilitado

        sSQL = sSQL & "Constraint PK_FINFORNECFIN "
        sSQL = sSQL & "Primary Key(CodEmpresa, Codigo)"

        If mClasseBD = eTipoBancoDado.eOracle Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX

            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If

        StackProc.Push(8)
        GoTo Exec_Proc
    End If
L7:
    ' The column is added only after FIN_FORNECFIN has been recreated above.
    If Not fSeJaExisteColuna("FIN_ESPECIE_PAGTO", "CodFornecedor") Then
        'FIN_ESPECIE_PAGTO
        sProcesso = "Alterando FIN_ESPECIE_PAGTO"
        sSQL = "ALTER TABLE FIN_ESPECIE_PAGTO" & mInc & mAP
        sSQL = sSQL & "CodFornecedor " & fTpDado(10, 17, False, 2) & mFP

        StackProc.Push(9)
        GoTo Exec_Proc
    End If
L9:

    ' Reached only when the last step returns to L9; an abort goes to Final and keeps the error
    ' text as the result.
    oProg.CR_SetProgresso("Setando Versão", MAX)
    fSvcPack509 = ""

' Both the success path and an abort after an error end the progress window here.
Final:

    'Finaliza o progresso
    oProg.CR_Termina()
    Exit Function

Trata_Erro:

    ' The message shows the error, the step name and the full SQL text so the user can decide
    ' whether the failure matters.
    sText = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL

    ' Yes resumes with the statement after the one that failed; when that was the Execute call,
    ' the step still advances the progress and returns through the stack.
    If VB6Methods.MsgBox6(sText & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
        Resume Next
    Else
        fSvcPack509 = sText
        ' Resume Final clears the error state before the progress window is closed and the error
        ' text is returned.
        Resume Final
    End If

Exec_Proc:
    ' AtualizaPostgres receives the statement before it is run through mHdlADO.
    AtualizaPostgres(sSQL)
    mHdlADO.Execute(sSQL)

    If mClasseBD = eTipoBancoDado.eAccess Then

        ' Only for Access, and only for CREATE statements: the table name is cut from the SQL
        ' text between the CREATE prefix and the opening parenthesis and passed to
        ' sSetPermiteStrNula. The start is taken from the length of the CREATE prefix.
        lLinCab = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")

        If lLinCab <> 0 Then
            lLenNome = InStr(sSQL, "(")
            sNomeTable = Trim(Mid(sSQL, lLinCab + Len("CREATE " & mTableComplemento & " TABLE"), lLenNome - lLinCab - Len("CREATE " & mTableComplemento & " TABLE")))
            Call sSetPermiteStrNula(sNomeTable)

        End If

    End If

Prox_Proc:

    ' Progress counts only the steps that actually executed, so a second run that skips the column
    ' steps shows smaller values.
    iPasso = iPasso + 1
    LeuRegistro = oProg.CR_SetProgresso(sProcesso, CShort(iPasso * sPasso))
    VB6Methods.DoEvents6()

    ' An empty stack means Exec_Proc was reached without a step pushing a return point; raising
    ' error 3 sends control to Trata_Erro instead of falling through.
    If StackProc.Count = 0 Then
        Err.Raise(3)
    End If

    ' There is no label L8: the number 9 returns to L9, which finishes the update. A popped number
    ' with no Case falls out of the Select and ends the function without setting its result.
    Select Case StackProc.Pop
        Case 1
            GoTo L0
        Case 2
            GoTo L1
        Case 3
            GoTo L2
        Case 4
            GoTo L3
        Case 5
            GoTo L4
        Case 6
            GoTo L5
        Case 7
            GoTo L6
        Case 8
            GoTo L7
        Case 9
            GoTo L9
    End Select

End Function
End Module
