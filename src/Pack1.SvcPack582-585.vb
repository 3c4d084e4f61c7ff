Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Creates, when missing, BANCO, BANCO_AGENCIA_EMPRESA, BANCO_AGRUPAMENTO, BANCO_GRUPO,
    ''' C_GRA002 and SIS_RESTRICAO_EFL_USR, in that order. Returns "" when the run ends normally
    ''' or after the operator chose to continue past errors. Returns a message when the
    ''' tablespaces were not given, and the error text when the operator chose to stop.
    ''' </summary>
    Public Function fSvcPack582() As String
        'Banco
        '---------
        Dim iPilhaRetornoCR As New Stack(Of Integer)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Executa as alterações necessárias ao banco de dados
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo TrataErro
        Dim Sql As String = ""
        Dim x, y As Short
        Dim stbProcesso As String = ""
        Dim stbBase As String = ""
        Dim sMsgErr As String = ""
        Dim nPrg As Short, nQtdPrg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        'Inicializa objetos
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 582"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Obtém o quantitativo de SQL que será executado e isto é repassado
        'a classe de progresso, visualização
        'STR000086 - Atualização via Banco de Dados
        nQtdPrg = 100 / 6
        nPrg = 0
        ' This opening call passes nQtdPrg * 1, one sixth, the same value the first created table
        ' will send. nPrg counts only tables actually created, so a run where every table already
        ' exists ends at this value.
        oProg.CR_SetProgresso("Verificação", nQtdPrg * 1)
        VB6Methods.DoEvents6()

        'Habilita as variáveis do box de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' This runs only for mClasseBD = 1 and only while either tablespace name is still
            ' empty. The names are globals, so once set they are reused by later packs without
            ' asking again. stbProcesso is set first so that an error raised by the dialog is
            ' reported under this name.
            stbProcesso = "Solicitação Tablespaces"
            ' The dialog is modal (Show(1, ...)), so execution waits here until it closes, and
            ' only then is gfTSStatus read.
            SPTablespace.Show(1, Nothing)
            ' The TABLESPACE clauses below need both names, so the pack returns its message
            ' before checking or creating any table.
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        '------------------------------------------------------------------------
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Organização de Eventos - GLPI 5136 - Criação da tabela BANCO
        '----------------------------------------------------------------------
        'QD_AICI_BD, BANCO, CRIACAO, CRIACAO DA TABELA BANCO 
        '----------------------------------------------------------------------
        '% Campo chave primaria.
        '%cp,"ERR000000006","Código do banco",SC         ,CH
        '% Campo.
        '%cp,"ERR000000122","Denominação do banco",SC                  ,NC
        '% Mensagem de erro.
        '%em,"ERR000000006",30000,"Informe o Código do Banco !"
        '% Movimentação gerada pela definição da aplicação
        '% Informação adicional que pode ser inserida após o acerto gerado
        '% automaticamente.
        If (fSeJaExisteTabela("BANCO") = False) Then
            ' Each block runs only when its table is absent, so a rerun of the pack skips
            ' tables already created. An existing table is never altered here, even if its
            ' columns differ from these.
            stbProcesso = "Criando BANCO"
            Sql = "CREATE " & mTableComplemento & " TABLE BANCO "
            Sql = Sql & "("
            ' No comma is written between column definitions, so the statement only parses if
            ' each fTpDado result ends with its own separator before the next name or
            ' CONSTRAINT. The third argument is True for exactly the primary key columns in
            ' every table of this file. Keep that pairing when keys change.
            Sql = Sql & "CodBanco " & fTpDado(10, 6, True, 0) '#Aut(47,17,"N","CodBanco")
            Sql = Sql & "Denominacao " & fTpDado(10, 70, False, 0) '#Aut(47,18,"C","Denominacao")
            '%st,"ERR000000006",500111,,0205,0022,2
            Sql = Sql & "CONSTRAINT PK_BANCO "
            Sql = Sql & "PRIMARY KEY(CodBanco)"
            If mClasseBD = 1 Then
                ' In this syntax USING INDEX TABLESPACE belongs to the PRIMARY KEY constraint,
                ' so it must come before the closing parenthesis of the column list. The data
                ' TABLESPACE comes after that parenthesis. For other database classes the list
                ' is simply closed.
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(1)
            GoTo Fim1
            'BANCO
        End If
