' Applies two schema update packs to the database, each returning an empty string on success or an
' error text. fSvcPack607 creates the missing tables, rebuilds PRESTADOR_VINC_LOCAL when it lacks
' expected columns, refills TPFORNEC with nineteen fixed rows and then runs fSvcPack575;
' fSvcPack608 creates SIS_CONTROLE_SERVICO. Each step builds one SQL text in vSql, pushes its own
' step number onto PilhaDeSubRotinas and jumps to the shared PROCESSA_SQL block. That block
' executes the text, advances the progress window and pops the number to pick the next label, so
' the stack stands in for GoSub/Return. Any error goes to Trata_Erro, where the user chooses to
' continue or stop.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ''' <summary>
    ''' Runs steps in a fixed chain: four table creations, the PRESTADOR_VINC_LOCAL check and
    ''' rebuild, two more creations, the TPFORNEC refill and finally fSvcPack575. A step whose table
    ''' already exists falls through to the next label without executing anything. Returns an empty
    ''' string when all steps finish, otherwise the error or tablespace message.
    ''' </summary>
    Public Function fSvcPack607() As String
        ' Holds the return step numbers; a step pushes exactly one before jumping to PROCESSA_SQL,
        ' which pops it, so the stack never holds more than one entry here.
        Dim PilhaDeSubRotinas As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim vSql As String
        Dim vPosParentese As Short
        Dim vPosicao As Short
        Dim vNomTabela As String = ""
        Dim vInc As String = ""
        Dim vAux As String = ""
        ' Counts executed statements for the progress bar; Short is wide enough for the 29
        ' possible steps.
        Dim X As Short
        Dim mPercent As Double
        Dim vNomeServico As String = ""
        Dim vAlt As String = ""
        Dim vAP As String = ""
        Dim vFP As String = ""

        ' The step numbers from 1 to 29 match the Case lines at the end; each must stay unique,
        ' because PROCESSA_SQL picks the next label only by this value.
        Const SP_937 As Integer = 1
        Const SP_938 As Integer = 2
        Const SP_939 As Integer = 3
        Const SP_940 As Integer = 4
        Const SP_954 As Integer = 5
        Const SP_953 As Integer = 6
        Const SP_954_CRIA As Integer = 7
        Const SP_953_CRIA As Integer = 8
        Const SP_848 As Integer = 9
        Const SP_816 As Integer = 10
        Const SP_5284 As Integer = 11
        Const SP_5285 As Integer = 12
        Const SP_5286 As Integer = 13
        Const SP_5287 As Integer = 14
        Const SP_5288 As Integer = 15
        Const SP_5289 As Integer = 16
        Const SP_5290 As Integer = 17
        Const SP_5291 As Integer = 18
        Const SP_5292 As Integer = 19
        Const SP_5293 As Integer = 20
        Const SP_5294 As Integer = 21
        Const SP_5295 As Integer = 22
        Const SP_5296 As Integer = 23
        Const SP_5297 As Integer = 24
        Const SP_5298 As Integer = 25
        Const SP_5299 As Integer = 26
        Const SP_5300 As Integer = 27
        Const SP_5301 As Integer = 28
        Const SP_5302 As Integer = 29

        vSql = ""
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 607"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Spreads the bar over the 29 step numbers: each executed statement adds about 3.45, so
        ' after 10 executed statements it shows about 34.5.
        mPercent = 100 / 29
        X = 0
        ' Shows one step's worth (about 3.45) before any SQL runs, so the window is not empty
        ' during the checks.
        CRRotinas.oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        ' With mClasseBD 1 every CREATE appends tablespace clauses, so both names must be known
        ' before the first statement is built.
        If CRRotinas.mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vNomeServico = "Solicitação Tablespaces"
            ' Style 1 shows the dialog modally, so gfTSStatus is read only after the user closes
            ' it.
            SPTablespace.Show(1, Nothing)

            ' Leaves before any SQL has run, so a cancelled prompt changes nothing in the
            ' database.
            If gfTSStatus = False Then
                fSvcPack607 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If
        ' Fills vAlt, vInc, vAP and vFP by reference; they are not read again in this function.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        'SP#937
        '------
        If Not fSeJaExisteTabela("LINHA_INDIV_DATA_ESPELHO") Then
            ' vNomeServico names the step in the progress window and in the Trata_Erro message, so
            ' it is set before vSql is built.
            vNomeServico = "Criando LINHA_INDIV_DATA_ESPELHO"
            vSql = "CREATE " & mTableComplemento & " TABLE LINHA_INDIV_DATA_ESPELHO "
            vSql = vSql & "("
            vSql = vSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSql = vSql & "CodLinha " & fTpDado(10, 8, True, 0)
            vSql = vSql & "DataCompet " & fTpDado(8, 0, False, 0)
            vSql = vSql & "NroPassagDia " & fTpDado(3, 0, False, 0)
            vSql = vSql & "Reserva " & fTpDado(10, 30, False, 0)
            ' Column clauses are joined with no separator added here, and the CONSTRAINT clause
            ' follows the last column directly.
            vSql = vSql & "CONSTRAINT PK_LinIndDatEsp "
            vSql = vSql & "PRIMARY KEY(CodPessoa, CodLinha)"
            ' Class 1 places the primary key index in gsTSINDEX and the table in gsTSDADOS; other
            ' classes just close the column list.
            If CRRotinas.mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            ' Pushing SP_937 makes PROCESSA_SQL continue at SP_938; without the push the stack
            ' would be empty and PROCESSA_SQL would raise error 3.
            PilhaDeSubRotinas.Push(SP_937)
            GoTo PROCESSA_SQL
        End If

        'SP#938
        '------
SP_938:
        ' Reached either by falling through when LINHA_INDIV_DATA_ESPELHO already exists or by the
        ' jump after it was created.
        If Not fSeJaExisteTabela("PRESTADOR_LINHA_DEPARA") Then
            vNomeServico = "Criando PRESTADOR_LINHA_DEPARA"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_LINHA_DEPARA "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0)
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)
            vSql = vSql & "CodLinha " & fTpDado(10, 8, True, 0)
            vSql = vSql & "Campo01 " & fTpDado(10, 20, False, 0)
            vSql = vSql & "Campo02 " & fTpDado(10, 20, False, 0)
            vSql = vSql & "Campo03 " & fTpDado(10, 20, False, 0)
            vSql = vSql & "Campo04 " & fTpDado(10, 20, False, 0)
            vSql = vSql & "Campo05 " & fTpDado(10, 20, False, 0)
            vSql = vSql & "CONSTRAINT PK_LINHA_DEPARA "
            vSql = vSql & "PRIMARY KEY(CodEmpresaPrestador, CodPrestador, CodLinha)"
            If CRRotinas.mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            PilhaDeSubRotinas.Push(SP_938)
            GoTo PROCESSA_SQL
        End If

        'SP#939 - Criando tabela PRESTADOR_LINHA_PRECO_ATUA
        '--------------------------------------------------
SP_939:
        ' Its primary key leads with CodEmpresaLocal and NroEstacaoLocal, unlike the other
        ' prestador tables.
        If Not fSeJaExisteTabela("PRESTADOR_LINHA_PRECO_ATUA") Then
            vNomeServico = "Criando PRESTADOR_LINHA_PRECO_ATUA"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_LINHA_PRECO_ATUA "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaLocal " & fTpDado(10, 3, True, 0)
            vSql = vSql & "NroEstacaoLocal " & fTpDado(4, 0, True, 0)
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0)
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)
            vSql = vSql & "CodLinha " & fTpDado(10, 8, True, 0)
            vSql = vSql & "DataPreco " & fTpDado(8, 0, False, 0)
            vSql = vSql & "ValorPassagem " & fTpDado(7, 20, False, 0)
            vSql = vSql & "CONSTRAINT PK_LINHAPRCATU "
            vSql = vSql & "PRIMARY KEY(CodEmpresaLocal, NroEstacaoLocal, CodEmpresaPrestador, CodPrestador, CodLinha)"
            ' This test and the one at SP_848 read mClasseBD without the CRRotinas prefix used by
            ' the other steps.
            If (mClasseBD = 1) Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            PilhaDeSubRotinas.Push(SP_939)
            GoTo PROCESSA_SQL
        End If

        'SP#940
        '------
SP_940:
        ' After this step, or when the table exists, control falls into SP_954.
        If Not fSeJaExisteTabela("PRESTADOR_VINC_BNF_GRP_RUB") Then
            vNomeServico = "Criando PRESTADOR_VINC_BNF_GRP_RUB"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_VINC_BNF_GRP_RUB "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0)
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)
            vSql = vSql & "TipoBeneficio " & fTpDado(4, 0, True, 0)
            vSql = vSql & "Denominacao " & fTpDado(10, 70, False, 0)
            vSql = vSql & "CodEmpresaRubrica " & fTpDado(10, 3, False, 0)
            vSql = vSql & "CodGrupo " & fTpDado(3, 0, False, 0)
            vSql = vSql & "CodSubGrupo " & fTpDado(3, 0, False, 0)
            vSql = vSql & "AgrupaRubrica " & fTpDado(3, 0, False, 0)
            vSql = vSql & "CONSTRAINT PK_VINC_BNF_GRP "
            vSql = vSql & "PRIMARY KEY(CodEmpresaPrestador, CodPrestador, TipoBeneficio)"
            If CRRotinas.mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            PilhaDeSubRotinas.Push(SP_940)
            GoTo PROCESSA_SQL
        End If

        'SP#954
        '------
SP_954:
        ' A PRESTADOR_VINC_LOCAL that lacks Email01 or NroSequencial is dropped so that
        ' SP_954_CRIA can create it again with the full column set; the rows it held are not
        ' carried over.
        If fSeJaExisteTabela("PRESTADOR_VINC_LOCAL") Then
            ' Either column missing triggers the drop; when both exist the table is kept as it is.
            If Not fSeJaExisteColuna("PRESTADOR_VINC_LOCAL", "Email01") Or Not fSeJaExisteColuna("PRESTADOR_VINC_LOCAL", "NroSequencial") Then
                vNomeServico = "Removendo tabela PRESTADOR_VINC_LOCAL"
                vSql = "DROP TABLE PRESTADOR_VINC_LOCAL"
                PilhaDeSubRotinas.Push(SP_954)
                GoTo PROCESSA_SQL
            End If
        End If
        ' Skips SP_953, so PRESTADOR_VINC_LOCAL_CAD_EFL is dropped only on the path where
        ' PRESTADOR_VINC_LOCAL was dropped.
        GoTo SP_954_CRIA

        'SP#953
        '------
SP_953:
        ' Runs only after the drop at SP_954, with no existence check of its own.
        vNomeServico = "Removendo tabela PRESTADOR_VINC_LOCAL_CAD_EFL"
        vSql = "DROP TABLE PRESTADOR_VINC_LOCAL_CAD_EFL"
        PilhaDeSubRotinas.Push(SP_953)
        ' After this drop, SP_953 sends control to SP_954_CRIA, which then finds
        ' PRESTADOR_VINC_LOCAL missing and creates it.
        GoTo PROCESSA_SQL

        'SP#954
        '------
SP_954_CRIA:
        ' Reached by the direct jump at SP_954 or after the drops; it creates the table only when
        ' it is absent.
        If Not fSeJaExisteTabela("PRESTADOR_VINC_LOCAL") Then
            vNomeServico = "Criando PRESTADOR_VINC_LOCAL"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_VINC_LOCAL "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0) 'CodEmpresa do prestador
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)  'CodForneces de Transporte
            vSql = vSql & "CodLocal " & fTpDado(4, 0, True, 0)       'Numerador unico
            vSql = vSql & "NomLocal " & fTpDado(10, 70, False, 0)    'Nome do Atendimento
            vSql = vSql & "CodAbrangencia " & fTpDado(3, 0, False, 0)   'Codigo de Abrangencia do local
            vSql = vSql & "Cnpj " & fTpDado(10, 20, False, 0)                    'Cnpj da local
            vSql = vSql & "InscrEstadual " & fTpDado(10, 20, False, 0)           'Inscricao estadual
            vSql = vSql & "InscrMunicipal " & fTpDado(10, 20, False, 0)          'Inscricao municipal
            vSql = vSql & "NomeResponsavel01 " & fTpDado(10, 70, False, 0)            'Nome do Responsavel
            vSql = vSql & "NomeResponsavel02 " & fTpDado(10, 70, False, 0)            'Nome do Responsavel
            vSql = vSql & "NomeResponsavel03 " & fTpDado(10, 70, False, 0)            'Nome do Responsavel
            vSql = vSql & "NomeResponsavel04 " & fTpDado(10, 70, False, 0)            'Nome do Responsavel
            vSql = vSql & "NomeResponsavel05 " & fTpDado(10, 70, False, 0)            'Nome do Responsavel
            vSql = vSql & "Email01 " & fTpDado(10, 70, False, 0)                 'E-mail do Local
            vSql = vSql & "Email02 " & fTpDado(10, 70, False, 0)                 'E-mail do Local
            vSql = vSql & "Email03 " & fTpDado(10, 70, False, 0)                 'E-mail do Local
            vSql = vSql & "Email04 " & fTpDado(10, 70, False, 0)                 'E-mail do Local
            vSql = vSql & "Email05 " & fTpDado(10, 70, False, 0)                 'E-mail do Local
            vSql = vSql & "TipoLogradouro " & fTpDado(10, 20, False, 0)          'Tipo de Logradouro
            vSql = vSql & "EndRua " & fTpDado(10, 70, False, 0)            'Endereco do Atendimento
            vSql = vSql & "EndNumero " & fTpDado(10, 10, False, 0)        'Numero do Endereco onde se encontra o estabelecimento
            vSql = vSql & "EndComplem " & fTpDado(10, 30, False, 0)     'Complemento do Endereco onde se encontra o estabelecimento
            vSql = vSql & "EndBairro " & fTpDado(10, 70, False, 0)        'Bairro Logradouro
            vSql = vSql & "EndCidade " & fTpDado(10, 70, False, 0)        'Cidade Logradouro
            vSql = vSql & "EndEstado " & fTpDado(10, 2, False, 0)                'Estado Logradouro
            vSql = vSql & "EndCEP " & fTpDado(10, 8, False, 0)                   'CEP Logradouro
            vSql = vSql & "DDD01 " & fTpDado(10, 4, False, 0)                    'DDD do Atendimento
            vSql = vSql & "Telefone01 " & fTpDado(10, 20, False, 0)              'Telefone do Atendimento
            vSql = vSql & "Ramal01 " & fTpDado(10, 20, False, 0)                 'Ramal do Atendimento
            vSql = vSql & "DDD02 " & fTpDado(10, 4, False, 0)                    'DDD do Atendimento
            vSql = vSql & "Telefone02 " & fTpDado(10, 20, False, 0)              'Telefone do Atendimento
            vSql = vSql & "Ramal02 " & fTpDado(10, 20, False, 0)                 'Ramal do Atendimento
            vSql = vSql & "DDD03 " & fTpDado(10, 4, False, 0)                    'DDD do Atendimento
            vSql = vSql & "Telefone03 " & fTpDado(10, 20, False, 0)              'Telefone do Atendimento
            vSql = vSql & "Ramal03 " & fTpDado(10, 20, False, 0)                 'Ramal do Atendimento
            vSql = vSql & "DDD04 " & fTpDado(10, 4, False, 0)                    'DDD do Atendimento
            vSql = vSql & "Telefone04 " & fTpDado(10, 20, False, 0)              'Telefone do Atendimento
            vSql = vSql & "Ramal04 " & fTpDado(10, 20, False, 0)                 'Ramal do Atendimento
            vSql = vSql & "DDD05 " & fTpDado(10, 4, False, 0)                    'DDD do Atendimento
            vSql = vSql & "Telefone05 " & fTpDado(10, 20, False, 0)              'Telefone do Atendimento
            vSql = vSql & "Ramal05 " & fTpDado(10, 20, False, 0)                 'Ramal do Atendimento
            vSql = vSql & "Habilitado " & fTpDado(3, 0, False, 0)
            ' NroSequencial, like Email01, is one of the two columns tested at SP_954, so a table
            ' created here passes that check on later runs.
            vSql = vSql & "NroSequencial " & fTpDado(4, 0, False, 0)   'Sequencial do Atendimento
            vSql = vSql & "CONSTRAINT PK_VINC_LOCAL "
            vSql = vSql & "PRIMARY KEY(CodEmpresaPrestador, CodPrestador, CodLocal)"
            If CRRotinas.mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            ' SP_954_CRIA pops to SP_953_CRIA, so the child table is created right after its
            ' parent.
            PilhaDeSubRotinas.Push(SP_954_CRIA)
            GoTo PROCESSA_SQL
        End If

        'SP#953
        '------
SP_953_CRIA:
        ' Shares CodEmpresaPrestador, CodPrestador and CodLocal with the PRESTADOR_VINC_LOCAL key
        ' and adds CodEmpresa, NroFilial and Codlotacao.
        If Not fSeJaExisteTabela("PRESTADOR_VINC_LOCAL_CAD_EFL") Then
            vNomeServico = "Criando PRESTADOR_VINC_LOCAL_CAD_EFL"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_VINC_LOCAL_CAD_EFL "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0)
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)
            vSql = vSql & "CodLocal " & fTpDado(4, 0, True, 0)
            vSql = vSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSql = vSql & "NroFilial " & fTpDado(3, 0, True, 0)
            vSql = vSql & "Codlotacao " & fTpDado(10, 17, True, 0)
            vSql = vSql & "CONSTRAINT PK_LOCAL_CAD_EF "
            vSql = vSql & "PRIMARY KEY(CodEmpresaPrestador, CodPrestador, CodLocal, CodEmpresa, NroFilial, Codlotacao)"
            If CRRotinas.mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            PilhaDeSubRotinas.Push(SP_953_CRIA)
            GoTo PROCESSA_SQL
        End If

        'SP#848
        '------
SP_848:
        ' Reached after SP_953_CRIA, whether or not that step created anything.
        If Not fSeJaExisteTabela("PRESTADOR_VINC_LOCAL_EFL") Then
            vNomeServico = "Criando PRESTADOR_VINC_LOCAL_EFL"
            vSql = "CREATE " & mTableComplemento & " TABLE PRESTADOR_VINC_LOCAL_EFL "
            vSql = vSql & "("
            vSql = vSql & "CodEmpresaLocal " & fTpDado(10, 3, True, 0)
            vSql = vSql & "NroEstacaoLocal " & fTpDado(4, 0, True, 0)
            vSql = vSql & "CodEmpresaPrestador " & fTpDado(10, 3, True, 0)
            vSql = vSql & "CodPrestador " & fTpDado(10, 8, True, 0)
            vSql = vSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSql = vSql & "NroFilial " & fTpDado(3, 0, True, 0)
            vSql = vSql & "Codlotacao " & fTpDado(10, 17, True, 0)
            ' CodLocal is outside this table's primary key and is nullable, unlike in
            ' PRESTADOR_VINC_LOCAL_CAD_EFL.
            vSql = vSql & "CodLocal " & fTpDado(4, 0, False, 0)
            vSql = vSql & "CONSTRAINT PK_LOCAL_EFL "
            vSql = vSql & "PRIMARY KEY(CodEmpresaLocal, NroEstacaoLocal, CodEmpresaPrestador, CodPrestador, CodEmpresa, NroFilial, Codlotacao)"
            If (mClasseBD = 1) Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            PilhaDeSubRotinas.Push(SP_848)
            GoTo PROCESSA_SQL
        End If

        'SP#816 - TPFORNEC
        '-----------------
SP_816:
        ' The refill runs only when TPFORNEC exists; this pack does not create it.
        If fSeJaExisteTabela("TPFORNEC") Then
            vNomeServico = "Alimentando TPFORNEC"
            ' Clears every existing row so that the fixed inserts that follow do not clash with
            ' earlier data.
            vSql = "DELETE FROM TPFORNEC"
            PilhaDeSubRotinas.Push(SP_816)
            GoTo PROCESSA_SQL
        End If
        ' Without TPFORNEC all nineteen inserts are skipped and control goes straight to
        ' fSvcPack575.
        GoTo SP_NOVA_575

' The insert steps run only after the DELETE, each chaining to the next through the stack, from
' code '00000001' up to '00000019'.
SP_5284:
        ' Three values are given by position, so they depend on TPFORNEC's column order; the third
        ' column is set to NULL.
        vSql = "INSERT INTO TPFORNEC VALUES ('00000001','Sodexho',NULL)"
        PilhaDeSubRotinas.Push(SP_5284)
        GoTo PROCESSA_SQL
SP_5285:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000002','Ticket',NULL)"
        PilhaDeSubRotinas.Push(SP_5285)
        GoTo PROCESSA_SQL
SP_5286:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000003','VB Serviços',NULL)"
        PilhaDeSubRotinas.Push(SP_5286)
        GoTo PROCESSA_SQL
SP_5287:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000004','Visa Vale',NULL)"
        PilhaDeSubRotinas.Push(SP_5287)
        GoTo PROCESSA_SQL
SP_5288:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000005','AMTU',NULL)"
        PilhaDeSubRotinas.Push(SP_5288)
        GoTo PROCESSA_SQL
SP_5289:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000006','ASSETUR',NULL)"
        PilhaDeSubRotinas.Push(SP_5289)
        GoTo PROCESSA_SQL
SP_5290:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000007','SIGA',NULL)"
        PilhaDeSubRotinas.Push(SP_5290)
        GoTo PROCESSA_SQL
SP_5291:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000008','ÓTIMO',NULL)"
        PilhaDeSubRotinas.Push(SP_5291)
        GoTo PROCESSA_SQL
SP_5292:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000009','PASSEBUS',NULL)"
        PilhaDeSubRotinas.Push(SP_5292)
        GoTo PROCESSA_SQL
SP_5293:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000010','SALVADOR CARD',NULL)"
        PilhaDeSubRotinas.Push(SP_5293)
        GoTo PROCESSA_SQL
SP_5294:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000011','SINDIONIBUS',NULL)"
        PilhaDeSubRotinas.Push(SP_5294)
        GoTo PROCESSA_SQL
SP_5295:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000012','SITPASS',NULL)"
        PilhaDeSubRotinas.Push(SP_5295)
        GoTo PROCESSA_SQL
SP_5296:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000013','TEU',NULL)"
        PilhaDeSubRotinas.Push(SP_5296)
        GoTo PROCESSA_SQL
SP_5297:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000014','TRANSFACIL',NULL)"
        PilhaDeSubRotinas.Push(SP_5297)
        GoTo PROCESSA_SQL
SP_5298:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000015','URBS',NULL)"
        PilhaDeSubRotinas.Push(SP_5298)
        GoTo PROCESSA_SQL
SP_5299:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000016','NAJA EXPRESS',NULL)"
        PilhaDeSubRotinas.Push(SP_5299)
        GoTo PROCESSA_SQL
SP_5300:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000017','RB SERVIÇOS',NULL)"
        PilhaDeSubRotinas.Push(SP_5300)
        GoTo PROCESSA_SQL
SP_5301:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000018','VIANOVA BENEFÍCIOS',NULL)"
        PilhaDeSubRotinas.Push(SP_5301)
        GoTo PROCESSA_SQL
SP_5302:
        vSql = "INSERT INTO TPFORNEC VALUES ('00000019','ALELO BENEFÍCIOS',NULL)"
        PilhaDeSubRotinas.Push(SP_5302)
        GoTo PROCESSA_SQL

' Reached after the last insert or by the jump when TPFORNEC is absent.
SP_NOVA_575:
        ' fSvcPack575 runs as part of this pack, and whatever it returns is checked as this pack's
        ' result.
        vAux = fSvcPack575()
        ' A non-blank result from fSvcPack575 is passed back as the error and skips the final
        ' progress update.
        If Trim(vAux) <> "" Then
            fSvcPack607 = vAux
            GoTo Final
        End If

        'Atualizando versão do Service Pack
        '----------------------------------
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string tells the caller the whole pack succeeded.
        fSvcPack607 = ""

' Every exit after the tablespace check passes here, so the progress window is always closed.
Final:
        CRRotinas.oProg.CR_Termina()
        Exit Function

' The message joins the error number, its text, the step name and the SQL that was being run.
Trata_Erro:
        'Identificando Erro
        '------------------
        vAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vNomeServico & vbCrLf & vSql
        ' Choosing Yes ignores the failed statement and continues the chain.
        If MsgBox6(vAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next restarts at the statement after the one that failed; when that was the
            ' Execute call, the rest of PROCESSA_SQL still pops the stack and the next step runs.
            Resume Next
        End If
        ' Choosing No returns the error text; statements already executed are not undone here.
        fSvcPack607 = vAux
        Resume Final

' Shared tail for every step: it runs vSql, updates progress and returns to the step named by the
' popped number.
PROCESSA_SQL:
        'Atualizando bancos de cada acesso
        '---------------------------------
        AtualizaPostgres(vSql)
        ' The same text goes first to AtualizaPostgres and then to mHdlADO; an error from either
        ' enters Trata_Erro.
        mHdlADO.Execute(vSql)

        'Atualizando Permite String Nula (somente Access)
        '---------------------------------------------------
        If mClasseBD = 0 Then
            ' The table name is cut from the end of the prefix up to the first parenthesis. It depends on
            ' the "CREATE ... TABLE name (" layout built by each step. A parenthesis placed before
            ' the column list, or a change to that prefix, changes the name passed to
            ' sSetPermiteStrNula.
            vPosicao = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            ' DROP, DELETE and INSERT texts do not contain the CREATE prefix, so they skip this
            ' adjustment.
            If vPosicao <> 0 Then
                vPosParentese = InStr(vSql, "(")
                ' Mid starts right after the prefix and stops just before the first parenthesis;
                ' Trim removes the spaces around the name.
                vNomTabela = Trim(Mid(vSql, vPosicao + Len("CREATE " & mTableComplemento & " TABLE"), vPosParentese - vPosicao - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vNomTabela)
            End If
        End If

        ' X counts only statements actually executed, so skipped steps do not advance progress.
        ' Each adds mPercent (100 / 29), so the value stays within 100.
        X = X + 1
        ' The value is stored in vPosicao, which is not read again before the next step.
        vPosicao = CRRotinas.oProg.CR_SetProgresso(vNomeServico, X * mPercent)
        DoEvents6()

        ' Every path into PROCESSA_SQL pushes a number first, so an empty stack means a step
        ' skipped its push; error 3 is the language's Return without GoSub code.
        If PilhaDeSubRotinas.Count() = 0 Then
            Err.Raise(3)
        End If
        '=======================================================================
        'Esta instrução é a responsável pela escolha da sub-rotina a ser visitada
        'Está em ordem reversa, ou seja, o último chamado será o primeiro a ser
        'visitado.
        Select Case PilhaDeSubRotinas.Pop()
            ' Each case sends control to the label after the popped step, which gives the fixed
            ' order of the pack.
            Case SP_937 : GoTo SP_938
            Case SP_938 : GoTo SP_939
            Case SP_939 : GoTo SP_940
            Case SP_940 : GoTo SP_954
            ' Both drop steps pop to the next label, so after PRESTADOR_VINC_LOCAL is dropped,
            ' PRESTADOR_VINC_LOCAL_CAD_EFL is dropped next.
            Case SP_954 : GoTo SP_953
            Case SP_953 : GoTo SP_954_CRIA
            Case SP_954_CRIA : GoTo SP_953_CRIA
            Case SP_953_CRIA : GoTo SP_848
            Case SP_848 : GoTo SP_816
            Case SP_816 : GoTo SP_5284
            Case SP_5284 : GoTo SP_5285
            Case SP_5285 : GoTo SP_5286
            Case SP_5286 : GoTo SP_5287
            Case SP_5287 : GoTo SP_5288
            Case SP_5288 : GoTo SP_5289
            Case SP_5289 : GoTo SP_5290
            Case SP_5290 : GoTo SP_5291
            Case SP_5291 : GoTo SP_5292
            Case SP_5292 : GoTo SP_5293
            Case SP_5293 : GoTo SP_5294
            Case SP_5294 : GoTo SP_5295
            Case SP_5295 : GoTo SP_5296
            Case SP_5296 : GoTo SP_5297
            Case SP_5297 : GoTo SP_5298
            Case SP_5298 : GoTo SP_5299
            Case SP_5299 : GoTo SP_5300
            Case SP_5300 : GoTo SP_5301
            Case SP_5301 : GoTo SP_5302
            ' The last insert leads to fSvcPack575 and the end of the pack.
            Case SP_5302 : GoTo SP_NOVA_575
        End Select
    End Function

    ''' <summary>
    ''' Creates SIS_CONTROLE_SERVICO when it is missing, using the same stack-driven execution as
    ''' fSvcPack607 with a single step. Returns an empty string on success, otherwise the tablespace
    ''' or error text.
    ''' </summary>
    Function fSvcPack608() As String
        Dim PilhaDeSubRotinas As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim vSql As String
        Dim vPosParentese As Short
        Dim vPosicao As Short
        Dim vNomTabela As String = ""
        Dim vInc As String = ""
        Dim vAux As String = ""
        Dim X As Short
        Dim mPercent As Double
        Dim vNomeServico As String = ""
        Dim vAlt As String = ""
        Dim vAP As String = ""
        Dim vFP As String = ""
        ' The only step number; its Case below leads to Trata_SQL.
        Const SP_NOVA_CTRL_SERVICO As Integer = 1

        vSql = ""
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 608"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With one possible statement each execution fills the whole bar: X = 1 gives 100.
        mPercent = 100
        X = 0
        ' Since mPercent is 100, the bar already reads full during the checks.
        CRRotinas.oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        If CRRotinas.mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vNomeServico = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack608 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If
        ' Fills vAlt, vInc, vAP and vFP by reference; they are not read again in this function.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)
        'SP#121 - SIS_CONTROLE_SERVICO
        '------------------------------
        If Not fSeJaExisteTabela("SIS_CONTROLE_SERVICO") Then
            ' The table keys rows on Versao and NroServico, with DataExecucao as an optional
            ' column.
            vNomeServico = "Criando SIS_CONTROLE_SERVICO"
            vSql = "CREATE " & mTableComplemento & " TABLE SIS_CONTROLE_SERVICO "
            vSql = vSql & "("
            vSql = vSql & "Versao " & fTpDado(10, 4, True, 0)
            vSql = vSql & "NroServico " & fTpDado(3, 0, True, 0)
            vSql = vSql & "DataExecucao " & fTpDado(8, 0, False, 0)
            vSql = vSql & "CONSTRAINT PK_CTL_SERVICO "
            vSql = vSql & "PRIMARY KEY(Versao, NroServico)"

            If mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            ' The pushed number makes PROCESSA_SQL return to Trata_SQL after creating the table.
            PilhaDeSubRotinas.Push(SP_NOVA_CTRL_SERVICO)
            GoTo PROCESSA_SQL
        End If

