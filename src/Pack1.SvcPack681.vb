' Rebuilds ten tables: any existing table is copied into a T_ backup and dropped, then recreated
' from a fixed column list and refilled from that backup. fSvcPack681 drives this through labelled
' blocks used as subroutines: SalvaTabela, ExecutaComando and RestauraDados. They share sTabela$,
' sComando$ and nProcesso$, and each returns through a code pushed on pilhaGoSub. For database
' class 1, every CREATE names the data and index tablespaces, which are requested once at the
' start if not already set. Progress goes to oProg, and any error asks the user whether to
' continue.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Each table goes through the same fixed order: SalvaTabela, then the existence check, then
    ''' ExecutaComando for the CREATE, then RestauraDados. The result is an empty string on success,
    ''' the tablespace notice when the dialog is not confirmed, or the error text built in TrataErro
    ''' when the user stops.
    ''' </summary>
    Function fSvcPack681() As String

        ' //
        ' // Rotina com alteracoes solicitadas para o SvcPack
        ' // Para BD Oracle a rotina utiliza o 'tablespace' (tbs) log. indicado
        ' //

        Dim pilhaGoSub As New Stack(Of Integer)
        '
        On Error GoTo TrataErro
        ' The error message shows sComando$ as it was last assigned. The DROP statements in
        ' SalvaTabela are passed straight to Execute, so an error there shows the previous
        ' command, not the one that failed.
        Dim sComando$ = ""
        ' lPos and i hold InStr positions in ExecutaComando. lPos later receives the result of
        ' CR_SetProgresso, which is not read.
        Dim lPos As Short, i As Short
        ' nProcesso$ names the current step for both the progress line and the error message.
        Dim nProcesso$ = ""
        Dim sBuffer$ = ""
        Dim sErro$ = ""
        Dim lgCont As Short
        Dim lgIntervalo As Double
        Dim sInc$ = ""
        Dim sAlt$ = ""
        Dim sAP$ = ""
        Dim sFP$ = ""
        ' SalvaTabela, the existence check and RestauraDados all read sTabela$, so it must be set
        ' before each jump to SalvaTabela.
        Dim sTabela$ = ""
        '
        With oProg
            ' This setup is matched by CR_Termina at Finaliza, which runs on success, on missing
            ' tablespaces and when the user stops after an error.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 681"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        '
        lgIntervalo = 100 / 10
        ' lgCont starts at 0, so the first created table sets the bar to one tenth, the same value
        ' shown for the "Verificação" step.
        lgCont = 0
        ' The first step is shown before the tablespace check, so the window already has text if
        ' the dialog opens.
        oProg.CR_SetProgresso("Verificação", CShort(lgIntervalo * 1))
        VB6Methods.DoEvents6()
        'Se for BD tipo DBXXX vamos solicitar a(s) 'tablespace(s)'
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            nProcesso$ = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack681 = "Tablespaces não informadas!"
                GoTo Finaliza
            End If
        End If
        '
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
        '
        sTabela$ = "SIS_TRILHA_EXECUCAO"
        ' The step reads "Alterando" during the backup and switches to "Criando" once creation
        ' starts, so the error message tells which phase failed.
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=SIS_TRILHA_EXECUCAO
        '
        ' ======================================================================
        pilhaGoSub.Push(1)
        GoTo SalvaTabela