' Control arrives here both when BANCO already existed and when Fim1 pops 1 after creating it.
CRLABEL_1:

        'Organização de Eventos - GLPI 5137
        '----------------------------------------------------------------------
        'QD_AICI_BD, BANCO_AGENCIA_EMPRESA, CRIACAO, CRIACAO DA TABELA BANCO_AGENCIA_EMPRESA 
        '----------------------------------------------------------------------
        '% Campo chave primária.
        '%cp,"ERR000000006","Código da empresa",SC            ,CH
        '% Campo chave primária.
        '%cp,"ERR000000007","Número da filial",SC              ,CH
        '% Campo chave primária.
        '%cp,"ERR000000005","Código do banco",SC              ,CH
        '% Agência.
        '%cp,"ERR000000129","Código da agência",SC            ,NC
        '% Conta corrente - Verifica a obrigatoriedade com a tabela BANCO_CONTA_CORRENTE_EMPR
        '%cp,"ERR000000130","Número da conta corrente",SC     ,NC,SC,BANCO_CONTA_CORRENTE_EMPR
        '% Mensagem de erro.
        '%em,"ERR000000006",22000,"INFORME O CODIGO DA EMPRESA !"
        '%em,"ERR000000007",22000,"Informe o Número da filial !"
        '%em,"ERR000000005",22000,"Informe o Código do Banco !"
        '% Movimentação gerada pela definição da aplicação
        '%hi'25/11/1996','DICTIONARY','.CRD001',,'Foi acrescentado o campo NroConvenio'
        '%vl,43,'BANCO_AGENCIA_EMPRESA.NroConvenio',0,,,,
        '%va,43,NroConvenio,'Número do convênio',S,10,20
        '% Informação adicional que pode ser inserida após o acerto gerado
        '% automaticamente.
        '%st,"ERR000000006",500111,,0205,0155,2
        '%st,"ERR000000007",500111,,0205,0004,2
        '%st,"ERR000000005",500111,,0205,0163,2
        If (fSeJaExisteTabela("BANCO_AGENCIA_EMPRESA") = False) Then
            stbProcesso = "Criando BANCO_AGENCIA_EMPRESA"
            Sql = "CREATE " & mTableComplemento & " TABLE BANCO_AGENCIA_EMPRESA "
            Sql = Sql & "("
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0) '#Aut(81,4,"C","CodEmpresa")
            Sql = Sql & "NroFilial " & fTpDado(3, 0, True, 0) '#Aut(81,5,"N","NroFilial")
            Sql = Sql & "CodBacen " & fTpDado(10, 6, True, 0) '#Aut(81,6,"C","CodBacen")
            Sql = Sql & "CodBancoAgencia " & fTpDado(10, 8, False, 0) '#Aut(81,7,"C","CodBancoAgencia")
            Sql = Sql & "NroDigCCorrente " & fTpDado(10, 20, False, 0) '#Aut(81,8,"C","NroDigCCorrente")
            Sql = Sql & "NroConvenio " & fTpDado(10, 20, False, 0) '#Aut(81,9,"C","NroConvenio")
            '%st,"ERR000000006",500111,,0205,0155,2
            '%st,"ERR000000007",500111,,0205,0004,2
            '%st,"ERR000000005",500111,,0205,0163,2
            Sql = Sql & "CONSTRAINT PK_BCO_AGC_EMP "
            Sql = Sql & "PRIMARY KEY(CodEmpresa, NroFilial, CodBacen)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(2)
            GoTo Fim1
            'BANCO_AGENCIA_EMPRESA
        End If
CRLABEL_2:

        'Organização de Eventos - GLPI 4915 - Criação da tabela BANCO_AGRUPAMENTO
        '----------------------------------------------------------------------
        'QD_AICI_BD, BANCO_AGRUPAMENTO, CRIACAO, CRIACAO DA TABELA BANCO_AGRUPAMENTO 
        '----------------------------------------------------------------------
        '% Campo chave primaria.
        '%cp,"ERR000000203","Cód. agrupamento",SC             ,CH
        '% Campo.
        '%cp,"ERR000000126","Denominação",SC                  ,NC
        '% Campo.
        '%cp,"ERR000000132","Identificação da empresa",SC     ,NC
        '% Campo.
        '%cp,"ERR000000608","Agência da empresa (cc.-rh)",SC  ,NC
        '% Campo.
        '%cp,"ERR000000609","Digito verificador da agência",SC,NC
        '% Campo.
        '%cp,"ERR000000610","Conta raz. da empr.(cc.-rh)",SC  ,NC
        '% Campo.
        '%cp,"ERR999999999","Nr. da conta empr.(cc.-rh)",SC   ,NC
        '% Campo.
        '%cp,"ERR000000611","Dígito verif.da conta empr.",SC  ,NC
        '% Campo.
        '%cp,"ERR000000303","Número do contrato",SC          ,NC
        '% Campo.
        '%cp,"ERR000000612","Filial centralizado. conta-rh",SC,NC
        '% Campo.
        '%cp,"ERR000000613","Número sequencial",SC            ,NC
        '% Campo.
        '%cp,"ERR000000032","Reserva",SC                      ,NC
        '% Mensagem de erro.
        '%em,"ERR000000203",15300,"Informe o código do agrupamento de bancos !"
        '%em,"ERR000000126",15300,"Informe a denominação do agrupamento de banco !"
        '% Movimentação gerada pela definição da aplicação
        '% Informação adicional que pode ser inserida após o acerto gerado
        '% automaticamente.
        '%st,"ERR000000203",500111,,0205,0182,2
        '%st,"ERR000000126",500111,,0205,0149,2
        If (fSeJaExisteTabela("BANCO_AGRUPAMENTO") = False) Then
            stbProcesso = "Criando BANCO_AGRUPAMENTO"
            Sql = "CREATE " & mTableComplemento & " TABLE BANCO_AGRUPAMENTO "
            Sql = Sql & "("
            Sql = Sql & "bcaCodAgrup " & fTpDado(3, 0, True, 0) '#Aut(218,4,"N","bcaCodAgrup")
            Sql = Sql & "bcaDenominacao " & fTpDado(10, 50, False, 0) '#Aut(218,5,"C","bcaDenominacao")
            Sql = Sql & "bcaIdentEmp " & fTpDado(10, 20, False, 0) '#Aut(218,6,"C","bcaIdentEmp")
            Sql = Sql & "bcaAgenciaEmp " & fTpDado(10, 10, False, 0) '#Aut(218,7,"C","bcaAgenciaEmp")
            Sql = Sql & "bcaDigAgenEmp " & fTpDado(10, 2, False, 0) '#Aut(218,8,"C","bcaDigAgenEmp")
            Sql = Sql & "bcaNroRazaoContaEmp " & fTpDado(10, 20, False, 0) '#Aut(218,9,"C","bcaNroRazaoContaEmp")
            Sql = Sql & "bcaContaEmp " & fTpDado(10, 20, False, 0) '#Aut(218,10,"C","bcaContaEmp")
            Sql = Sql & "bcaDigContaEmp " & fTpDado(10, 2, False, 0) '#Aut(218,11,"C","bcaDigContaEmp")
            Sql = Sql & "bcaNroContrato " & fTpDado(10, 20, False, 0) '#Aut(218,12,"C","bcaNroContrato")
            Sql = Sql & "bcaFilialCentralizada " & fTpDado(3, 0, False, 0) '#Aut(218,13,"N","bcaFilialCentralizada")
            Sql = Sql & "bcaSequencial " & fTpDado(10, 10, False, 0) '#Aut(218,14,"C","bcaSequencial")
            Sql = Sql & "bcaReserva " & fTpDado(10, 30, False, 0) '#Aut(218,15,"C","bcaReserva")
            Sql = Sql & "CONSTRAINT PK_BANCO_AGRUP "
            Sql = Sql & "PRIMARY KEY(bcaCodAgrup)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(3)
            GoTo Fim1
            'BANCO_AGRUPAMENTO
        End If