' Reached by falling through when the table already exists, or by the jump from PROCESSA_SQL after
' creating it.
Trata_SQL:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack608 = ""

' Closes the progress window on both the success path and the stop path of Trata_Erro.
Final:
        CRRotinas.oProg.CR_Termina()
        Exit Function

' The message joins the error number, its text, the step name and the SQL being run.
Trata_Erro:
        'Identificando Erro
        '------------------
        vAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vNomeServico & vbCrLf & vSql
        ' Yes continues after the failing statement; when that was the Execute call, the pop still
        ' leads to Trata_SQL.
        If MsgBox6(vAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack608 = vAux
        Resume Final

' Used by the one CREATE here; the same tail layout as in fSvcPack607.
PROCESSA_SQL:
        'Atualizando bancos de cada acesso
        '---------------------------------
        AtualizaPostgres(vSql)
        ' The statement text goes to AtualizaPostgres and then to mHdlADO, and an error from
        ' either enters Trata_Erro.
        mHdlADO.Execute(vSql)

        'Atualizando Permite String Nula (somente Access)
        '---------------------------------------------------
        If mClasseBD = 0 Then
            ' Only CREATE texts hold this prefix; any other text leaves vPosicao at 0 and skips
            ' the adjustment.
            vPosicao = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPosicao <> 0 Then
                vPosParentese = InStr(vSql, "(")
                ' With the prefix of length L at position P and the first "(" at Q, Mid takes Q -
                ' P - L characters from P + L, ending just before the parenthesis.
                vNomTabela = Trim(Mid(vSql, vPosicao + Len("CREATE " & mTableComplemento & " TABLE"), vPosParentese - vPosicao - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vNomTabela)
            End If
        End If

        ' X reaches 1 after the single CREATE, which makes the bar 100.
        X = X + 1
        vPosicao = CRRotinas.oProg.CR_SetProgresso(vNomeServico, X * mPercent)
        DoEvents6()
        ' The single push at the CREATE step keeps the stack non-empty here; an empty stack raises
        ' error 3.
        If PilhaDeSubRotinas.Count() = 0 Then
            Err.Raise(3)
        End If
        '=======================================================================
        'Esta instrução é a responsável pela escolha da sub-rotina a ser visitada
        'Está em ordem reversa, ou seja, o último chamado será o primeiro a ser
        'visitado.
        Select Case PilhaDeSubRotinas.Pop()
            ' The only case sends control back to Trata_SQL to report success.
            Case SP_NOVA_CTRL_SERVICO : GoTo Trata_SQL
        End Select
    End Function

End Module