Retorno01:
        ' After SalvaTabela the table is usually gone. It remains only when no T_ backup could be
        ' made and the user chose to continue; in that case creation and restore are skipped and
        ' the existing table stays as it was.
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            ' The same "CREATE " & mTableComplemento & " TABLE" prefix is searched for in
            ' ExecutaComando, so both places must build it identically.
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            ' Nothing is appended between the text from fTpDado and the next column name or the
            ' CONSTRAINT clause, so the statement depends on that text to separate the columns.
            sComando$ = sComando$ & "audIDUsuario " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "audCodEmpresa " & fTpDado(10, 3, True, 0)
            sComando$ = sComando$ & "audDataExecucao " & fTpDado(8, 0, True, 0)
            sComando$ = sComando$ & "audHoraExecucao " & fTpDado(10, 8, True, 0)
            sComando$ = sComando$ & "audEstacao " & fTpDado(10, 60, True, 0)
            sComando$ = sComando$ & "audModulo " & fTpDado(3, 0, True, 0)
            sComando$ = sComando$ & "audOperacao " & fTpDado(10, 250, True, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' Backup rows that repeat these four key values make the restore INSERT fail, which
            ' sends control to TrataErro.
            sComando$ = sComando$ & "PRIMARY KEY(audIDUsuario, audCodEmpresa, audDataExecucao, audHoraExecucao) "
            ' For class 1 the index tablespace goes inside the parentheses and the data tablespace
            ' after them, giving "...PRIMARY KEY(...)  USING INDEX TABLESPACE idx) TABLESPACE
            ' dados". Other classes just close the parenthesis.
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(2)
            GoTo ExecutaComando
Retorno02:
            pilhaGoSub.Push(3)
            GoTo RestauraDados
        End If
Retorno03:
        '
        sTabela$ = "SIS_USUARIO"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=SIS_USUARIO
        '
        ' ======================================================================
        pilhaGoSub.Push(4)
        GoTo SalvaTabela
Retorno04:
        ' SIS_USUARIO is keyed on Codigo alone, so the backup may hold only one row per Codigo for
        ' the restore to succeed.
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "Codigo " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "Nome " & fTpDado(10, 40, False, 0)
            sComando$ = sComando$ & "Senha " & fTpDado(10, 25, False, 0)
            sComando$ = sComando$ & "SenhaTipoValidade " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "SenhaPrazoValidade " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "SenhaDataAlteracao " & fTpDado(8, 0, False, 0)
            sComando$ = sComando$ & "SenhaTrocaProxAcesso " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "Situacao " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "SenhaValidadeMinima " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "TipoUsuario " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "DataAcessoAnt " & fTpDado(8, 0, False, 0)
            sComando$ = sComando$ & "HoraAcessoAnt " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "EstacaoAcessoAnt " & fTpDado(10, 60, False, 0)
            sComando$ = sComando$ & "TentativasSemSucessoAnt " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "DataAcessoAtu " & fTpDado(8, 0, False, 0)
            sComando$ = sComando$ & "HoraAcessoAtu " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "EstacaoAcessoAtu " & fTpDado(10, 60, False, 0)
            sComando$ = sComando$ & "TentativasSemSucessoAtu " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "Email " & fTpDado(10, 70, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            sComando$ = sComando$ & "PRIMARY KEY(Codigo) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(5)
            GoTo ExecutaComando
Retorno05:
            pilhaGoSub.Push(6)
            GoTo RestauraDados
        End If
Retorno06:
        '
        sTabela$ = "SIS_USUARIO_PERFIL"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=SIS_USUARIO_PERFIL
        '
        ' ======================================================================
        pilhaGoSub.Push(7)
        GoTo SalvaTabela
Retorno07:
        ' The pattern repeats for each table, with codes rising by three per table: save, execute,
        ' restore.
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "CodUsuario " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "CodPerfil " & fTpDado(10, 8, True, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            sComando$ = sComando$ & "PRIMARY KEY(CodUsuario, CodPerfil) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(8)
            GoTo ExecutaComando
Retorno08:
            pilhaGoSub.Push(9)
            GoTo RestauraDados
        End If
Retorno09:
        '
        sTabela$ = "SIS_USUARIO_ESTACAO"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=SIS_USUARIO_ESTACAO
        '
        ' ======================================================================
        pilhaGoSub.Push(10)
        GoTo SalvaTabela
Retorno10:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "Codigo " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "Estacao " & fTpDado(10, 60, True, 0)
            sComando$ = sComando$ & "Modulo " & fTpDado(3, 0, True, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' Three key columns: a user may appear once per Estacao and Modulo pair.
            sComando$ = sComando$ & "PRIMARY KEY(Codigo,Estacao, Modulo) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(11)
            GoTo ExecutaComando
Retorno11:
            pilhaGoSub.Push(12)
            GoTo RestauraDados
        End If
Retorno12:
        '
        sTabela$ = "SIS_USUARIO_HIST_SENHA"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=SIS_USUARIO_HIST_SENHA
        '
        ' ======================================================================
        pilhaGoSub.Push(13)
        GoTo SalvaTabela
Retorno13:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "Codigo " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "DataAlteracao " & fTpDado(8, 0, True, 0)
            sComando$ = sComando$ & "SenhaAnterior " & fTpDado(10, 25, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' Password history is keyed on Codigo and DataAlteracao, so restored rows must not
            ' repeat a date for the same user.
            sComando$ = sComando$ & "PRIMARY KEY(Codigo, DataAlteracao) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(14)
            GoTo ExecutaComando
Retorno14:
            pilhaGoSub.Push(15)
            GoTo RestauraDados
        End If
Retorno15:
        '
        sTabela$ = "CRL_HISTORICO_PESSOA_PERFIL"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=CRL_HISTORICO_PESSOA_PERFIL
        '
        ' ======================================================================
        pilhaGoSub.Push(16)
        GoTo SalvaTabela
Retorno16:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            ' This table's key spans six columns, from CodPessoa through HoraRegistro.
            sComando$ = sComando$ & "CodPessoa " & fTpDado(4, 0, True, 0)
            sComando$ = sComando$ & "CodGrupoFator " & fTpDado(10, 8, True, 0)
            sComando$ = sComando$ & "CodFator " & fTpDado(10, 8, True, 0)
            sComando$ = sComando$ & "OrdemGrau " & fTpDado(3, 0, True, 0)
            sComando$ = sComando$ & "DataRegistro " & fTpDado(8, 0, True, 0)
            sComando$ = sComando$ & "HoraRegistro " & fTpDado(10, 8, True, 0)
            sComando$ = sComando$ & "Observacao1 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao2 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao3 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao4 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "CodUsuario " & fTpDado(10, 110, False, 0)
            sComando$ = sComando$ & "CodAvaliador " & fTpDado(10, 110, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            sComando$ = sComando$ & "PRIMARY KEY(CodPessoa, CodGrupoFator, CodFator,OrdemGrau,DataRegistro,HoraRegistro) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(17)
            GoTo ExecutaComando
Retorno17:
            pilhaGoSub.Push(18)
            GoTo RestauraDados
        End If
Retorno18:
        '
        sTabela$ = "CST_HIST_AGENDAMENTO"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=CST_HIST_AGENDAMENTO
        '
        ' ======================================================================
        pilhaGoSub.Push(19)
        GoTo SalvaTabela
Retorno19:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "CodPessoa " & fTpDado(4, 0, True, 0)
            sComando$ = sComando$ & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sComando$ = sComando$ & "NroFilial " & fTpDado(3, 0, True, 0)
            sComando$ = sComando$ & "CodAgendamento " & fTpDado(10, 10, True, 0)
            sComando$ = sComando$ & "DataRegistro " & fTpDado(8, 0, True, 0)
            sComando$ = sComando$ & "HoraRegistro " & fTpDado(10, 4, True, 0)
            sComando$ = sComando$ & "Observacao1 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao2 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao3 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "Observacao4 " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "CodUsuario " & fTpDado(10, 110, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' The key includes HoraRegistro, built here with a different size argument to fTpDado
            ' than the HoraRegistro column of CRL_HISTORICO_PESSOA_PERFIL.
            sComando$ = sComando$ & "PRIMARY KEY(CodPessoa, CodEmpresa, NroFilial,CodAgendamento,DataRegistro,HoraRegistro) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(20)
            GoTo ExecutaComando
Retorno20:
            pilhaGoSub.Push(21)
            GoTo RestauraDados
        End If
Retorno21:
        '
        sTabela$ = "EML_CONTROLE_AVISO"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=EML_CONTROLE_AVISO
        '
        ' ======================================================================
        pilhaGoSub.Push(22)
        GoTo SalvaTabela
Retorno22:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "ecaTipoAviso " & fTpDado(3, 0, True, 0)
            sComando$ = sComando$ & "ecaDataAviso " & fTpDado(8, 0, True, 0)
            sComando$ = sComando$ & "ecaHoraAviso " & fTpDado(10, 8, True, 0)
            sComando$ = sComando$ & "ecaCodUsuario " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "ecaCodIsolam " & fTpDado(4, 0, True, 0)
            sComando$ = sComando$ & "ecaCodPessoa " & fTpDado(4, 0, False, 0)
            sComando$ = sComando$ & "ecaCodUsuarioNovo " & fTpDado(10, 110, False, 0)
            sComando$ = sComando$ & "ecaTextoMens " & fTpDado(10, 250, False, 0)
            sComando$ = sComando$ & "ecaSituacao " & fTpDado(3, 0, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' Five key columns, from ecaTipoAviso to ecaCodIsolam; the extra spaces in the list do
            ' not affect the SQL.
            sComando$ = sComando$ & "PRIMARY KEY(ecaTipoAviso,ecaDataAviso,  ecaHoraAviso,ecaCodUsuario, ecaCodIsolam) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(23)
            GoTo ExecutaComando
Retorno23:
            pilhaGoSub.Push(24)
            GoTo RestauraDados
        End If
Retorno24:
        '
        sTabela$ = "CES_DISTRIB_SALARIAL"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=CES_DISTRIB_SALARIAL
        '
        ' ======================================================================
        pilhaGoSub.Push(25)
        GoTo SalvaTabela
Retorno25:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "IdentUsuario " & fTpDado(10, 110, True, 0)
            sComando$ = sComando$ & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sComando$ = sComando$ & "Ordem " & fTpDado(3, 0, True, 0)
            sComando$ = sComando$ & "Valor " & fTpDado(7, 0, False, 0)
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' CES_DISTRIB_SALARIAL holds several ordered values per user and company,
            ' distinguished by Ordem.
            sComando$ = sComando$ & "PRIMARY KEY(IdentUsuario , CodEmpresa, Ordem) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(26)
            GoTo ExecutaComando
Retorno26:
            pilhaGoSub.Push(27)
            GoTo RestauraDados
        End If
Retorno27:
        '
        sTabela$ = "RGL_LOG_APROVACAO"
        nProcesso$ = "Alterando " & sTabela$
        ' ======================================================================
        '  sTabela$=RGL_LOG_APROVACAO
        '
        ' ======================================================================
        pilhaGoSub.Push(28)
        GoTo SalvaTabela
Retorno28:
        If Not fSeJaExisteTabela(sTabela$) Then
            nProcesso$ = "Criando " & sTabela$
            sComando$ = "CREATE " & mTableComplemento & " TABLE " & sTabela$
            sComando$ = sComando$ & " ("
            sComando$ = sComando$ & "CodPessoa " & fTpDado(4, 0, True, 0)
            sComando$ = sComando$ & "DataAlteracao " & fTpDado(8, 0, False, 0)
            sComando$ = sComando$ & "CodMotivo " & fTpDado(10, 2, False, 0)
            sComando$ = sComando$ & "CodEmpresaCargo " & fTpDado(10, 3, False, 0)
            sComando$ = sComando$ & "CodCargo " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "Denominacao " & fTpDado(10, 70, False, 0)
            sComando$ = sComando$ & "ValorSalario " & fTpDado(7, 0, False, 0)
            sComando$ = sComando$ & "VariacaoPercentual " & fTpDado(7, 0, False, 0)
            sComando$ = sComando$ & "CodGrupo " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "CodClasse " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "CodTabela " & fTpDado(10, 8, False, 0)
            sComando$ = sComando$ & "DataVigencia " & fTpDado(8, 0, False, 0)
            sComando$ = sComando$ & "NroNivel " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sComando$ = sComando$ & "NroFilial " & fTpDado(3, 0, False, 0)
            sComando$ = sComando$ & "NroRegistro " & fTpDado(4, 0, False, 0)
            sComando$ = sComando$ & "NroMatricula " & fTpDado(4, 0, False, 0)
            sComando$ = sComando$ & "UsuarioAprovador01 " & fTpDado(10, 110, False, 0)
            sComando$ = sComando$ & "UsuarioAprovador02 " & fTpDado(10, 110, False, 0)
            ' The original table has been dropped by this point, so the check reads the backup.
            ' The nine extra columns are added only when the backup already has
            ' UsuarioAprovador03. This keeps the rebuilt column count equal to the backup's, which
            ' RestauraDados needs because SELECT * copies by position. Without a backup, the table
            ' ends at UsuarioAprovador02.
            If fSeJaExisteColuna("T_RGL_LOG_APROVACAO", "UsuarioAprovador03") Then
                sComando$ = sComando$ & "UsuarioAprovador03 " & fTpDado(10, 110, False, 0)

                sComando$ = sComando$ & "LogPessoal0 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "LogPessoal1 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "LogPessoal2 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "LogPessoal3 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "AvalDesemp0 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "AvalDesemp1 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "AvalDesemp2 " & fTpDado(10, 250, False, 0)
                sComando$ = sComando$ & "AvalDesemp3 " & fTpDado(10, 250, False, 0)
            End If
            '
            sComando$ = sComando$ & "CONSTRAINT PK_" & sTabela$ & " "
            ' Keyed on CodPessoa alone, so a backup with two rows for one person fails on restore.
            sComando$ = sComando$ & "PRIMARY KEY(CodPessoa) "
            If mClasseBD = 1 Then
                sComando$ = sComando$ & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando$ = sComando$ & ") TABLESPACE " & gsTSDADOS
            Else
                sComando$ = sComando$ & ")"
            End If
            '
            pilhaGoSub.Push(29)
            GoTo ExecutaComando
Retorno29:
            pilhaGoSub.Push(30)
            GoTo RestauraDados
        End If
Retorno30:
        ' This is reached only after the tenth table's code 30 returns. It clears any text left
        ' from an earlier error that the user chose to continue past.
        fSvcPack681 = ""
Finaliza:
        oProg.CR_Termina()
        ' Exit Function keeps the flow from falling into the handler and subroutine labels below.
        Exit Function
        '
TrataErro:
        ' The message has the form "(number)-description", then "Processo: " with the step, then
        ' the last command. The question is appended right after the text in the next line.
        sErro$ = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & nProcesso$ & vbCrLf & sComando$
        If VB6Methods.MsgBox6(sErro$ & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues with the statement after the failing one. For example, a
            ' failed CREATE still updates progress and goes on to RestauraDados, and a failed
            ' restore moves on to the next table.
            Resume Next
        End If
        ' Answering No returns the full error text, and Resume Finaliza clears the error state
        ' before CR_Termina runs.
        fSvcPack681 = sErro$
        Resume Finaliza
        '
ExecutaComando:
        ' AtualizaPostgres receives the command text before mHdlADO runs it, and both receive the
        ' same string.
        AtualizaPostgres(sComando$)
        mHdlADO.Execute(sComando$)
        '
        If mClasseBD = 0 Then
            lPos = InStr(sComando$, "CREATE " & mTableComplemento & " TABLE")
            If lPos <> 0 Then
                i = InStr(sComando$, "(")
                ' Worked example: if the prefix is 14 characters long and starts at 1, and "(" is
                ' at 27, then Mid starts at 15 and takes 27 - 1 - 14 = 12 characters (positions 15
                ' to 26). Trim then leaves only the table name.
                sBuffer$ = Trim(Mid(sComando$, lPos + Len("CREATE " & mTableComplemento & " TABLE"), i - lPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sBuffer$)
            End If
        End If
        '
        lgCont = lgCont + 1
        ' Progress advances only when a table is created, because lgCont counts CREATE commands.
        ' Each adds lgIntervalo (100 / 10), so all ten reach 100.
        lPos = oProg.CR_SetProgresso(nProcesso$, CShort(lgCont * lgIntervalo))
        ' lPos is reused only to hold the return value; the next InStr overwrites it before it is
        ' used again.
        VB6Methods.DoEvents6()
        GoTo RetornoGoSub
        '
RestauraDados:
        ' SELECT * matches columns by position, so the new definition's column order and count
        ' must equal the backup's, or the INSERT fails.
        sComando$ = "INSERT INTO " & sTabela$ & " SELECT * FROM T_" & sTabela$
        mHdlADO.Execute(sComando$)
        VB6Methods.DoEvents6()
        GoTo RetornoGoSub
        '
SalvaTabela:
        ' When the original table exists, any backup left by an earlier run is dropped first,
        ' because both CREATE TABLE AS SELECT and SELECT INTO fail when the target table already
        ' exists. Without the original, the backup is kept and used for the restore.
        If fSeJaExisteTabela(sTabela$) Then
            If fSeJaExisteTabela("T_" & sTabela$) Then
                mHdlADO.Execute("DROP TABLE T_" & sTabela$)
            End If
            ' Class 1 copies with CREATE TABLE AS SELECT, other classes with SELECT INTO. Both
            ' take every row and column, and no tablespace or key clause is given for the backup.
            If mClasseBD = 1 Then
                sComando$ = "CREATE " & mTableComplemento & " TABLE T_" & sTabela$ & " AS SELECT * FROM " & sTabela$
            Else
                sComando$ = "SELECT * INTO T_" & sTabela$ & " FROM " & sTabela$
            End If
            mHdlADO.Execute(sComando$)
        End If
        ' The original is dropped only when the backup now exists too. A backup that failed with
        ' the user continuing leaves the original in place, which is what the later existence
        ' check relies on.
        If fSeJaExisteTabela("T_" & sTabela$) And fSeJaExisteTabela(sTabela$) Then
            mHdlADO.Execute("DROP TABLE " & sTabela$)
        End If
        VB6Methods.DoEvents6()
        '
RetornoGoSub:
        ' SalvaTabela falls through into this label, while ExecutaComando and RestauraDados jump
        ' to it. An empty stack raises error 3, the Visual Basic "Return without GoSub" error,
        ' which goes to TrataErro.
        If pilhaGoSub.Count = 0 Then
            Err.Raise(3)
        End If
        ' A code with no Case here would fall out of the Select to End Function, skipping
        ' CR_Termina. Each new Push therefore needs its own Case and label.
        Select Case pilhaGoSub.Pop()
            Case 1
                GoTo Retorno01
            Case 2
                GoTo Retorno02
            Case 3
                GoTo Retorno03
            Case 4
                GoTo Retorno04
            Case 5
                GoTo Retorno05
            Case 6
                GoTo Retorno06
            Case 7
                GoTo Retorno07
            Case 8
                GoTo Retorno08
            Case 9
                GoTo Retorno09
            Case 10
                GoTo Retorno10
            Case 11
                GoTo Retorno11
            Case 12
                GoTo Retorno12
            Case 13
                GoTo Retorno13
            Case 14
                GoTo Retorno14
            Case 15
                GoTo Retorno15
            Case 16
                GoTo Retorno16
            Case 17
                GoTo Retorno17
            Case 18
                GoTo Retorno18
            Case 19
                GoTo Retorno19
            Case 20
                GoTo Retorno20
            Case 21
                GoTo Retorno21
            Case 22
                GoTo Retorno22
            Case 23
                GoTo Retorno23
            Case 24
                GoTo Retorno24
            Case 25
                GoTo Retorno25
            Case 26
                GoTo Retorno26
            Case 27
                GoTo Retorno27
            Case 28
                GoTo Retorno28
            Case 29
                GoTo Retorno29
            Case 30
                GoTo Retorno30
        End Select
        '
End Function
End Module