CRLABEL_3:

        'Organização de Eventos - GLPI 4915 - Criação da tabela BANCO_GRUPO
        '----------------------------------------------------------------------
        'QD_AICI_BD, BANCO_GRUPO, CRIACAO, CRIACAO DA TABELA BANCO_GRUPO 
        '----------------------------------------------------------------------
        '% Campo chave primaria.
        '%cp,"ERR000000203","Cód. agrupamento",SC             ,CH,SC,BANCO_AGRUPAMENTO
        '% Campo chave primaria.
        '%cp,"ERR000000129","Código da agência",SC            ,CH
        '% Mensagem de erro.
        '%em,"ERR000000203",28100,"Informe o código do agrupamento de bancos !"
        '% Movimentação gerada pela definição da aplicação
        '% Informação adicional que pode ser inserida após o acerto gerado
        '% automaticamente.
        '%st,"ERR000000203",500111,,0205,0182,2
        '%st,"ERR000000129",500111,,0205,0174,2
        If (fSeJaExisteTabela("BANCO_GRUPO") = False) Then
            stbProcesso = "Criando BANCO_GRUPO"
            Sql = "CREATE " & mTableComplemento & " TABLE BANCO_GRUPO "
            Sql = Sql & "("
            Sql = Sql & "bcgCodAgrup " & fTpDado(3, 0, True, 0) '#Aut(242,4,"N","bcgCodAgrup")
            Sql = Sql & "bcgCodBancoAgencia " & fTpDado(10, 8, True, 0) '#Aut(242,5,"C","bcgCodBancoAgencia")
            Sql = Sql & "CONSTRAINT PK_BANCO_GRUPO "
            ' bcgCodAgrup uses the same fTpDado(3, 0) type as bcaCodAgrup, but no foreign key
            ' is declared. Group rows can therefore hold codes missing from BANCO_AGRUPAMENTO,
            ' and the creation order of the two tables is not enforced by the database.
            Sql = Sql & "PRIMARY KEY(bcgCodAgrup, bcgCodBancoAgencia)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(4)
            GoTo Fim1
            'BANCO_GRUPO
        End If
CRLABEL_4:

        'Organização de Eventos - GLPI 6765
        '----------------------------------------------------------------------
        'QD_AICI_BD, C_GRA002, CRIACAO, Criar a tabela C_GRA002 
        '----------------------------------------------------------------------
        '% Campo chave primaria.
        '%cp,"ERR000000006","Código da empresa",SC                        ,CH
        '% Campo chave primaria.
        '%cp,"ERR000000007","Número da filial",SC                          ,CH
        '% Campo chave primaria.
        '%cp,"ERR000001211","Código do tipo pessoa",SC                    ,CH
        '% Campo chave primaria.
        '%cp,"ERR000000121","Nro matrícula da pessoa",SC                  ,CH
        '% Pessoal.
        '%cp,"ERR000000104","Código do colaborador",SC                    ,NC
        '% Contabilização - Conta corrente.
        '%cp,"ERR000000015","Número da conta corrente",SC                 ,NC
        '% Contabilização - Dígito da conta.
        '%cp,"ERR000000327","Dígito da conta corrente",SC                 ,NC
        '% Valor.
        '%cp,"ERR999999999","Valor para geração",SC                       ,NC
        '% Ocorrência.
        '%cp,"ERR000000123","Ocorrência",SC                               ,NC
        '% Mensagem de erro.
        '%em,"ERR000000006",79600,"Informe o Código da Empresa !"
        '%em,"ERR000000007",79600,"Informe o Número da Filial !"
        '%em,"ERR000001211",79600,"Informe o Código do Tipo-Pessoa !"
        '%em,"ERR000000121",79600,"Informe o Número de Matrícula da Pessoa ou Colaborador !"
        '% Tipo da input.
        'graCodTipoPessoa		variável do tipo pchar(2) => C(2)
        'graNroMatrExterno		variável do tipo longint  => N(4)
        '%sv,"ERR000000104",graCodPessoa,FORMATO(4),79500,SQLPadr
        '%er,"ERR000000104",79500,"Não existe colaborador cadastrado com o código informado !"
        '%sv,"ERR000000015",graContaCorrente,FORMATO(50),79500,SQLPadr
        '%er,"ERR000000015",79500,"Não existe conta corrente correspondente ao código informado !"
        '%sv,"ERR000000327",graDigContaCorrente,FORMATO(50),79500,SQLPadr
        '%er,"ERR000000327",79500,"Não existe dígito de conta corrente correspondente ao código informado !"
        '%sv,"ERR999999999",graValor,VALOR(7.2),79500,SQLPadr
        '%sv,"ERR000000123",graOcorrencia,FORMATO(50),79500,SQLPadr
        '%st,"ERR000000006",500111,,0205,0155,2
        '%st,"ERR000000007",500111,,0205,0004,2
        '%st,"ERR000001211",500111,,0102,00002,2
        '%st,"ERR000000121",500111,,0205,0157,2
        '%st,"ERR000000104",500111,,0205,0042,2
        '%st,"ERR000000015",500111,,0205,0046,2
        '%st,"ERR000000327",500111,,0205,0242,2
        '%st,"ERR999999999",500111,,0007,0002,2
        '%st,"ERR000000123",500111,,0205,0070,2
        If (fSeJaExisteTabela("C_GRA002") = False) Then
            stbProcesso = "Criando C_GRA002"
            Sql = "CREATE " & mTableComplemento & " TABLE C_GRA002 "
            Sql = Sql & "("
            Sql = Sql & "graCodEmpresa " & fTpDado(10, 3, True, 0) '#Aut(412,4,"C","graCodEmpresa")
            Sql = Sql & "graNroFilial " & fTpDado(3, 0, True, 0) '#Aut(412,5,"N","graNroFilial")
            Sql = Sql & "graCodTipoPessoa " & fTpDado(10, 2, True, 0) '#Aut(412,6,"C","graCodTipoPessoa")
            Sql = Sql & "graNroMatrExterno " & fTpDado(4, 0, True, 0) '#Aut(412,7,"N","graNroMatrExterno")
            Sql = Sql & "graCodPessoa " & fTpDado(4, 0, False, 0) '#Aut(412,8,"N","graCodPessoa")
            Sql = Sql & "graContaCorrente " & fTpDado(10, 50, False, 0) '#Aut(412,9,"C","graContaCorrente")
            Sql = Sql & "graDigContaCorrente " & fTpDado(10, 50, False, 0) '#Aut(412,10,"C","graDigContaCorrente")
            Sql = Sql & "graValor " & fTpDado(7, 0, False, 0) '#Aut(412,11,"$","graValor")
            Sql = Sql & "graOcorrencia " & fTpDado(10, 50, False, 0) '#Aut(412,12,"C","graOcorrencia")
            Sql = Sql & "CONSTRAINT PK_C_GRA002 "
            ' The key uses graNroMatrExterno, not graCodPessoa. graCodPessoa is nullable and
            ' has no uniqueness rule, so the same value may appear in several rows.
            Sql = Sql & "PRIMARY KEY(graCodEmpresa, graNroFilial, graCodTipoPessoa, graNroMatrExterno)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(5)
            GoTo Fim1
            'C_GRA002
        End If
