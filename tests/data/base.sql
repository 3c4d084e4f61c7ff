-- Base database for the update steps (PostgreSQL): product tables and columns the steps use but no step creates first.
CREATE EXTENSION IF NOT EXISTS lo;
CREATE TABLE AGCAUAC (
    cadDenominacao VARCHAR(100)
);
CREATE TABLE AGCAUDC (
    cadDenominacao VARCHAR(100)
);
CREATE TABLE BENEFICIO ();
CREATE TABLE BNF_BENEFICIO_PLANO ();
CREATE TABLE BNF_HIST_INDIV ();
CREATE TABLE BNF_OPCAO_PESSOA ();
CREATE TABLE CAD_FATOR ();
CREATE TABLE CAD_FATOR_GRAU ();
CREATE TABLE CAGED_APOIO (
    cgaParte2 VARCHAR(250)
);
CREATE TABLE CARACTERISTICA_DETALHE (
    cadDenominacao VARCHAR(100),
    cadCodRAIS VARCHAR(10)
);
CREATE TABLE CARACTERISTICA_HEADER (
    cahCodAssunto VARCHAR(8),
    cahDenominacao VARCHAR(70),
    cahTipo SMALLINT,
    cahReserva VARCHAR(20)
);
CREATE TABLE CARGOCIP ();
CREATE TABLE CATEGTRA ();
CREATE TABLE CENTRO_CUSTO ();
CREATE TABLE CES_CARGO ();
CREATE TABLE CES_CARGO_DESCRICAO ();
CREATE TABLE CES_CARGO_ESPECIFICACAO ();
CREATE TABLE CES_DISTRIB_SALARIAL (
    IdentUsuario VARCHAR(110),
    CodEmpresa VARCHAR(3),
    Ordem SMALLINT,
    Valor NUMERIC(18,6)
);
CREATE TABLE CES_TABSAL_HEADER ();
CREATE TABLE COMPR_REND_PAGOS (
    cprNomeSubGrupo VARCHAR(120)
);
CREATE TABLE CONTA_CONTABIL ();
CREATE TABLE CPA_ESCALA_PADRAO ();
CREATE TABLE CRL_CONHEC_ESPECIF ();
CREATE TABLE CRL_CURSO (
    CodPessoa INTEGER,
    NroSequencial SMALLINT,
    DataInicio VARCHAR(10),
    DataTermino VARCHAR(10),
    Denominacao VARCHAR(70),
    CodArea VARCHAR(3),
    Entidade VARCHAR(70),
    Cidade VARCHAR(30),
    Estado VARCHAR(2),
    Pais VARCHAR(20),
    CargaHoraria NUMERIC(18,6),
    Situacao SMALLINT,
    Status SMALLINT,
    Observacao VARCHAR(255)
);
CREATE TABLE CRL_EXPERIENCIA (
    CodPessoa INTEGER,
    NroSequencial SMALLINT,
    CodArea VARCHAR(3),
    NomeEmpresa VARCHAR(70),
    NomeCargo VARCHAR(70),
    Cidade VARCHAR(30),
    Estado VARCHAR(2),
    Pais VARCHAR(20),
    DataAdmissao DATE,
    DataSaida DATE,
    CodMotivoSaida VARCHAR(3),
    Observacao VARCHAR(255),
    Status SMALLINT
);
CREATE TABLE CRL_FORMACAO_ESCOLAR (
    CodPessoa INTEGER,
    NroSequencial SMALLINT,
    NomeCurso VARCHAR(70),
    CodNivelCurso VARCHAR(2),
    Entidade VARCHAR(70),
    Cidade VARCHAR(70),
    Estado VARCHAR(2),
    Pais VARCHAR(20),
    DataInicio VARCHAR(10),
    DataTermino VARCHAR(10),
    Situacao SMALLINT,
    Observacao VARCHAR(255),
    GrauInstrucao VARCHAR(2),
    Enfase VARCHAR(70),
    Status SMALLINT
);
CREATE TABLE CRL_HISTORICO_PESSOA_PERFIL (
    CodPessoa INTEGER,
    CodGrupoFator VARCHAR(8),
    CodFator VARCHAR(8),
    OrdemGrau SMALLINT,
    DataRegistro DATE,
    HoraRegistro VARCHAR(8),
    Observacao1 VARCHAR(250),
    Observacao2 VARCHAR(250),
    Observacao3 VARCHAR(250),
    Observacao4 VARCHAR(250),
    CodUsuario VARCHAR(110)
);
CREATE TABLE CRL_OUTRA_EXPERIENCIA (
    CodPessoa INTEGER,
    NroSequencial SMALLINT,
    CodArea VARCHAR(3),
    Descricao1 VARCHAR(250),
    Descricao2 VARCHAR(250),
    Descricao3 VARCHAR(250),
    Descricao4 VARCHAR(250),
    Descricao5 VARCHAR(250),
    Descricao6 VARCHAR(250),
    Descricao7 VARCHAR(250),
    Descricao8 VARCHAR(250)
);
CREATE TABLE CST_SODEXHO_VINC_LINHA (
    CodOperadora VARCHAR(4),
    CodLinhaSodex VARCHAR(5)
);
CREATE TABLE DB_VERSAO (
    dbvVersao VARCHAR(20),
    dbvData DATE
);
CREATE TABLE DEPENDENTE (
    depCodPessoa INTEGER,
    depNroDepend SMALLINT,
    depTipoDepend VARCHAR(2),
    depNomeDepend VARCHAR(70),
    depDataNascDep DATE,
    depSexoDepend VARCHAR(1),
    depTipoBeneficiario VARCHAR(2),
    depBenefPenJudic SMALLINT,
    depBeneficiario SMALLINT,
    depCPFNumeroDigito VARCHAR(15),
    depReserva VARCHAR(30),
    depEstadoCivil VARCHAR(2),
    depIdPrevind SMALLINT,
    depEstudante SMALLINT,
    depBenefAssMedica SMALLINT,
    depNomeMae VARCHAR(70),
    depIdSegVida SMALLINT,
    depPercSegVida NUMERIC(18,6),
    depDataNascMae DATE,
    depCartAssistMedica VARCHAR(20),
    depCartAssistOdonto VARCHAR(20),
    depIdDep1 SMALLINT,
    depIdDep2 SMALLINT,
    depIdDep3 SMALLINT
);
CREATE TABLE DEPENDENTE_SAL_FAMILIA (
    dsfCartorio VARCHAR(70),
    dsfNroRegistroDep VARCHAR(70),
    dsfNroLivroRegistro VARCHAR(70),
    dsfNroFolhaRegistro VARCHAR(70)
);
CREATE TABLE DEPENDENTE_SAL_FAMILIA_ADM (
    dsaCartorio VARCHAR(70),
    dsaNroRegistroDep VARCHAR(70),
    dsaNroLivroRegistro VARCHAR(70),
    dsaNroFolhaRegistro VARCHAR(70)
);
CREATE TABLE DIRF_OCORR (
    dfoOcorrencia VARCHAR(100)
);
CREATE TABLE ELEARNING_SESSAO_CONTEUDO_TEXTO (
    CodEmpresa VARCHAR(3),
    CodSessao SMALLINT,
    CodCurso VARCHAR(8),
    NroSequencial SMALLINT,
    Conteudo VARCHAR(250)
);
CREATE TABLE EMPRESA (
    empCodEmpresa VARCHAR(3)
);
CREATE TABLE EQUIPAMENTO ();
CREATE TABLE ESO_S2260_CONVTRABINTERM (
    DataGeracao DATE,
    HoraGeracao VARCHAR(8),
    CodEmpresa VARCHAR(3),
    NroFilial SMALLINT,
    cpfTrab VARCHAR(20),
    nisTrab VARCHAR(20),
    CodPessoa INTEGER,
    chvIdentificacao VARCHAR(50),
    matricula VARCHAR(30),
    ESTipoCategoria SMALLINT,
    ESTipoVinculo SMALLINT,
    DtInicioIntervGeracao DATE,
    DtFinalIntervGeracao DATE,
    DtGeracao DATE,
    IndExportacao VARCHAR(1),
    Exportado VARCHAR(1),
    Evento VARCHAR(6),
    idEvento VARCHAR(50),
    indRetificacao SMALLINT,
    nrRecibo VARCHAR(50),
    tpAmb SMALLINT,
    procEmi SMALLINT,
    verProc VARCHAR(20),
    tpInscricao SMALLINT,
    nrInscricao VARCHAR(20),
    nomeTrab VARCHAR(80),
    codConv VARCHAR(50),
    dtInicio DATE,
    dtFim DATE,
    codHorContrat VARCHAR(30),
    dscJornada1 VARCHAR(250),
    dscJornada2 VARCHAR(250),
    dscJornada3 VARCHAR(250),
    dscJornada4 VARCHAR(250),
    LocalTrabindLocal SMALLINT,
    LocalTrabtpLograd VARCHAR(10),
    LocalTrabdscLograd VARCHAR(80),
    LocalTrabnrLograd VARCHAR(20),
    LocalTrabcomplem VARCHAR(30),
    LocalTrabbairro VARCHAR(60),
    LocalTrabcep VARCHAR(8),
    LocalTrabcodMunic VARCHAR(10),
    LocalTrabuf VARCHAR(2),
    ChaveAlteracao VARCHAR(250),
    nrReciboRetorno VARCHAR(50)
);
CREATE TABLE ESTCIVIL ();
CREATE TABLE ESTRUT_CAMPO_USUARIO ();
CREATE TABLE EXAME_MEDICO (
    exmDenominacao VARCHAR(100)
);
CREATE TABLE EXAME_MEDICO_PESSOA ();
CREATE TABLE EXAME_MEDICO_PESSOA_ADM ();
CREATE TABLE FICHAFINANC_DETALHE ();
CREATE TABLE FICHAFINANC_HEADER ();
CREATE TABLE FILIAL ();
CREATE TABLE FOLHA_RESUMO ();
CREATE TABLE GPRS ();
CREATE TABLE GRATIFICACAO (
    gtfDenominacao VARCHAR(100)
);
CREATE TABLE GRATIF_PESSOA ();
CREATE TABLE GRATIF_VALOR (
    gvlDenominacao VARCHAR(100)
);
CREATE TABLE GRAUINST ();
CREATE TABLE GRL_INFALVO_CLAUSULA (
    griCodInfAlvo VARCHAR(8),
    griTipoBanco SMALLINT,
    griCodClausula VARCHAR(8),
    griNroSegmento SMALLINT,
    griCodigo VARCHAR(8)
);
CREATE TABLE HABILID (
    cadCodDetAssunto VARCHAR(8),
    cadDenominacao VARCHAR(70),
    cadReserva VARCHAR(20),
    cadCodNivel VARCHAR(2)
);
CREATE TABLE HIST_ACIDTRAB_DOENCA_OCUP (
    hacMunicipioAcid VARCHAR(80),
    hacEspLocAcid VARCHAR(100),
    hacTestem1Nome VARCHAR(80),
    hacTestem2Nome VARCHAR(80),
    hacTestem1Rua VARCHAR(80),
    hacTestem2Rua VARCHAR(80),
    hacAgCauAcid VARCHAR(250),
    hacAgCauDoe VARCHAR(250),
    hacNroCAT VARCHAR(50)
);
CREATE TABLE HIST_AFASTAMENTO ();
CREATE TABLE HIST_COD_GFIP ();
CREATE TABLE HIST_LOTACAO ();
CREATE TABLE HIST_MOVIMENTACAO ();
CREATE TABLE HSTSALAR ();
CREATE TABLE INDICE_FATOR (
    ifaFatorMultiplicacao NUMERIC(18,7),
    ifaFatorDivisao NUMERIC(18,7)
);
CREATE TABLE INTEXAUD (
    cadDenominacao VARCHAR(250)
);
CREATE TABLE LINHA ();
CREATE TABLE LOCACID (
    cadDenominacao VARCHAR(100)
);
CREATE TABLE LOCALATG (
    cadCodDetAssunto VARCHAR(10),
    cadDenominacao VARCHAR(100),
    cadReserva VARCHAR(20)
);
CREATE TABLE LOTACAO (
    lotCodEmpresa VARCHAR(3),
    lotCodLotacao VARCHAR(17)
);
CREATE TABLE LOTACAO_MDO (
    lmoCodEmpresa VARCHAR(3),
    lmoCodLotacao VARCHAR(17),
    lmoCodMaoObra VARCHAR(2)
);
CREATE TABLE LOTACAO_RESPONSAVEL (
    ltrCodPessoa INTEGER,
    ltrNroFilial SMALLINT,
    ltrCodLotacao VARCHAR(17),
    ltrGrauChefia VARCHAR(4),
    ltrStatusChefia VARCHAR(1)
);
CREATE TABLE MANAD ();
CREATE TABLE MATRICULA_EXTERNA (
    mteCodEmpresa VARCHAR(3),
    mteNroFilialChave SMALLINT,
    mteCodAgrupMatr VARCHAR(2),
    mteCandidato SMALLINT,
    mteNroMatrExterno INTEGER,
    mteCodPessoa INTEGER,
    mteNomeExtenso VARCHAR(70),
    mteNroFilial SMALLINT,
    mteUltSituacao VARCHAR(2),
    mteReserva VARCHAR(30)
);
CREATE TABLE MOVIMENTO (
    movReserva VARCHAR(100),
    movIdentProces VARCHAR(50)
);
CREATE TABLE MOVIM_LOTE (
    mvlCodEmpresa VARCHAR(3) NOT NULL,
    mvlDataCompetencia INTEGER NOT NULL,
    mvlTipoFolha VARCHAR(4) NOT NULL,
    mvlTipoFolhaSecund VARCHAR(4) NOT NULL,
    mvlDtInicVigencia DATE NOT NULL,
    mvlCodLote VARCHAR(50) NOT NULL,
    mvlDenomLote VARCHAR(80),
    CONSTRAINT pk_movim_lote PRIMARY KEY (mvlCodEmpresa, mvlDataCompetencia, mvlTipoFolha, mvlTipoFolhaSecund, mvlDtInicVigencia, mvlCodLote)
);
CREATE TABLE NACIONAL ();
CREATE TABLE PARAMCALC ();
CREATE TABLE PARAMETRO_EMPRESA (
    parEmpNomeParametro VARCHAR(70),
    parEmpConteudoParam VARCHAR(250)
);
CREATE TABLE PARAMETRO_FILIAL (
    parFilNomeParametro VARCHAR(70),
    parFilConteudoParam VARCHAR(250)
);
CREATE TABLE PARAMETRO_GLOBAL (
    parGloNroSequencial SMALLINT,
    parGloNomeParametro VARCHAR(70),
    parGloConteudoParam VARCHAR(250)
);
CREATE TABLE PARAMETRO_GRPS (
    parGrpNomeParametro VARCHAR(70),
    parGrpConteudoParametro VARCHAR(250)
);
CREATE TABLE PARECMED ();
CREATE TABLE PESSOA_CANDIDATO ();
CREATE TABLE PESSOA_FISICA (
    pfiCodPessoa INTEGER,
    pfiCPFNumeroDigito VARCHAR(15),
    pfiLocalNascim VARCHAR(100),
    pfiEstadoNascim VARCHAR(2),
    pfiProfisSiglaConselho VARCHAR(20)
);
CREATE TABLE PESSOA_FIS_FUNC (
    pffCodPessoa INTEGER,
    pffCodSindicato VARCHAR(3),
    pffESMatriculaAnteriorTx VARCHAR(50),
    pffESMatriculaCedenteTx VARCHAR(50),
    pffESMSMatricOrigemTx VARCHAR(50),
    pffESmatricTrabSubstituidoTx VARCHAR(50)
);
CREATE TABLE PESSOA_FUNC (
    pfuCodPessoa INTEGER,
    pfuDtInicioContrato DATE,
    pfuCodPessoaSuperv INTEGER
);
CREATE TABLE PESSOA_JURIDICA (
    pjuCodPessoa INTEGER
);
CREATE TABLE PESSOA_PESS (
    pesCodPessoa INTEGER,
    pesTipoPessoa VARCHAR(2),
    pesNomeReduzido VARCHAR(70),
    pesEndComplem VARCHAR(50),
    pesEndCEP VARCHAR(8),
    pesEmailCorporativo VARCHAR(70)
);
CREATE TABLE PRESTADOR_BENEFICIO ();
CREATE TABLE PROGRAMACAO_FERIAS ();
CREATE TABLE PROJETO (
    prjCodProjeto VARCHAR(17),
    prjDenominacao VARCHAR(70),
    prjReserva VARCHAR(30)
);
CREATE TABLE PROJETO_PESSOA (
    pjpCodPessoa INTEGER,
    pjpCodProjeto VARCHAR(17),
    pjpParticipacao NUMERIC(18,6),
    pjpReserva VARCHAR(50)
);
CREATE TABLE RACACOR ();
CREATE TABLE RAIS (
    raiNome VARCHAR(52),
    raiTpAdm VARCHAR(2)
);
CREATE TABLE REGINTERNO (
    rgiDescricao VARCHAR(50)
);
CREATE TABLE RES_PROC_SELETIVO ();
CREATE TABLE RGL_GRUPO_HORARIO ();
CREATE TABLE RGL_HISTORICO_DISCIPLINAR ();
CREATE TABLE RGL_HISTORICO_GRATIFICACAO ();
CREATE TABLE RGL_HISTORICO_HORARIO (
    CodPessoa INTEGER,
    DataAlteracao DATE,
    CodHorario VARCHAR(8),
    Observacao VARCHAR(250)
);
CREATE TABLE RGL_HISTORICO_SALARIAL ();
CREATE TABLE RGL_HIST_CONV_INTERM (
    hciCodPessoa INTEGER,
    hciCodConv VARCHAR(30),
    hciDataInicio DATE,
    hciDataFinal DATE,
    hciCodHorContrat VARCHAR(30),
    hciDscJornada1 VARCHAR(250),
    hciDscJornada2 VARCHAR(250),
    hciDscJornada3 VARCHAR(250),
    hciDscJornada4 VARCHAR(250),
    hciLocTrabIndLocal SMALLINT,
    hciLocTrabTpLogradouro VARCHAR(10),
    hciLocTrabDescLogradouro VARCHAR(100),
    hciLocTrabNrLogradouro VARCHAR(20),
    hciLocTrabComplemento VARCHAR(30),
    hciLocTrabBairro VARCHAR(60),
    hciLocTrabCep VARCHAR(8),
    hciLocTrabCodMunicipio VARCHAR(10),
    hciLocTrabMunicipio VARCHAR(50),
    hciLocTrabUF VARCHAR(2),
    hciCodEmpresa VARCHAR(3),
    hciNroFilial SMALLINT,
    hciNroMatrExterno INTEGER,
    hciNroRegistro INTEGER,
    hciHabilitado SMALLINT
);
CREATE TABLE RGL_HORARIO (
    RegRevezamento VARCHAR(100)
);
CREATE TABLE RGL_HORARIO_DIA ();
CREATE TABLE RGL_LOG_APROVACAO (
    CodPessoa INTEGER,
    DataAlteracao DATE,
    CodMotivo VARCHAR(2),
    CodEmpresaCargo VARCHAR(3),
    CodCargo VARCHAR(8),
    Denominacao VARCHAR(70),
    ValorSalario NUMERIC(18,6),
    VariacaoPercentual NUMERIC(18,6),
    CodGrupo VARCHAR(8),
    CodClasse VARCHAR(8),
    CodTabela VARCHAR(8),
    DataVigencia DATE,
    NroNivel SMALLINT,
    CodEmpresa VARCHAR(3),
    NroFilial SMALLINT,
    NroRegistro INTEGER,
    NroMatricula INTEGER
);
CREATE TABLE RGL_TIPOOCORR_DISCIPLINAR ();
CREATE TABLE RUBRICA ();
CREATE TABLE RUBRICA_FIXA ();
CREATE TABLE SAU_ASO ();
CREATE TABLE SAU_AVALIACAO ();
CREATE TABLE SAU_CAD_RISCO ();
CREATE TABLE SAU_CIPA ();
CREATE TABLE SAU_CIPA_MEMBRO ();
CREATE TABLE SAU_CONSULTA ();
CREATE TABLE SAU_CONVOCACAO ();
CREATE TABLE SAU_EXAME_AUDIOMETRICO (
    seaMeatoscopia VARCHAR(250)
);
CREATE TABLE SAU_EXAME_INDIV ();
CREATE TABLE SAU_EXM_COMPL_QI ();
CREATE TABLE SAU_EXM_COMPL_QII ();
CREATE TABLE SAU_LOCAL_MEDICAMENTO ();
CREATE TABLE SAU_LOT_CARGO_EXAME ();
CREATE TABLE SAU_LOT_CARGO_RISCO ();
CREATE TABLE SAU_LOT_CARGO_RISCO_EQUIP ();
CREATE TABLE SAU_LOT_EPC ();
CREATE TABLE SAU_MEDICO ();
CREATE TABLE SAU_PERFIL_PROF ();
CREATE TABLE SAU_PERFIL_PROF_CARGOS ();
CREATE TABLE SAU_PERFIL_PROF_CAT ();
CREATE TABLE SAU_PERFIL_PROF_DESCR ();
CREATE TABLE SAU_PERFIL_PROF_EXAMES ();
CREATE TABLE SAU_PERFIL_PROF_EXPOS ();
CREATE TABLE SAU_PERFIL_PROF_LOTAC (
    spgDenomLotacao VARCHAR(70)
);
CREATE TABLE SAU_PERFIL_PROF_RESP ();
CREATE TABLE SELECAO_RESCISAO ();
CREATE TABLE SINDICATO (
    sinNomeSindicato VARCHAR(70)
);
CREATE TABLE SIS_ADMIN ();
CREATE TABLE SIS_CODEXEC ();
CREATE TABLE SIS_PERFIL ();
CREATE TABLE SIS_RECURSO_SISTEMA (
    NroModulo SMALLINT,
    RootKey VARCHAR(14),
    ItemKey VARCHAR(14),
    Indentacao SMALLINT,
    NodoFolha SMALLINT,
    ItemID VARCHAR(10),
    Descricao VARCHAR(70),
    TratamSeguranca SMALLINT,
    PrivilegioPadrao VARCHAR(4)
);
CREATE TABLE SIS_TRILHA_EXECUCAO (
    audIDUsuario VARCHAR(110),
    audCodEmpresa VARCHAR(3),
    audDataExecucao DATE,
    audHoraExecucao VARCHAR(8),
    audEstacao VARCHAR(60),
    audModulo SMALLINT,
    audOperacao VARCHAR(250)
);
CREATE TABLE SIS_USUARIO (
    Codigo VARCHAR(110),
    Nome VARCHAR(40),
    Senha VARCHAR(25),
    SenhaTipoValidade SMALLINT,
    SenhaPrazoValidade SMALLINT,
    SenhaDataAlteracao DATE,
    SenhaTrocaProxAcesso SMALLINT,
    Situacao SMALLINT
);
CREATE TABLE SIS_USUARIO_HIST_SENHA (
    Codigo VARCHAR(110),
    DataAlteracao DATE,
    SenhaAnterior VARCHAR(25)
);
CREATE TABLE SIS_USUARIO_PERFIL (
    CodUsuario VARCHAR(110),
    CodPerfil VARCHAR(8)
);
CREATE TABLE SITUACAO (
    cadCodDetAssunto VARCHAR(10),
    cadDenominacao VARCHAR(100)
);
CREATE TABLE TABOCOR ();
CREATE TABLE TERMO_RESC_DETALHE ();
CREATE TABLE TERMO_RESC_HEADER ();
CREATE TABLE TIPCONTR ();
CREATE TABLE TIPOFOLHA ();
CREATE TABLE TIPOSAL ();
CREATE TABLE TIPO_AFASTAMENTO (
    tafTipoAfastamento VARCHAR(2),
    tafDenominacao VARCHAR(50)
);
CREATE TABLE TIPO_DEPEND (
    tdpTipoDepend VARCHAR(2)
);
CREATE TABLE TIPO_MOVIMENTACAO ();
CREATE TABLE TIPO_PESSOA (
    tppCodTipoPessoa VARCHAR(2),
    tppDenominacao VARCHAR(50),
    tppCodAgrupMatr VARCHAR(2),
    tppTipoFisJur SMALLINT
);
CREATE TABLE TIPO_PLANO ();
CREATE TABLE TPEQUIP ();
CREATE TABLE TREINAM_NR (
    tnrCodPessoa INTEGER,
    tnrNroSequencial SMALLINT,
    tnrDenominacao VARCHAR(100),
    tnrCargaHoraria SMALLINT
);
CREATE TABLE TRN_ATRIBUTO (
    atrCodAtributo SMALLINT,
    atrDenominacao VARCHAR(70),
    atrTabela VARCHAR(30),
    atrCampoChave VARCHAR(30),
    atrCampo VARCHAR(30),
    atrTipo SMALLINT,
    atrTamanho SMALLINT,
    atrDecimais SMALLINT,
    atrTitulo VARCHAR(70),
    atrOrdem SMALLINT,
    atrDescricao VARCHAR(70)
);
CREATE TABLE TRN_AVALREACAO_QUESTAO (
    qarTexto VARCHAR(250)
);
CREATE TABLE TRN_AVALREACAO_TABIMP (
    atiTituloColuna VARCHAR(80)
);
CREATE TABLE TRN_CARGO_HABILIDADE (
    tchCodEmpresa VARCHAR(3),
    tchCodCargo VARCHAR(8),
    tchCodHabilConhecimento VARCHAR(8)
);
CREATE TABLE TRN_CURSO ();
CREATE TABLE TRN_CURSO_HABILIDADE (
    chcCodEmpresa VARCHAR(3),
    chcCodCurso VARCHAR(8),
    chcCodHabilidade VARCHAR(8)
);
CREATE TABLE TRN_DADO_INSTRUTOR ();
CREATE TABLE TRN_EVENTO ();
CREATE TABLE TRN_EVENTO_HABILIDADE (
    ehpCodEmpresa VARCHAR(3),
    ehpCodCurso VARCHAR(8),
    ehpCodEvento VARCHAR(8),
    ehpCodPessoa INTEGER,
    ehpCodHabilConhecimento VARCHAR(8)
);
CREATE TABLE TRN_HIST_TREINAMENTO (
    htrCodPessoa INTEGER,
    htrCodCurso VARCHAR(8),
    htrCodEvento VARCHAR(8),
    htrCodHabilConhecim VARCHAR(8),
    htrCodLotacao VARCHAR(17),
    htrCodEmpresa VARCHAR(3),
    htrCodPlanoCapacitacao VARCHAR(8),
    htrVersaoPlano SMALLINT,
    htrRevisaoPlano SMALLINT,
    htrCusto NUMERIC(18,6),
    htrCargaHoraria NUMERIC(18,6),
    htrCodPlanoOrigem VARCHAR(8),
    htrVerPlanoOrigem SMALLINT,
    htrRevPlanoOrigem SMALLINT,
    htrApropriacao SMALLINT
);
CREATE TABLE TRN_HIST_TREIN_TEMP (
    htrCodPessoa INTEGER,
    htrCodCurso VARCHAR(8),
    htrCodEvento VARCHAR(8),
    htrCodHabilConhecim VARCHAR(8),
    htrCodLotacao VARCHAR(17),
    htrCodEmpresa VARCHAR(3),
    htrCodPlanoCapacitacao VARCHAR(8),
    htrVersaoPlano SMALLINT,
    htrRevisaoPlano SMALLINT,
    htrCusto NUMERIC(18,6),
    htrCargaHoraria NUMERIC(18,6),
    htrCodPlanoOrigem VARCHAR(8),
    htrVerPlanoOrigem SMALLINT,
    htrRevPlanoOrigem SMALLINT
);
CREATE TABLE TRN_INSTRUTOR (
    itrEndEMail VARCHAR(100),
    itrEndInternet VARCHAR(100)
);
CREATE TABLE TRN_PLANOCAP_ACOMP (
    pcaCodEmpresa VARCHAR(3),
    pcaCodPlanoCapacitacao VARCHAR(8),
    pcaVersao SMALLINT,
    pcaRevisao SMALLINT,
    pcaCodPessoa INTEGER,
    pcaCodHabilConhecimento VARCHAR(8),
    pcaCodCurso VARCHAR(8),
    pcaCodEvento VARCHAR(8),
    pcaRealizado SMALLINT,
    pcaCustoHabilidade NUMERIC(18,6),
    pcaFracaoCusto SMALLINT
);
CREATE TABLE TRN_PLANOCAP_DETALHE (
    pcdCodEmpresa VARCHAR(3),
    pcdCodPlanoCapacitacao VARCHAR(8),
    pcdVersao SMALLINT,
    pcdRevisao SMALLINT,
    pcdCodPessoa INTEGER,
    pcdCodHabilConhecimento VARCHAR(8),
    pcdRealizado SMALLINT,
    pcdCodLotacao VARCHAR(17),
    pcdPrioridade SMALLINT
);
CREATE TABLE TRN_PLANOCAP_VALORES (
    pcvCodEmpresa VARCHAR(3),
    pcvCodPlanoCapacitacao VARCHAR(8),
    pcvVersao SMALLINT,
    pcvRevisao SMALLINT,
    pcvCodHabilConhecimento VARCHAR(8),
    pcvCargaHoraria NUMERIC(18,6),
    pcvValor NUMERIC(18,6)
);
CREATE TABLE TRN_TPQUESTAO_TITCOL (
    titTituloColuna VARCHAR(80)
);
CREATE TABLE WEB_PESSOA_DADO ();
CREATE TABLE WEB_PESSOA_ENDERECO ();
INSERT INTO DB_VERSAO VALUES ('7770', DATE '2024-01-01');
INSERT INTO EMPRESA VALUES ('001');
INSERT INTO EMPRESA VALUES ('002');
INSERT INTO LOTACAO VALUES ('001', '0001');
INSERT INTO TREINAM_NR VALUES (1, 1, 'NR 10', 8);