CRLABEL_5:

        'Organização de Eventos - GLPI 7246 - Criação da tabela SIS_RESTRICAO_EFL_USR
        '----------------------------------------------------------------------
        'QD_AICI_BD, SIS_RESTRICAO_EFL_USR, CRIACAO, CRIACAO SIS_RESTRICAO_EFL_USR 
        '----------------------------------------------------------------------
        '% Campo chave programr.
        '%cp,"ERR000000006","Código da empresa",SC            ,CH
        '% Campo chave progrma.
        '%cp,"ERR000001109","Número da estação",SC            ,CH
        '% Campo chave programr.
        '%cp,"ERR000000006","Código da empresa",SC            ,CH
        '% Campo chave programr.
        '%cp,"ERR000000007","Número da filial",SC             ,CH
        '% Campo chave programr.
        '%cp,"ERR000000035","Código da lotação",SC           ,CH
        '% Criar constrain não padrão
        '%cp, this, USR_NAO_PADRAO
        '% Tipo da input.
        '% Mensagem de erro.
        '%em,"ERR000000006",63100,"Código Empresa Local !"
        '%em,"ERR000001109",63100,"Número Estação Local !"
        '%em,"ERR000000006",63100,"Código Empresa !"
        '%em,"ERR000000007",63100,"Número Filial !"
        '%em,"ERR000000035",63100,"Código Lotação !"
        '% Movimentação gerada pela definição da aplicação
        ''%hi'21/01/1999','DICTIONARY','.DVC001',,'Foi incluído código e número do banco agencia empresa'
        '%vl,50,'SIS_RESTRICAO_EFL_USR.CodBancoAgencia',0,,,,
        '%va,50,CodBancoAgencia,'Código/número da agência',C,'009,000001,'
        '%vf,50,'SIS_RESTRICAO_EFL_USR.CodBancoAgencia',0,,,,
        '%cp,CodBancoAgencia,'Código/número da agência',SC,'BANCO_AGENCIA_EMPRESA','ME','RE',NC,,,
        ''%hi'21/01/1999','DICTIONARY','.DVC001',,'Foi incluído código e número do banco agencia empresa'
        '%vl,50,'SIS_RESTRICAO_EFL_USR.NroDigCCorrente',0,,,,
        '%va,50,NroDigCCorrente,'Nro.dígito da conta corrente',C,NULL
        '%vf,50,'SIS_RESTRICAO_EFL_USR.NroDigCCorrente',0,,,,
        '%cp,NroDigCCorrente,'Nro.dígito da conta corrente',NC,,,,
        If (fSeJaExisteTabela("SIS_RESTRICAO_EFL_USR") = False) Then
            stbProcesso = "Criando SIS_RESTRICAO_EFL_USR"
            Sql = "CREATE " & mTableComplemento & " TABLE SIS_RESTRICAO_EFL_USR "
            Sql = Sql & "("
            Sql = Sql & "CodEmpresaLocal " & fTpDado(10, 3, True, 0) '#Aut(168,4,"C","CodEmpresaLocal")
            Sql = Sql & "NroEstacaoLocal " & fTpDado(4, 0, True, 0) '#Aut(168,5,"N","NroEstacaoLocal")
            Sql = Sql & "CodEmpresa " & fTpDado(10, 3, True, 0) '#Aut(168,6,"C","CodEmpresa")
            Sql = Sql & "NroFilial " & fTpDado(3, 0, True, 0) '#Aut(168,7,"N","NroFilial")
            Sql = Sql & "CodLotacao " & fTpDado(10, 17, True, 0) '#Aut(168,8,"C","CodLotacao")
            Sql = Sql & "CONSTRAINT PK_REST_EFL_USR "
            ' Every column is part of the key and there are no other columns, so a row only
            ' records a combination of values. Inserting the same combination twice fails on
            ' PK_REST_EFL_USR.
            Sql = Sql & "PRIMARY KEY(CodEmpresaLocal, NroEstacaoLocal, CodEmpresa, NroFilial, CodLotacao)"
            '%st,"ERR000000006",500111,,0205,0155,2
            '%st,"ERR000001109",500111,,0205,0157,2
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(6)
            GoTo Fim1
            'SIS_RESTRICAO_EFL_USR
        End If
CRLABEL_6:

        '=======================================================================================
        fSvcPack582 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' Sql is only reassigned when a table is missing, so it can still hold an earlier
        ' block's statement, or a partly built one, when the error comes from somewhere other
        ' than Execute. stbProcesso is the better guide to which step failed.
        sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & stbProcesso & vbNewLine & _
                  Sql
        If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' On Yes, execution resumes at the statement after the one that failed. When
            ' Execute failed, that is the rest of Fim1, so the table stays uncreated, progress
            ' still advances and the next block runs. The function still returns "" at the
            ' end, so a failure the operator continued past does not show in the result.
            Resume Next
        End If
        fSvcPack582 = sMsgErr
        ' On No, Resume Fim clears the error state, runs CR_Termina and returns the error text
        ' set just above instead of "". Blocks after the failing one are not attempted.
        Resume Fim

' Shared tail for every step, reached by GoTo after the calling block has pushed its label number.
' VB.NET has no GoSub, so this stack of label numbers and the Select at the end take that role.
' Each pass runs one statement from Sql, does one Execute, advances the progress once, and then
' jumps back.
Fim1:
        ' Called for each statement before Execute, whatever the value of mClasseBD.
        Call AtualizaPostgres(Sql)
        ' At this point Sql must hold exactly one complete statement. If Execute fails, Sql is
        ' left unchanged, so the TrataErro message shows the statement that failed.
        mHdlADO.Execute(Sql)

        'Atualiza Quantidade deste programa
        If mClasseBD = 0 Then
            ' Runs only for mClasseBD = 0. Every statement reaching Fim1 starts with this same
            ' CREATE prefix, so x is 1 and y - x equals y - 1. x and y are Short, which holds
            ' the positions found in statements of this size.
            x = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If x Then
                y = InStr(Sql, "(")
                ' The name starts right after the "CREATE " & mTableComplemento & " TABLE" text
                ' and ends before the first "(", then is trimmed and passed to
                ' sSetPermiteStrNula.
                stbBase = Trim(Mid$(Sql, x + Len("CREATE " & mTableComplemento & " TABLE"), y - x - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(stbBase)
            End If
        End If

        'Método de progresso da atualização
        nPrg = nPrg + 1 'Adiciona mais um do progresso
        ' x is reused here for the return of CR_SetProgresso and is not read again. The value
        ' passed is nPrg * nQtdPrg: one sixth per created table, and 100 if all six tables of this
        ' pack are created. Tables that already exist add nothing.
        x = oProg.CR_SetProgresso(stbProcesso, nPrg * nQtdPrg)
        VB6Methods.DoEvents6()

        ' Fim1 is only entered by GoTo right after a Push, and each pass pops once, so the
        ' stack holds exactly one entry here. An empty stack means Fim1 was reached some other
        ' way. Error 3 is the runtime's "Return without GoSub", and it goes to TrataErro like
        ' any other error.
        If iPilhaRetornoCR.Count = 0 Then
            Err.Raise(3)
        End If

        ' Return point dispatch. Every Push(n) above needs a matching Case n and a CRLABEL_n
        ' label. A number without a Case falls through to End Function without passing Fim, so
        ' CR_Termina is not called and the function result is never assigned.
        Select Case iPilhaRetornoCR.Pop
            Case 1
                GoTo CRLABEL_1
            Case 2
                GoTo CRLABEL_2
            Case 3
                GoTo CRLABEL_3
            Case 4
                GoTo CRLABEL_4
            Case 5
                GoTo CRLABEL_5
            Case 6
                GoTo CRLABEL_6
        End Select

    End Function

    ''' <summary>
    ''' Same structure and error handling as fSvcPack582, for WEB_ANOT and then WEB_ANOT_ANEXOS.
    ''' Progress reaches 100 if both tables are created.
    ''' </summary>
    Public Function fSvcPack583() As String
        'GPS
        '---------
        Dim iPilhaRetornoCR As New Stack(Of Integer)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Executa as alterações necessárias ao banco de dados
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo TrataErro
        Dim Sql As String = ""
        Dim x, y As Short
        Dim stbProcesso As String = ""
        Dim stbBase As String = ""
        Dim sMsgErr As String = ""
        Dim nPrg As Short, nQtdPrg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        'Inicializa objetos
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 583"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Obtém o quantitativo de SQL que será executado e isto é repassado
        'a classe de progresso, visualização
        'STR000086 - Atualização via Banco de Dados
        nQtdPrg = 100 / 2
        nPrg = 0
        oProg.CR_SetProgresso("Verificação", nQtdPrg * 1)
        VB6Methods.DoEvents6()

        'Habilita as variáveis do box de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            stbProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        '------------------------------------------------------------------------
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Organização de Eventos - GLPI 5137 - Criação da tabela WEB_ANOT
        '----------------------------------------------------------------------
        'QD_AICI_BD, WEB_ANOT, CRIACAO, CRIAR TABELA WEB_ANOT 
        '----------------------------------------------------------------------
        '% Campo chave primária.
        '%cp,"ERR000001300","Tipo Anotação",SC,CH
        '% Campo chave primária.
        '%cp,"ERR000001301","Tipo SubItem",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição01",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição02",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição03",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição04",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição05",SC,CH
        '% Campo
        '%cp,"ERR000001302","Descrição06",SC,CH
        '% Mensagem de erro.
        '%em,"ERR000001300",0400,"Informe o Tipo Anotação"
        '%em,"ERR000001301",0400,"Informe o Tipo SubItem"
        '%st,"ERR000001300",500111,,0204,0004,2
        '%st,"ERR000001301",500111,,0204,0008,2
        '%st,"ERR000001302",500111,,0204,0012,2
        '%st,"ERR000001302",500111,,0204,0016,2
        '%st,"ERR000001302",500111,,0204,0020,2
        '%st,"ERR000001302",500111,,0204,0024,2
        '%st,"ERR000001302",500111,,0204,0028,2
        '%st,"ERR000001302",500111,,0204,0032,2
        '% Movimentação gerada pela definição da aplicação
        '% Informação adicional que pode ser inserida após o acerto gerado
        '% automaticamente.
        '%st,"ERR000001300",500111,,0204,0004,2
        '%st,"ERR000001301",500111,,0204,0008,2
        '%st,"ERR000001302",500111,,0204,0012,2
        '%st,"ERR000001302",500111,,0204,0016,2
        '%st,"ERR000001302",500111,,0204,0020,2
        '%st,"ERR000001302",500111,,0204,0024,2
        '%st,"ERR000001302",500111,,0204,0028,2
        '%st,"ERR000001302",500111,,0204,0032,2
        If (fSeJaExisteTabela("WEB_ANOT") = False) Then
            stbProcesso = "Criando WEB_ANOT"
            Sql = "CREATE " & mTableComplemento & " TABLE WEB_ANOT "
            Sql = Sql & "("
            Sql = Sql & "TipoAnotacao " & fTpDado(4, 0, True, 0) '#Aut(29,4,"N","TipoAnotacao")
            Sql = Sql & "TipoSubItem " & fTpDado(4, 0, True, 0) '#Aut(29,5,"N","TipoSubItem")
            Sql = Sql & "Descricao01 " & fTpDado(10, 250, False, 0) '#Aut(29,6,"C","Descricao01")
            Sql = Sql & "Descricao02 " & fTpDado(10, 250, False, 0) '#Aut(29,7,"C","Descricao02")
            Sql = Sql & "Descricao03 " & fTpDado(10, 250, False, 0) '#Aut(29,8,"C","Descricao03")
            Sql = Sql & "Descricao04 " & fTpDado(10, 250, False, 0) '#Aut(29,9,"C","Descricao04")
            Sql = Sql & "Descricao05 " & fTpDado(10, 250, False, 0) '#Aut(29,10,"C","Descricao05")
            Sql = Sql & "Descricao06 " & fTpDado(10, 250, False, 0) '#Aut(29,11,"C","Descricao06")
            Sql = Sql & "CONSTRAINT PK_WEBANOT "
            Sql = Sql & "PRIMARY KEY(TipoAnotacao, TipoSubItem)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(1)
            GoTo Fim1
            'WEB_ANOT
        End If
CRLABEL_1:

        'Organização de Eventos - GLPI 5462 - Criação da tabela WEB_ANOT_ANEXOS
        '----------------------------------------------------------------------
        'QD_AICI_BD, WEB_ANOT_ANEXOS, CRIACAO, CRIAR TABELA WEB_ANOT_ANEXOS 
        '----------------------------------------------------------------------
        '% Campo chave primária.
        '%cp,"ERR000001300","Tipo Anotação",SC                        ,CH
        '% Campo chave primária.
        '%cp,"ERR000001301","Tipo SubItem",SC                         ,CH
        '% Campo chave primária.
        '%cp,"ERR000001304","Número do Documento",SC                 ,CH
        '% Campo.
        '%cp,"ERR000001305","Título do Documento",SC                 ,NC
        '% Campo.
        '%cp,"ERR000001306","Nome do Arquivo",SC                     ,NC
        '% Mensagem de erro.
        '%em,"ERR000001300",50500,"Informe o Tipo Anotação"
        '%em,"ERR000001301",50500,"Informe o Tipo SubItem"
        '%em,"ERR000001304",50500,"Informe o Número do documento"
        If (fSeJaExisteTabela("WEB_ANOT_ANEXOS") = False) Then
            stbProcesso = "Criando WEB_ANOT_ANEXOS"
            Sql = "CREATE " & mTableComplemento & " TABLE WEB_ANOT_ANEXOS "
            Sql = Sql & "("
            Sql = Sql & "TipoAnotacao " & fTpDado(4, 0, True, 0) '#Aut(19,4,"N","TipoAnotacao")
            Sql = Sql & "TipoSubItem " & fTpDado(4, 0, True, 0) '#Aut(19,5,"N","TipoSubItem")
            Sql = Sql & "NumeroDocumento " & fTpDado(4, 0, True, 0) '#Aut(19,6,"N","NumeroDocumento")
            Sql = Sql & "TituloDocumento " & fTpDado(10, 70, False, 0) '#Aut(19,7,"C","TituloDocumento")
            Sql = Sql & "NomeArquivo " & fTpDado(10, 70, False, 0) '#Aut(19,8,"C","NomeArquivo")
            Sql = Sql & "CONSTRAINT PK_WEBANOTAN "
            ' The first two key columns repeat WEB_ANOT's key with the same fTpDado(4, 0)
            ' type, so one annotation can have several documents told apart by
            ' NumeroDocumento. No foreign key is declared between the two tables.
            Sql = Sql & "PRIMARY KEY(TipoAnotacao, TipoSubItem, NumeroDocumento)"
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(2)
            GoTo Fim1
            'WEB_ANOT_ANEXOS
        End If
CRLABEL_2:

        '=======================================================================================
        fSvcPack583 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & stbProcesso & vbNewLine & _
                  Sql
        If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack583 = sMsgErr
        Resume Fim

Fim1:
        Call AtualizaPostgres(Sql)
        mHdlADO.Execute(Sql)

        'Atualiza Quantidade deste programa
        If mClasseBD = 0 Then
            x = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If x Then
                y = InStr(Sql, "(")
                stbBase = Trim(Mid$(Sql, x + Len("CREATE " & mTableComplemento & " TABLE"), y - x - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(stbBase)
            End If
        End If

        'Método de progresso da atualização
        nPrg = nPrg + 1 'Adiciona mais um do progresso
        x = oProg.CR_SetProgresso(stbProcesso, nPrg * nQtdPrg)
        VB6Methods.DoEvents6()

        If iPilhaRetornoCR.Count = 0 Then
            Err.Raise(3)
        End If

        ' Only 1 and 2 are pushed in this function. A new block here needs Push(3), a
        ' CRLABEL_3 label and a Case 3.
        Select Case iPilhaRetornoCR.Pop
            Case 1
                GoTo CRLABEL_1
            Case 2
                GoTo CRLABEL_2
        End Select

    End Function

    ''' <summary>
    ''' Same structure as fSvcPack582, with a single step for ESTRUTURA_CHEFIAS. The stack never
    ''' holds more than the 1 pushed below, and progress reaches 100 either way.
    ''' </summary>
    Public Function fSvcPack584() As String
        'WorkFlow
        '-------------
        Dim iPilhaRetornoCR As New Stack(Of Integer)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Executa as alterações necessárias ao banco de dados
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo TrataErro
        Dim Sql As String = ""
        Dim x, y As Short
        Dim stbProcesso As String = ""
        Dim stbBase As String = ""
        Dim sMsgErr As String = ""
        Dim nPrg As Short, nQtdPrg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        'Inicializa objetos
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 584"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Obtém o quantitativo de SQL que será executado e isto é repassado
        'a classe de progresso, visualização
        'STR000086 - Atualização via Banco de Dados
        nQtdPrg = 100
        nPrg = 0
        oProg.CR_SetProgresso("Verificação", nQtdPrg * 1)
        VB6Methods.DoEvents6()

        'Habilita as variáveis do box de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            stbProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        '------------------------------------------------------------------------
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Organização de Eventos - GLPI 4832 - Criação da tabela ESTRUTURA_CHEFIAS
        '----------------------------------------------------------------------
        'QD_AICI_BD, ESTRUTURA_CHEFIAS, CRIACAO, CRIACAO ESTRUTURA_CHEFIAS 
        '----------------------------------------------------------------------
        '% Campo chave primaria.
        '%cp,"ERR000000121","Nr.matric.pessoa/colaborad.",SC             ,CH
        '% Campo.
        '%cp,"ERR000001440","Estrutura específica",SC                    ,NC
        '% Campo.
        '%cp,"ERR000001441","Estrutura de navegação",SC                  ,NC
        '% Campo.
        '%cp,"ERR000001442","Nível de chefia",SC                         ,NC
        '% Campo.
        '%cp,"ERR000000006","Código da empresa",SC                       ,NC
        '% Campo.
        '%cp,"ERR000000007","Número da filial",SC                        ,NC
        '% Empresa da lotação
        '%cp,"ERR000000127","Empresa da lotação",SC                      ,NC
        '% Campo.
        '%cp,"ERR000000035","Código da lotação",SC                       ,NC
        '% Empresa do cargo.
        '%cp,"ERR000000227","Empresa do cargo",SC                        ,NC
        '% Campo.
        '%cp,"ERR000000099","Código do cargo",SC                         ,NC
        '% Campo.
        '%cp,"ERR000000271","Código do nível de GPS",SC                  ,NC
        '% Mensagem de erro.
        '%em,"ERR000000121",15700,"INFORME O CODIGO DO COLABORADOR !"
        '!st,"ERR000000121",500111,,0204,0000,2
        '%st,"ERR000000121",500111,,0204,0000,2
        '%st,"ERR000001440",500111,,0204,0004,2
        '%st,"ERR000001441",500111,,0204,0008,2
        '%st,"ERR000001442",500111,,0204,0012,2
        '%st,"ERR000000006",500111,,0204,0016,2
        '%st,"ERR000000007",500111,,0204,0020,2
        '%st,"ERR000000127",500111,,0204,0424,2
        '%st,"ERR000000035",500111,,0204,0024,2
        '%st,"ERR000000227",500111,,0204,0461,2
        '%st,"ERR000000099",500111,,0204,0037,2
        '%st,"ERR000000271",500111,,0204,0330,2
        If (fSeJaExisteTabela("ESTRUTURA_CHEFIAS") = False) Then
            stbProcesso = "Criando ESTRUTURA_CHEFIAS"
            Sql = "CREATE " & mTableComplemento & " TABLE ESTRUTURA_CHEFIAS "
            Sql = Sql & "("
            Sql = Sql & "eccCodPessoa " & fTpDado(4, 0, True, 0) '#Aut(470,4,"N","eccCodPessoa")
            Sql = Sql & "eccEstrutEspecifica " & fTpDado(10, 250, False, 0) '#Aut(470,5,"C","eccEstrutEspecifica")
            Sql = Sql & "eccEstrutNavegacao " & fTpDado(10, 250, False, 0) '#Aut(470,6,"C","eccEstrutNavegacao")
            Sql = Sql & "eccNivelChefia " & fTpDado(3, 0, False, 0) '#Aut(470,7,"N","eccNivelChefia")
            Sql = Sql & "eccCodEmpresa " & fTpDado(10, 3, False, 0) '#Aut(470,8,"C","eccCodEmpresa")
            Sql = Sql & "eccNroFilial " & fTpDado(3, 0, False, 0) '#Aut(470,9,"N","eccNroFilial")
            Sql = Sql & "eccCodEmpLotac " & fTpDado(10, 3, False, 0) '#Aut(470,10,"C","eccCodEmpLotac")
            Sql = Sql & "eccCodLotacao " & fTpDado(10, 17, False, 0) '#Aut(470,11,"C","eccCodLotacao")
            Sql = Sql & "eccCodEmpCargo " & fTpDado(10, 3, False, 0) '#Aut(470,12,"C","eccCodEmpCargo")
            Sql = Sql & "eccCodCargo " & fTpDado(10, 8, False, 0) '#Aut(470,13,"C","eccCodCargo")
            Sql = Sql & "eccCodGPS " & fTpDado(3, 0, False, 0) '#Aut(470,14,"N","eccCodGPS")
            Sql = Sql & "CONSTRAINT PK_ESTRUTCHEFIA "
            ' The key is only eccCodPessoa, so the table holds at most one row per person. The
            ' trailing space only adds a blank before USING INDEX.
            Sql = Sql & "PRIMARY KEY(eccCodPessoa) "
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(1)
            GoTo Fim1
            'ESTRUTURA_CHEFIAS
        End If
CRLABEL_1:

        '=======================================================================================
        fSvcPack584 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & stbProcesso & vbNewLine & _
                  Sql
        If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack584 = sMsgErr
        Resume Fim

Fim1:
        Call AtualizaPostgres(Sql)
        mHdlADO.Execute(Sql)

        'Atualiza Quantidade deste programa
        If mClasseBD = 0 Then
            x = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If x Then
                y = InStr(Sql, "(")
                stbBase = Trim(Mid$(Sql, x + Len("CREATE " & mTableComplemento & " TABLE"), y - x - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(stbBase)
            End If
        End If

        'Método de progresso da atualização
        nPrg = nPrg + 1 'Adiciona mais um do progresso
        x = oProg.CR_SetProgresso(stbProcesso, nPrg * nQtdPrg)
        VB6Methods.DoEvents6()

        If iPilhaRetornoCR.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case iPilhaRetornoCR.Pop
            Case 1
                GoTo CRLABEL_1
        End Select

    End Function

    ''' <summary>
    ''' Same structure as fSvcPack582, with a single step for HIST_LOTACAO_COMPLEMENTO.
    ''' </summary>
    Public Function fSvcPack585() As String
        'HIST_LOTACAO_COMPLEMENTO
        '-------------
        Dim iPilhaRetornoCR As New Stack(Of Integer)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Executa as alterações necessárias ao banco de dados
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo TrataErro
        Dim Sql As String = ""
        Dim x, y As Short
        Dim stbProcesso As String = ""
        Dim stbBase As String = ""
        Dim sMsgErr As String = ""
        Dim nPrg As Short, nQtdPrg As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        'Inicializa objetos
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 585"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Obtém o quantitativo de SQL que será executado e isto é repassado
        'a classe de progresso, visualização
        'STR000086 - Atualização via Banco de Dados
        nQtdPrg = 100
        nPrg = 0
        oProg.CR_SetProgresso("Verificação", nQtdPrg * 1)
        VB6Methods.DoEvents6()

        'Habilita as variáveis do box de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            stbProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        '------------------------------------------------------------------------
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Organização de Eventos - GLPI 6156 - Criação da tabela HIST_LOTACAO_COMPLEMENTO
        '----------------------------------------------------------------------
        'QD_AICI_BD, HIST_LOTACAO_COMPLEMENTO, CRIACAO, CRIAÇÃO DO CAMPO OBSERVACAO01 
        '----------------------------------------------------------------------
        '% Campo chave primária.
        '%cp,"ERR000000121","Nr.matric.pessoa/colaborad.",SC                        ,CH
        '% Campo chave primária.
        '%cp,"ERR000001443","Data de entrada",SC                      ,CH
        '% Campo chave primária.
        '%cp,"ERR000000035","Código da lotação",SC                   ,CH
        '%cp,"ERR000003084","Observação 01",SC...........100,NC,,
        If (fSeJaExisteTabela("HIST_LOTACAO_COMPLEMENTO") = False) Then
            stbProcesso = "Criando HIST_LOTACAO_COMPLEMENTO"
            Sql = "CREATE " & mTableComplemento & " TABLE HIST_LOTACAO_COMPLEMENTO "
            Sql = Sql & "("
            Sql = Sql & "hltCodPessoa " & fTpDado(4, 0, True, 0) '#Aut(565,30,"N","hltCodPessoa")
            Sql = Sql & "hltDataEntrada " & fTpDado(8, 0, True, 0) '#Aut(565,31,"D","hltDataEntrada")
            Sql = Sql & "hltCodLotacao " & fTpDado(10, 17, True, 0) '#Aut(565,32,"C","hltCodLotacao")
            Sql = Sql & "hltObservacao01 " & fTpDado(10, 250, False, 0) '#Aut(565,33,"C","hltObservacao01")
            Sql = Sql & "Constraint PK_HIST_LOTACAO_COMPLEMENTO "
            ' hltDataEntrada is part of the key, so one person can have several rows for the
            ' same hltCodLotacao, one per entry date.
            Sql = Sql & "Primary Key(hltCodPessoa, hltDataEntrada, hltCodLotacao)"
            '%st,"ERR000000121",500111,,0204,0000,2
            '%st,"ERR000001443",500111,,0204,0002,2
            '%st,"ERR000000035",500111,,0204,0009,2
            If mClasseBD = 1 Then
                Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
                Sql = Sql & ") TABLESPACE " & gsTSDADOS
            Else
                Sql = Sql & ")"
            End If
            'Executa a sql para cria a tabela
            iPilhaRetornoCR.Push(1)
            GoTo Fim1
            'HIST_LOTACAO_COMPLEMENTO
        End If
CRLABEL_1:

        '=======================================================================================
        fSvcPack585 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErr = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & stbProcesso & vbNewLine & _
                  Sql
        If VB6Methods.MsgBox6(sMsgErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack585 = sMsgErr
        Resume Fim

Fim1:
        Call AtualizaPostgres(Sql)
        mHdlADO.Execute(Sql)

        'Atualiza Quantidade deste programa
        If mClasseBD = 0 Then
            x = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If x Then
                y = InStr(Sql, "(")
                stbBase = Trim(Mid$(Sql, x + Len("CREATE " & mTableComplemento & " TABLE"), y - x - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(stbBase)
            End If
        End If

        'Método de progresso da atualização
        nPrg = nPrg + 1 'Adiciona mais um do progresso
        x = oProg.CR_SetProgresso(stbProcesso, nPrg * nQtdPrg)
        VB6Methods.DoEvents6()

        If iPilhaRetornoCR.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case iPilhaRetornoCR.Pop
            Case 1
                GoTo CRLABEL_1
        End Select

    End Function

End Module
