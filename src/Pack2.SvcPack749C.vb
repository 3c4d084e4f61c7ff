Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Applies update 749C. It rebuilds or creates the eSocial tables and their IdEvento indexes,
    ''' then drops a fixed list of tables when they exist. It returns an empty string on success. It
    ''' returns the error message when the user stops after an error, and the tablespace message
    ''' when no tablespaces are given.
    ''' </summary>
    Public Function fSvcPack749C() As String
        'eSocial

        Dim mNext As New Stack(Of Int32)

        ' Any runtime error goes to Erro. That includes a failed statement, a failed existence
        ' check, or an empty stack. Erro shows the error and lets the user choose between skipping
        ' the step and stopping.
        On Error GoTo Erro

        ' mSQL holds the statement being built or run. Every step starts it with a plain
        ' assignment, which drops the previous text before the new statement is assembled.
        ' Atualizar sends mSQL to the database and Erro prints it, so it must still hold the
        ' failing text at the moment an error is raised.
        Dim mSQL As String = ""
        ' mPos1 and mPos2 are read only inside the mClasseBD = 0 block of Atualizar. There they
        ' mark where the table name starts and where the first "(" sits. mPos1 is also reused to
        ' receive the value returned by CR_SetProgresso.
        Dim mPos1 As Int16,
            mPos2 As Int16
        ' mProcesso labels both the progress window and the error message. Most DROP steps leave
        ' it as the previous step set it. In those cases the SQL text in the message is what
        ' identifies the failing statement.
        Dim mProcesso As String = ""
        ' mNomeTab receives the table name cut out of a CREATE TABLE statement in Atualizar and is
        ' passed straight to sSetPermiteStrNula. No other step reads it.
        Dim mNomeTab As String = ""
        ' mMsgErro is built only in Erro. It is shown in the Yes/No prompt with the question
        ' appended. When the user stops, it becomes the function's return value without that
        ' question.
        Dim mMsgErro As String = ""
        ' mProgValor counts the statements that reached the progress step of Atualizar. It starts
        ' at 0 and goes up by one per statement, to at most 62.
        Dim mProgValor As Int16
        ' mProgDelta is a Double, so the fraction of one step is kept. 100 / 62 is about 1.6129,
        ' so after 31 statements the bar shows 31 × 1.6129 ≈ 50.
        Dim mProgDelta As Double
        ' These four strings are passed to InicializaVariaveis in the order mAlt, mInc, mAP, mFP,
        ' which is not the order in which they are declared here.
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' The window and process titles are set before any progress is reported, because the first
        ' CR_SetProgresso call comes right after this block.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 749C"
            .CR_iTituloProcesso = "Atualizando tabelas fase 3..."
        End With

        ' Each executed statement is weighted by mProgDelta (100 / 62). The check step reports one
        ' share before any statement runs.
        mProgDelta = 100 / 62
        ' The check step below is not counted in mProgValor. The first statement that runs
        ' therefore reports 1 × 1.6129, the same value the check step shows.
        mProgValor = 0
        '
        oProg.CR_SetProgresso("Verificação", mProgDelta * 1)
        ' DoEvents6 follows every progress report, here and in Atualizar, before the next piece of
        ' work starts.
        VB6Methods.DoEvents6()
        '
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' mProcesso is set before Show, so an error raised while the form is opened is
            ' reported under this label.
            mProcesso = "Solicitação Tablespaces"
            ' gfTSStatus is read right after Show returns, so the form has to leave it set by
            ' then. The two tablespace globals it provides are used later in every class 1 CREATE.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' No statement has been sent to the database at this point. The non-empty string
                ' is the only sign of failure the caller gets, just as with the message returned
                ' from Erro.
                fSvcPack749C = "Tablespaces não informadas!"
                ' This early return does not pass through LblFecharDB, so it closes the progress
                ' window itself before leaving.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' InicializaVariaveis runs only once the tablespace check has passed, so the early return
        ' above skips it.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        '******************
        'eSocial

        'ESO_CAD_TRABALHADOR
        'verifica se já atualizou
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            ' nomeSoc is the marker for the current layout. When it is missing, the table is
            ' dropped and rebuilt, and every row it held is lost. Once nomeSoc exists, later runs
            ' skip both the drop and the create, so the routine can be run again without harm to
            ' this table.
            If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "nomeSoc") Then
                ' This drop and the one for ESO_SOLICIT_TOT_BASES are the only two DROP steps that
                ' put their own label in mProcesso.
                mProcesso = "Removendo ESO_CAD_TRABALHADOR"
                mSQL = "DROP TABLE ESO_CAD_TRABALHADOR"
                ' Push records where to continue, and GoTo Atualizar runs mSQL and pops that code.
                ' Each Push is followed at once by the jump that pops it, so in normal flow the
                ' stack holds at most one code.
                mNext.Push(1)
                GoTo Atualizar
            End If
        End If
' This label is reached directly when no drop was needed, or through code 1 after the drop. The
' existence test is repeated because the drop may have just removed the table.
LblCriar1:
        ' On a database without this table, the first If is false and this test is true. The path
        ' then runs the CREATE (code 2), then IDX_S2100 (code 3), then goes on to LblCriar2.
        If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            'cria a tabela
            mProcesso = "Criando ESO_CAD_TRABALHADOR"
            ' A space before "(" does no harm. Atualizar trims the name it cuts out, so
            ' "ESO_CAD_TRABALHADOR " becomes "ESO_CAD_TRABALHADOR".
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR ("
            ' No comma or separator is added between column definitions, or before the Constraint
            ' clause. Each definition is followed directly by the next column name. New columns
            ' must use the same "name " & fTpDado(...) form so the statement stays well formed.
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nisTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            ' CodPessoa uses TpCampo.Longo while NroFilial uses Numerico. Each table in this
            ' routine that has both columns keeps the same split.
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            ' Of the worker identifiers, only chvIdentificacao belongs to the key. cpfTrab,
            ' nisTrab, CodPessoa and matricula pass False. Two rows in one generation may share a
            ' CPF as long as their chvIdentificacao differs.
            mSQL = mSQL & "chvIdentificacao " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "ESTipoCategoria " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ESTipoVinculo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "IndExportacao " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Exportado " & fTpDado(TpCampo.Caractere, 1, False, 0)
            ' idEvento, 50 characters, is the column that IDX_S2100 indexes. The index statement
            ' names it IdEvento, and unquoted SQL names match without regard to case.
            mSQL = mSQL & "Evento " & fTpDado(TpCampo.Caractere, 6, False, 0)
            ' ESO_CAD_TRABALHADOR keeps versao. The ESO_REINTEGRACAO layout further down is the
            ' one built without it, because there versao acts as the trigger for a rebuild.
            mSQL = mSQL & "versao " & fTpDado(TpCampo.Caractere, 11, False, 0)
            mSQL = mSQL & "idEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "indRetificacao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrRecibo " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "tpAmb " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "procEmi " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "verProc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscricao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscricao " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeTrab " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "DtAlteracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtEf " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DscAlt " & fTpDado(TpCampo.Caractere, 150, False, 0)
            ' The four JustProrr columns take sizes 250, 250, 250 and 249, which is 999 in all.
            mSQL = mSQL & "JustProrr1 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustProrr2 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustProrr3 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustProrr4 " & fTpDado(TpCampo.Caractere, 249, False, 0)
            mSQL = mSQL & "mtvAlter " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "sexo " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "racaCor " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "estadoCivil " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "grauInstrucao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            ' nomeSoc must stay in this column list. Without it, fSeJaExisteColuna would not find
            ' the marker on the next run. The table just built would then be dropped and rebuilt
            ' again, and its rows lost, on every run.
            mSQL = mSQL & "nomeSoc " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "dtNascto " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "codMunicipioNascto " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufNascto " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "paisNascto " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "paisNacionalidade " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "nomeMae " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nomePai " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrCtps " & fTpDado(TpCampo.Caractere, 15, False, 0)
            mSQL = mSQL & "serieCtps " & fTpDado(TpCampo.Caractere, 15, False, 0)
            mSQL = mSQL & "ufCtps " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "nrRIC " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "orgaoEmissorRIC " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtExpedicaoRIC " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "nrRG " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "orgaoEmissorRG " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtExpedicaoRG " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "nrRNE " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "orgaoEmissorRNE " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtExpedicaoRNE " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "nrOC " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "orgaoEmissorOC " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtExpedicaoOC " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtValidadeOC " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "nrCNH " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "dtExpedicaoCNH " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "ufCNH " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "dtValidadeCNH " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtPriHab " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "categoriaCNH " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "tpLogradouroEndBR " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "descLogradouroEndBR " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrLogradouroEndBR " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "complementoEndBR " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "bairroEndBR " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "cepEndBR " & fTpDado(TpCampo.Caractere, 8, False, 0)
            mSQL = mSQL & "codMunicipioEndBR " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufEndBR " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "paisResidenciaEndExt " & fTpDado(TpCampo.Caractere, 5, False, 0)
            mSQL = mSQL & "descLogradouroEndExt " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrLogradouroEndExt " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "complementoEndExt " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "bairroEndExt " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "nomeCidadeEndExt " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "codPostalEndExt " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "dtChegadaEstrang " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "classTrabEstrang " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "casadoBrEstrang " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "filhosBrEstrang " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "defMotoraInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "defVisualInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "defAuditivaInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "defMentalInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "defIntelectualInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "reabilitacaoInfoDefic " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "infoCota " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "ObservacaoInfoDefic " & fTpDado(TpCampo.Caractere, 255, False, 0)
            mSQL = mSQL & "trabAposentado " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "fonePrincipalContato " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "foneAlternativoContato " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "emaiPrincipalContato " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "emaiAlternativoContato " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "tpRegimeTrab " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpRegimePrev " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dtAdmissao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "tpAdmissao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indAdmissao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indPrimeiroEmprego " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "tpRegimeJor " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "natAtividade " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "mesDataBase " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "cnpjSindCategProf " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "optanteFGTS " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dtOpcaoFGTS " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "hipLeg " & fTpDado(TpCampo.Numerico, 0, False, 0)
            ' As with JustProrr, the four JustContr columns take sizes 250, 250, 250 and 249,
            ' which is 999 in all.
            mSQL = mSQL & "JustContr1 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustContr2 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustContr3 " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "JustContr4 " & fTpDado(TpCampo.Caractere, 249, False, 0)
            mSQL = mSQL & "tpInclContr " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpInscrAlocTemp " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscrAlocTemp " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscrTomaServ " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscrTomaServ " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "cpfTrabSubstituidoTemp " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscrAprend " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscrAprend " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "matricTrabSubstituidoTemp " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "indProvimEstat " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpProvEstat " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dtNomeacaoEstat " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtPosseEstat " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtExercicioEstat " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "tpPlanRP " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrProcJud " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "codCargo " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codFuncao " & fTpDado(TpCampo.Caractere, 30, False, 0)
            ' codCateg is Caractere of size 3 here, while ESO_S5001_BASETRAB and ESO_S5011_CSCC
            ' declare their codCateg as Numerico.
            mSQL = mSQL & "codCateg " & fTpDado(TpCampo.Caractere, 3, False, 0)
            mSQL = mSQL & "codCarreira " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtIngrCarr " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "vlrSalFixo " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "unidSalFixo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "descSalVariavel " & fTpDado(TpCampo.Caractere, 100, False, 0)
            mSQL = mSQL & "tpContrato " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dtTermino " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "tpInscricaoLocTrab " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscricaoLocTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpLogradLocTrabDom " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "dscLogradLocTrabDom " & fTpDado(TpCampo.Caractere, 100, False, 0)
            mSQL = mSQL & "nrLogradLocTrabDom " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "complementoLocTrabDom " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "bairroLocTrabDom " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "cepLocTrabDom " & fTpDado(TpCampo.Caractere, 8, False, 0)
            mSQL = mSQL & "codMunicLocTrabDom " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufLocTrabDom " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "qtdHorasTF " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpJornadaTF " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dsctpJornadaTF " & fTpDado(TpCampo.Caractere, 100, False, 0)
            mSQL = mSQL & "tmpParc " & fTpDado(TpCampo.Caractere, 1, False, 0)
            ' One code column per weekday, Seg through Dom, plus codJornadaDiaVarTFix, gives eight
            ' columns, each Caractere 30.
            mSQL = mSQL & "codJornadaSegTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaTerTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaQuaTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaQuiTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaSexTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaSabTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaDomTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "codJornadaDiaVarTFix " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "cnpjSindTrabalhador " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nrProcJudAlvJud " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "cnpjEmpregadorAnterior " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "dtInicioVinculoEmprAnterior " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "matriculaEmpregadorAnterior " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "observacaoEmprAnterior " & fTpDado(TpCampo.Caractere, 255, False, 0)
            mSQL = mSQL & "dtIniAfast " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "CodMotAfast " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "dtDeslig " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "nrRecINfPrelim " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "categOrigemCedente " & fTpDado(TpCampo.Caractere, 3, False, 0)
            mSQL = mSQL & "cnpjCedente " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "matriculaCedente " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtAdmissaoCedente " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "tpRegTrabCedente " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpRegPrevCedente " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "infoOnusCedente " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "natEstagioTSVES " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "nivEstagioTSVES " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "areaAtuacaoTSVES " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "nrApoliceTSVES " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "vlrBolsaTSVES " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "dtPrevistoTerminoTSVES " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "cnpjInstEnsinoTSVES " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeRazaoInstEnsTSVES " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "descLogradouroInstEnsTSVES " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrLogradouroInstEnsTSVES " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "bairroInstEnsTSVES " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "cepInstEnsTSVES " & fTpDado(TpCampo.Caractere, 8, False, 0)
            mSQL = mSQL & "codMunicipioInstEnsTSVES " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufInstEnsTSVES " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "cnpjAgIntTSVES " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeRazaoAgIntTSVES " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "descLogradouroAgIntTSVES " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrLogradouroAgIntTSVES " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "bairroAgIntTSVES " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "cepAgIntTSVES " & fTpDado(TpCampo.Caractere, 8, False, 0)
            mSQL = mSQL & "codMunicipioAgIntTSVES " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufAgIntTSVES " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "cpfCoordenadorTSVES " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeCoordenadorTSVES " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "codCategOrigemTSVDS " & fTpDado(TpCampo.Caractere, 3, False, 0)
            mSQL = mSQL & "cnpjOrigemTSVDS " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "dtAdmissaoOrigemTSVDS " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "matricOrigemTSVDS " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(TpCampo.Caractere, 250, False, 0)
            ' The key lists ChvIdentificacao while the column is declared as chvIdentificacao.
            ' Unquoted SQL names match without regard to case, so both refer to the same column.
            ' Each CREATE here gives its key a different constraint name.
            mSQL = mSQL & "Constraint PK_ESO_CATRA "
            ' Every column named in a primary key passes True as the third argument of fTpDado,
            ' and no other column does. This holds for every table in this routine, so keep the
            ' pairing when a key column is added or removed.
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"
            ' When mClasseBD is 1, the USING INDEX TABLESPACE clause follows the key inside the
            ' parentheses, and ") TABLESPACE" closes the column list. Any other value gets only
            ' the closing parenthesis.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                ' Every mClasseBD value other than 1 takes this branch, and 0 is one of them. The
                ' statement then ends at the closing parenthesis with no storage clause.
                mSQL = mSQL & ")"
            End If
            ' The index is only created along with a fresh table. When the table already existed,
            ' the Else below skips LblIndice1, so IDX_S2100 is never created a second time.
            ' Dropping a table removes its indexes, so the rebuild path is also the path that
            ' recreates the index.
            mNext.Push(2)
            GoTo Atualizar
        Else
            GoTo LblCriar2
        End If
' LblIndice1 is reached only through code 2. Unlike LblIndice3, it does not check first whether
' the table exists.
LblIndice1:
        'eSocial - indexação
        mProcesso = "Criando Indice ID de ESO_CAD_TRABALHADOR"
        ' The index statement has no USING clause. For class 1, the trailing TABLESPACE places it
        ' in gsTSINDEX, the same tablespace given to the table's key index.
        mSQL = "CREATE INDEX IDX_S2100 ON ESO_CAD_TRABALHADOR(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Code 3 leads to LblCriar2, which is also where the Else at the create step goes. Both
        ' paths out of ESO_CAD_TRABALHADOR meet there.
        mNext.Push(3)
        GoTo Atualizar

        'ESO_CAD_TRABALHADOR_DEP
LblCriar2:
        ' This table gets no index and has no Else. When the table is already current, the flow
        ' falls straight through into LblCriar3.
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP") Then
            ' depPlan marks the current layout. A table without it is dropped and rebuilt, and its
            ' rows are lost.
            If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR_DEP", "depPlan") Then
                ' mProcesso still holds whatever the last step set. On a run where nothing above
                ' ran, it holds the value given at its declaration, and the message then
                ' identifies this drop only by its SQL text.
                mSQL = "DROP TABLE ESO_CAD_TRABALHADOR_DEP"
                ' Code 4 resumes at LblCriar2a, past the marker test, so the dropped table is not
                ' checked for depPlan a second time.
                mNext.Push(4)
                GoTo Atualizar
            End If
        End If
LblCriar2a:
        ' Reached either straight from the marker test or through code 4 after the drop. Both
        ' cases need the existence test repeated here.
        If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP") Then
            'cria a tabela
            mProcesso = "Criando ESO_CAD_TRABALHADOR_DEP"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_DEP ("
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nisTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "chvIdentificacao " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            ' NroDependente is the one key column this table adds to the worker key. Each
            ' dependant of a worker within one generation needs its own number.
            mSQL = mSQL & "NroDependente " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "nomeDep " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "tpDep " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "dtNascto " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "cpfDep " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "depIRRF " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "depSF " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "depRPPS " & fTpDado(TpCampo.Caractere, 1, False, 0)
            ' depPlan must stay in this list. If it were removed, the next run would see no marker
            ' and drop the rebuilt table again.
            mSQL = mSQL & "depPlan " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "incTrab " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "Constraint PK_ESO_CATRADEP "
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, NroDependente)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 5 goes straight to LblCriar3, because this table gets no index step.
            mNext.Push(5)
            GoTo Atualizar
        End If

        'ESO_SOLICIT_TOT_BASES
LblCriar3:
        If fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            ' estabs marks the current layout. This drop sets mProcesso, so the removal is shown
            ' by name in the progress window and in any error.
            If Not fSeJaExisteColuna("ESO_SOLICIT_TOT_BASES", "estabs") Then
                mProcesso = "Removendo ESO_SOLICIT_TOT_BASES"
                mSQL = "DROP TABLE ESO_SOLICIT_TOT_BASES"
                ' Code 6 resumes at LblCriar3a, where the existence test is repeated after the
                ' drop.
                mNext.Push(6)
                GoTo Atualizar
            End If
        End If
LblCriar3a:
        If Not fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            'cria a tabela
            mProcesso = "Criando ESO_SOLICIT_TOT_BASES"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_SOLICIT_TOT_BASES ("
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            ' Competencia is declared before NroFilial, but the Primary Key clause lists NroFilial
            ' first. The clause, not the order of declaration, sets the order of the key columns.
            mSQL = mSQL & "Competencia " & fTpDado(TpCampo.Longo, 0, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "IndExportacao " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Exportado " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Evento " & fTpDado(TpCampo.Caractere, 6, False, 0)
            mSQL = mSQL & "versao " & fTpDado(TpCampo.Caractere, 11, False, 0)
            mSQL = mSQL & "idEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "tpAmb " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "procEmi " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "verProc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscricao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscricao " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "indSolicit " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "OpcConsult " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "perSolicit " & fTpDado(TpCampo.Caractere, 7, False, 0)
            ' estabs is the marker for this table, and removing it from the list would make every
            ' later run drop and rebuild the table.
            mSQL = mSQL & "estabs " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpInsc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInsc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "Constraint PK_ESO_ESOSOLTOTBS "
            ' This table has no chvIdentificacao. Its key allows one row per company, branch and
            ' Competencia for each generation date and time.
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, Competencia)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 7 leads to LblIndice3. When the table already exists, the Else sends control
            ' past the index to LblCriar4.
            mNext.Push(7)
            GoTo Atualizar
        Else
            GoTo LblCriar4
        End If
LblIndice3:
        ' This index step checks again that the table exists. If its CREATE failed and the run was
        ' continued, the index is skipped rather than raising a second error. The other index
        ' steps run without this check.
        If fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            mProcesso = "Criando Indice ID de ESO_SOLICIT_TOT_BASES"
            mSQL = "CREATE INDEX IDX_S4000 ON ESO_SOLICIT_TOT_BASES(IdEvento)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " TABLESPACE " & gsTSINDEX
            End If
            ' Code 8 leads to LblCriar4. That is also where control falls through when the guard
            ' above finds no table, because LblCriar4 is the next label.
            mNext.Push(8)
            GoTo Atualizar
        End If

        'ESO_REINTEGRACAO
LblCriar4:
        If fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            ' This test is the reverse of the other tables. The table is rebuilt when it still has
            ' a versao column. The layout created below has no versao, so after one rebuild the
            ' test is false and later runs leave the table alone.
            If fSeJaExisteColuna("ESO_REINTEGRACAO", "versao") Then
                ' This drop leaves mProcesso unchanged. After a fresh ESO_SOLICIT_TOT_BASES
                ' create, it still reads "Criando Indice ID de ESO_SOLICIT_TOT_BASES".
                mSQL = "DROP TABLE ESO_REINTEGRACAO"
                ' Code 9 resumes at LblCriar4a, so the table is created again straight after it is
                ' dropped.
                mNext.Push(9)
                GoTo Atualizar
            End If
        End If
' The existence test is repeated here because the drop just above may have removed the table.
LblCriar4a:
        If Not fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            'cria a tabela
            mProcesso = "Criando ESO_REINTEGRACAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_REINTEGRACAO ("
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nisTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "chvIdentificacao " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "ESTipoCategoria " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ESTipoVinculo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "IndExportacao " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Exportado " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Evento " & fTpDado(TpCampo.Caractere, 6, False, 0)
            ' idEvento follows Evento directly, with no versao column between them. Putting versao
            ' back into this list would make the test at LblCriar4 true on every run and empty the
            ' table each time.
            mSQL = mSQL & "idEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "indRetificacao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrRecibo " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "tpAmb " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "procEmi " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "verProc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscricao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscricao " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeTrab " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "tpReintegracao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrProcJud " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "nrLeiAnistia " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "dtEfetRetorno " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtEfeito " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "indPagtoJuizo " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(TpCampo.Caractere, 250, False, 0)
            ' The key is the same five columns as ESO_CAD_TRABALHADOR's. The space before the
            ' closing parenthesis of the key list does not affect the statement.
            mSQL = mSQL & "Constraint PK_ESO_REINTEGR "
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao )"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 10 leads to LblIndice4. When the table is already in its current layout, the
            ' Else jumps to LblCriar5 and the index is not touched.
            mNext.Push(10)
            GoTo Atualizar
        Else
            GoTo LblCriar5
        End If
' LblIndice4 is reached only through code 10, right after ESO_REINTEGRACAO has been created.
LblIndice4:
        mProcesso = "Criando Indice ID de ESO_REINTEGRACAO"
        ' IDX_S2298 follows the same pattern as the other index steps, with TABLESPACE added only
        ' for class 1.
        mSQL = "CREATE INDEX IDX_S2298 ON ESO_REINTEGRACAO(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Code 11 continues with ESO_S5001_BASETRAB.
        mNext.Push(11)
        GoTo Atualizar

        'ESO_S5001_BASETRAB
LblCriar5:
        If fSeJaExisteTabela("ESO_S5001_BASETRAB") Then
            ' codSusp marks the current layout. A table without it is dropped and rebuilt empty.
            If Not fSeJaExisteColuna("ESO_S5001_BASETRAB", "codSusp") Then
                mSQL = "DROP TABLE ESO_S5001_BASETRAB"
                ' Code 12 resumes at LblCriar5a, which creates the table again right after the
                ' drop.
                mNext.Push(12)
                GoTo Atualizar
            End If
        End If
LblCriar5a:
        If Not fSeJaExisteTabela("ESO_S5001_BASETRAB") Then
            'cria a tabela
            mProcesso = "Criando ESO_S5001_BASETRAB"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5001_BASETRAB ("
            ' In the S5001, S5002, S5011 and S5012 tables, the first two columns form the key, and
            ' IdEvento, the column that gets the index, is declared third.
            mSQL = mSQL & "ChaveSequencia " & fTpDado(TpCampo.Longo, 0, True, 0)
            mSQL = mSQL & "nrRecArqBase " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "IdEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "indApuracao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "perApur " & fTpDado(TpCampo.Caractere, 7, False, 0)
            mSQL = mSQL & "tpInsc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInsc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nrProcJud " & fTpDado(TpCampo.Caractere, 20, False, 0)
            ' codSusp has to remain in this list. It is the column the marker test at LblCriar5
            ' looks for.
            mSQL = mSQL & "codSusp " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpCR " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrCpSeg " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCpSegSusp " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrDescSeg " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpInscEstab " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscEstab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "codLotacao " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            ' codCateg is Numerico here and in ESO_S5011_CSCC, unlike the size-3 Caractere
            ' codCateg of ESO_CAD_TRABALHADOR.
            mSQL = mSQL & "codCateg " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indSimples " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ind13 " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "tpValor " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "valor " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpCREstab " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrCsSegTerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrDescTerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "Constraint PK_S5001 "
            ' The S5001, S5002, S5011 and S5012 tables are keyed only by ChaveSequencia and
            ' nrRecArqBase. They carry no company or branch column in the key.
            mSQL = mSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 13 leads to LblIndice5. The Else beside it jumps to LblCriar6 and skips the
            ' index when the table is already current.
            mNext.Push(13)
            GoTo Atualizar
        Else
            GoTo LblCriar6
        End If
' LblIndice5 is reached only through code 13 and has no existence check of its own.
LblIndice5:
        mProcesso = "Criando Indice ID de ESO_S5001_BASETRAB"
        mSQL = "CREATE INDEX IDX_S5001 ON ESO_S5001_BASETRAB(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Code 14 moves on to ESO_S5002_IRRF.
        mNext.Push(14)
        GoTo Atualizar

        'ESO_S5002_IRRF
LblCriar6:
        If fSeJaExisteTabela("ESO_S5002_IRRF") Then
            ' vrDedDep marks the current layout. A table without it is dropped and rebuilt empty.
            If Not fSeJaExisteColuna("ESO_S5002_IRRF", "vrDedDep") Then
                mSQL = "DROP TABLE ESO_S5002_IRRF"
                ' Code 15 resumes at LblCriar6a, so the table is created again after the drop.
                mNext.Push(15)
                GoTo Atualizar
            End If
        End If
LblCriar6a:
        If Not fSeJaExisteTabela("ESO_S5002_IRRF") Then
            'cria a tabela
            mProcesso = "Criando ESO_S5002_IRRF"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5002_IRRF ("
            mSQL = mSQL & "ChaveSequencia " & fTpDado(TpCampo.Longo, 0, True, 0)
            mSQL = mSQL & "nrRecArqBase " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "IdEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "perApur " & fTpDado(TpCampo.Caractere, 7, False, 0)
            mSQL = mSQL & "tpInsc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInsc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            ' vrDedDep is the marker checked at LblCriar6. Dropping it from this list would make
            ' each run rebuild the table.
            mSQL = mSQL & "vrDedDep " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "codCateg " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indResBr " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "tpValor " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "valor " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpCR " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrIrrfDesc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "codPais " & fTpDado(TpCampo.Caractere, 3, False, 0)
            mSQL = mSQL & "indNIF " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nifBenef " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dscLograd " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "nrLograd " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "complem " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "bairro " & fTpDado(TpCampo.Caractere, 60, False, 0)
            mSQL = mSQL & "nmCid " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "codPostal " & fTpDado(TpCampo.Caractere, 12, False, 0)
            mSQL = mSQL & "Constraint PK_S5002 "
            mSQL = mSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 16 leads to LblIndice6, and code 17 from there continues with ESO_S5011_CSCC.
            mNext.Push(16)
            GoTo Atualizar
        Else
            GoTo LblCriar7
        End If
LblIndice6:
        mProcesso = "Criando Indice ID de ESO_S5002_IRRF"
        mSQL = "CREATE INDEX IDX_S5002 ON ESO_S5002_IRRF(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        mNext.Push(17)
        GoTo Atualizar

        'ESO_S5011_CSCC
LblCriar7:
        If fSeJaExisteTabela("ESO_S5011_CSCC") Then
            ' vrDescCP marks the current layout. A table without it is dropped and rebuilt empty.
            If Not fSeJaExisteColuna("ESO_S5011_CSCC", "vrDescCP") Then
                mSQL = "DROP TABLE ESO_S5011_CSCC"
                ' Code 18 resumes at LblCriar7a, where the existence test is repeated after the
                ' drop.
                mNext.Push(18)
                GoTo Atualizar
            End If
        End If
LblCriar7a:
        If Not fSeJaExisteTabela("ESO_S5011_CSCC") Then
            'cria a tabela
            mProcesso = "Criando ESO_S5011_CSCC"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5011_CSCC ("
            mSQL = mSQL & "ChaveSequencia " & fTpDado(TpCampo.Longo, 0, True, 0)
            mSQL = mSQL & "nrRecArqBase " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "IdEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "indApuracao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "perApur " & fTpDado(TpCampo.Caractere, 7, False, 0)
            mSQL = mSQL & "tpInsc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInsc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "natInfo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indExistInfo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "observacao " & fTpDado(TpCampo.Caractere, 255, False, 0)
            ' vrDescCP is the marker checked at LblCriar7. It must stay in this list so that later
            ' runs leave the table alone.
            mSQL = mSQL & "vrDescCP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCpSeg " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCpSegSusp " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "classTrib " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "indCoop " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indConstr " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indSubstPatr " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "percRedContrib " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "fatorMes " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "fator13 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpInscEstab " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscEstab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "cnaeprep " & fTpDado(TpCampo.Longo, 0, False, 0)
            ' aliqRatEstab and aliqRatOP are declared Numerico, while the fap and aliqRatAjust
            ' columns beside them use Valor.
            mSQL = mSQL & "aliqRatEstab " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "fapEstab " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "aliqRatAjustEstab " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "indSubstPatrObra " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "codLotacao " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "fpas " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "codTercs " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "codTercsSusp " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "codTerc " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "tpInscContrat " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscContrat " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscProp " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscProp " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "cnpjOpPortuarioLotac " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "aliqRatOP " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "fapOP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "aliqRatAjustOP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "indIncid " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "codCateg " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "vrBcCp " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp15 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp20 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp25 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSuspBcCp " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSuspBcCp15 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSuspBcCp20 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSuspBcCp25 " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrDescSest " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCalcSest " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrDescSenat " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCalcSenat " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSalFam " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSalMat " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCpAVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp15AVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp20AVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp25AVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcCp13AVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrBcFgtsAVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrDescCPAVNP " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "cnpjOpPortuario " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "indAquis " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "vlrAquis " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCPDescPR " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCPNRet " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrRatNRet " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSenarNRet " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCPCalcPR " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrRatDescPR " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrRatCalcPR " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSenarDesc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSenarCalc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "indComerc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "vrBcComPRComerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCPSuspComerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrRatSuspComerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSenarSuspComerc " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "tpCR " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrCREstab " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrSuspCREstab " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "codLotacaoEstab " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "tpCRCS " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrCRCS " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "vrCRSusp " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "Constraint PK_S5011 "
            mSQL = mSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 19 leads to LblIndice7. The Else next to it skips to LblCriar8 when the table
            ' is already current.
            mNext.Push(19)
            GoTo Atualizar
        Else
            GoTo LblCriar8
        End If
LblIndice7:
        mProcesso = "Criando Indice ID de ESO_S5011_CSCC"
        mSQL = "CREATE INDEX IDX_S5011 ON ESO_S5011_CSCC(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Code 20 continues with ESO_S5012_IRRF_CC.
        mNext.Push(20)
        GoTo Atualizar

        'ESO_S5012_IRRF_CC
LblCriar8:
        If fSeJaExisteTabela("ESO_S5012_IRRF_CC") Then
            ' There is no marker column check here. This table is dropped whenever it exists, so
            ' every run empties and rebuilds it and creates IDX_S5012 again.
            mSQL = "DROP TABLE ESO_S5012_IRRF_CC"
            ' Code 21 resumes at LblCriar8a. After a successful drop, that test is always true
            ' there.
            mNext.Push(21)
            GoTo Atualizar
        End If
LblCriar8a:
        ' After a normal drop, this table is recreated on every run. If the drop failed and the
        ' user chose to continue, the table still exists. The Else then sends control to
        ' LblCriar9, and neither the create nor IDX_S5012 runs.
        If Not fSeJaExisteTabela("ESO_S5012_IRRF_CC") Then
            'cria a tabela
            mProcesso = "Criando ESO_S5012_IRRF_CC"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5012_IRRF_CC ("
            mSQL = mSQL & "ChaveSequencia " & fTpDado(TpCampo.Longo, 0, True, 0)
            mSQL = mSQL & "nrRecArqBase " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "IdEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "perApur " & fTpDado(TpCampo.Caractere, 7, False, 0)
            mSQL = mSQL & "tpInsc " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInsc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "natInfo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "indExistInfo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "observacao " & fTpDado(TpCampo.Caractere, 255, False, 0)
            mSQL = mSQL & "tpCR " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "vrCR " & fTpDado(TpCampo.Valor, 0, False, 0)
            mSQL = mSQL & "Constraint PK_S5012 "
            mSQL = mSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 22 leads to LblIndice8, and code 23 from there continues at LblCriar9.
            mNext.Push(22)
            GoTo Atualizar
        Else
            GoTo LblCriar9
        End If
LblIndice8:
        mProcesso = "Criando Indice ID de ESO_S5012_IRRF_CC"
        mSQL = "CREATE INDEX IDX_S5012 ON ESO_S5012_IRRF_CC(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        mNext.Push(23)
        GoTo Atualizar

        'atualização  S2220
        'ESO_MONIT_SAU_TRAB
LblCriar9:
        'verifica se já atualizou
        If fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then
            ' The marker column sits in the EXAMES child table, but when it is missing the whole
            ' group is rebuilt. Code 24 drops ESO_MONIT_SAU_TRAB, code 25 drops
            ' ESO_MONIT_SAU_TRAB_EXAMES, and code 26 drops ESO_MONIT_SAU_TRAB_MONITBIO. LblCriar9a
            ' then recreates the parent, and LblCriar10 recreates EXAMES. MONITBIO is not created
            ' again in this routine.
            If Not fSeJaExisteColuna("ESO_MONIT_SAU_TRAB_EXAMES", "obsProc") Then
                ' This drop of the parent table does not first check that ESO_MONIT_SAU_TRAB
                ' exists. Only ESO_MONIT_SAU_TRAB_EXAMES was tested above.
                mSQL = "DROP TABLE ESO_MONIT_SAU_TRAB"
                ' Code 24 leads to LblCriar9b, the first of two drops that run in a row before the
                ' parent is created again.
                mNext.Push(24)
                GoTo Atualizar
            Else
                ' The layout is current, so nothing in the group is dropped. LblCriar9a creates
                ' the parent only if it is missing.
                GoTo LblCriar9a
            End If
        Else
            ' When EXAMES is absent, nothing in the group is dropped. An existing
            ' ESO_MONIT_SAU_TRAB is kept as it is, and only EXAMES is created at LblCriar10.
            GoTo LblCriar9a
        End If
LblCriar9b:
        ' These two drops do not check whether the table exists. If it is missing, the statement
        ' errors and the answer to the prompt decides whether the group rebuild goes on.
        mSQL = "DROP TABLE ESO_MONIT_SAU_TRAB_EXAMES"
        ' Code 25 leads to LblCriar9c, the MONITBIO drop.
        mNext.Push(25)
        GoTo Atualizar
LblCriar9c:
        mSQL = "DROP TABLE ESO_MONIT_SAU_TRAB_MONITBIO"
        ' Code 26 leads to LblCriar9a, where the existence test now finds the parent gone and
        ' creates it.
        mNext.Push(26)
        GoTo Atualizar
' LblCriar9a is reached three ways: from the current-layout branch, from the branch where EXAMES
' is absent, and through code 26 after the group drop.
LblCriar9a:
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
            'cria a tabela
            mProcesso = "Criando ESO_MONIT_SAU_TRAB"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB ("
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nisTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "chvIdentificacao " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "ESTipoCategoria " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ESTipoVinculo " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "DtGeracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "IndExportacao " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Exportado " & fTpDado(TpCampo.Caractere, 1, False, 0)
            mSQL = mSQL & "Evento " & fTpDado(TpCampo.Caractere, 6, False, 0)
            mSQL = mSQL & "idEvento " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "indRetificacao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrRecibo " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "tpAmb " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "procEmi " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "verProc " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "tpInscricao " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nrInscricao " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nomeTrab " & fTpDado(TpCampo.Caractere, 80, False, 0)
            ' dtASO and tpASO pass True because they belong to this table's key. They are declared
            ' after the non-key worker columns, but the Primary Key clause sets the key order.
            mSQL = mSQL & "dtASO " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "tpASO " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "resultadoASO " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "nisResponsavelMonit " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nrCRMRespMonit " & fTpDado(TpCampo.Caractere, 10, False, 0)
            mSQL = mSQL & "ufCRMRespMonit " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "codCNESServSau " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "frmCttServSau " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "emailServSau " & fTpDado(TpCampo.Caractere, 100, False, 0)
            mSQL = mSQL & "nomeMedico " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "frmCttMedico " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "nrCRM " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "ufCRM " & fTpDado(TpCampo.Caractere, 2, False, 0)
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(TpCampo.Caractere, 50, False, 0)
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "Constraint PK_ESO_MST "
            ' The key includes dtASO and tpASO. Rows for the same worker within one generation
            ' therefore differ by exam date and exam type. ESO_MONIT_SAU_TRAB_EXAMES repeats these
            ' seven key columns and adds codExame.
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 27 leads to LblIndice9. When the parent already exists, the Else jumps to
            ' LblCriar10 and IDX_S2220 is not created again.
            mNext.Push(27)
            GoTo Atualizar
        Else
            GoTo LblCriar10
        End If
' LblIndice9 is reached only through code 27, after the parent table has been created.
LblIndice9:
        'eSocial - indexação
        mProcesso = "Criando Indice ID de ESO_MONIT_SAU_TRAB"
        mSQL = "CREATE INDEX IDX_S2220 ON ESO_MONIT_SAU_TRAB(IdEvento)"
        If mClasseBD = 1 Then
            mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Code 28 leads to LblCriar10, where EXAMES is created if missing.
        mNext.Push(28)
        GoTo Atualizar

        'ESO_MONIT_SAU_TRAB_EXAMES
LblCriar10:
        ' No index is created for this table, and there is no Else. When the table exists, the
        ' flow falls through into the drop list.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then
            'cria a tabela
            mProcesso = "Criando ESO_MONIT_SAU_TRAB_EXAMES"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB_EXAMES ("
            mSQL = mSQL & "DataGeracao " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "HoraGeracao " & fTpDado(TpCampo.Caractere, 8, True, 0)
            mSQL = mSQL & "CodEmpresa " & fTpDado(TpCampo.Caractere, 3, True, 0)
            mSQL = mSQL & "NroFilial " & fTpDado(TpCampo.Numerico, 0, True, 0)
            mSQL = mSQL & "cpfTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "nisTrab " & fTpDado(TpCampo.Caractere, 20, False, 0)
            mSQL = mSQL & "CodPessoa " & fTpDado(TpCampo.Longo, 0, False, 0)
            mSQL = mSQL & "chvIdentificacao " & fTpDado(TpCampo.Caractere, 50, True, 0)
            mSQL = mSQL & "matricula " & fTpDado(TpCampo.Caractere, 30, False, 0)
            mSQL = mSQL & "dtASO " & fTpDado(TpCampo.Data, 0, True, 0)
            mSQL = mSQL & "tpASO " & fTpDado(TpCampo.Numerico, 0, True, 0)
            ' codExame is the column that extends the parent key. It passes True like the seven
            ' parent key columns before it.
            mSQL = mSQL & "codExame " & fTpDado(TpCampo.Caractere, 10, True, 0)
            mSQL = mSQL & "dtExame " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "descExame " & fTpDado(TpCampo.Caractere, 80, False, 0)
            mSQL = mSQL & "procRealizado " & fTpDado(TpCampo.Caractere, 10, False, 0)
            ' obsProc is the marker tested at LblCriar9. Because the test lives in this child
            ' table, removing obsProc would make every run drop and rebuild the whole group,
            ' parent included.
            mSQL = mSQL & "obsProc " & fTpDado(TpCampo.Caractere, 200, False, 0)
            mSQL = mSQL & "interprExm " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ordemExame " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "dtIniMonitoracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "dtFimMonitoracao " & fTpDado(TpCampo.Data, 0, False, 0)
            mSQL = mSQL & "indResultado " & fTpDado(TpCampo.Numerico, 0, False, 0)
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(TpCampo.Caractere, 250, False, 0)
            mSQL = mSQL & "Constraint PK_ESO_MSTEXM "
            ' This key is the parent key from ESO_MONIT_SAU_TRAB plus codExame. An exam code can
            ' appear only once for each exam record.
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtASO, tpASO,codExame)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Code 29 leads to LblExcluir220. That is also where control falls through when EXAMES
            ' already exists.
            mNext.Push(29)
            GoTo Atualizar
        End If

        '1220 ajuste
LblExcluir220:
        ' Each table in this list is dropped only when it exists, so a second run skips all of
        ' them. Codes 30 to 61 step through the list in order, and code 62 ends at LblFim.
        If fSeJaExisteTabela("ESO_S1220_PAGTO_NI") Then
            mSQL = "DROP TABLE ESO_S1220_PAGTO_NI"
            mNext.Push(30)
            GoTo Atualizar
        End If
LblExcluir221:
        ' Each check in this list is made only once per run. A table that is absent when its check
        ' runs is left alone for the rest of the routine.
        If fSeJaExisteTabela("ESO_S1220_PAGTO_BENEF_NI") Then
            mSQL = "DROP TABLE ESO_S1220_PAGTO_BENEF_NI"
            mNext.Push(31)
            GoTo Atualizar
        End If
        '1.1.04
LblExcluir222:
        If fSeJaExisteTabela("ESO_ACID_TRAB_TESTEMUNHA_V11") Then
            mSQL = "DROP TABLE ESO_ACID_TRAB_TESTEMUNHA_V11"
            mNext.Push(32)
            GoTo Atualizar
        End If
LblExcluir223:
        If fSeJaExisteTabela("ESO_AFAST_TEMP_ALTERACAO_V11") Then
            mSQL = "DROP TABLE ESO_AFAST_TEMP_ALTERACAO_V11"
            mNext.Push(33)
            GoTo Atualizar
        End If
LblExcluir224:
        If fSeJaExisteTabela("ESO_AFAST_TEMP_RETORNO_V11") Then
            mSQL = "DROP TABLE ESO_AFAST_TEMP_RETORNO_V11"
            mNext.Push(34)
            GoTo Atualizar
        End If
LblExcluir225:
        ' ESO_ASO and its three child tables, EXAMES, MONITBIO and RISCOS, are dropped one by one
        ' in that order. Each drop goes ahead only if its own table is still present.
        If fSeJaExisteTabela("ESO_ASO") Then
            mSQL = "DROP TABLE ESO_ASO"
            mNext.Push(35)
            GoTo Atualizar
        End If
LblExcluir226:
        If fSeJaExisteTabela("ESO_ASO_EXAMES") Then
            mSQL = "DROP TABLE ESO_ASO_EXAMES"
            mNext.Push(36)
            GoTo Atualizar
        End If
LblExcluir227:
        If fSeJaExisteTabela("ESO_ASO_MONITBIO") Then
            mSQL = "DROP TABLE ESO_ASO_MONITBIO"
            mNext.Push(37)
            GoTo Atualizar
        End If
LblExcluir228:
        If fSeJaExisteTabela("ESO_ASO_RISCOS") Then
            mSQL = "DROP TABLE ESO_ASO_RISCOS"
            mNext.Push(38)
            GoTo Atualizar
        End If
LblExcluir229:
        If fSeJaExisteTabela("ESO_ATIV_DESEMP") Then
            mSQL = "DROP TABLE ESO_ATIV_DESEMP"
            mNext.Push(39)
            GoTo Atualizar
        End If
LblExcluir230:
        If fSeJaExisteTabela("ESO_ATIV_DESEMP_SEQL") Then
            mSQL = "DROP TABLE ESO_ATIV_DESEMP_SEQL"
            mNext.Push(40)
            GoTo Atualizar
        End If
LblExcluir231:
        If fSeJaExisteTabela("ESO_ATIV_LOTACAO_CARGO") Then
            mSQL = "DROP TABLE ESO_ATIV_LOTACAO_CARGO"
            mNext.Push(41)
            GoTo Atualizar
        End If
LblExcluir232:
        If fSeJaExisteTabela("ESO_AVISO_FERIAS") Then
            mSQL = "DROP TABLE ESO_AVISO_FERIAS"
            mNext.Push(42)
            GoTo Atualizar
        End If
LblExcluir233:
        If fSeJaExisteTabela("ESO_AVISO_PREVIO_CANC_V11") Then
            mSQL = "DROP TABLE ESO_AVISO_PREVIO_CANC_V11"
            mNext.Push(43)
            GoTo Atualizar
        End If
LblExcluir234:
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ASO_V11") Then
            mSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ASO_V11"
            mNext.Push(44)
            GoTo Atualizar
        End If
LblExcluir235:
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV_SEQL_V11") Then
            mSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ATIV_SEQL_V11"
            mNext.Push(45)
            GoTo Atualizar
        End If
LblExcluir236:
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV_V11") Then
            mSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ATIV_V11"
            mNext.Push(46)
            GoTo Atualizar
        End If
LblExcluir237:
        If fSeJaExisteTabela("ESO_COND_DIF_INICIO") Then
            mSQL = "DROP TABLE ESO_COND_DIF_INICIO"
            mNext.Push(47)
            GoTo Atualizar
        End If
LblExcluir238:
        If fSeJaExisteTabela("ESO_COND_DIF_INICIO_EPI") Then
            mSQL = "DROP TABLE ESO_COND_DIF_INICIO_EPI"
            mNext.Push(48)
            GoTo Atualizar
        End If
LblExcluir239:
        If fSeJaExisteTabela("ESO_COND_DIF_TERMINO") Then
            mSQL = "DROP TABLE ESO_COND_DIF_TERMINO"
            mNext.Push(49)
            GoTo Atualizar
        End If
LblExcluir240:
        If fSeJaExisteTabela("ESO_ESTABIL_INICIO_V11") Then
            mSQL = "DROP TABLE ESO_ESTABIL_INICIO_V11"
            mNext.Push(50)
            GoTo Atualizar
        End If
LblExcluir241:
        If fSeJaExisteTabela("ESO_ESTABIL_TERMINO_V11") Then
            mSQL = "DROP TABLE ESO_ESTABIL_TERMINO_V11"
            mNext.Push(51)
            GoTo Atualizar
        End If
LblExcluir242:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS"
            mNext.Push(52)
            GoTo Atualizar
        End If
LblExcluir243:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_BPJ") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_BPJ"
            mNext.Push(53)
            GoTo Atualizar
        End If
LblExcluir244:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_NRES") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_NRES"
            mNext.Push(54)
            GoTo Atualizar
        End If
LblExcluir245:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD"
            mNext.Push(55)
            GoTo Atualizar
        End If
LblExcluir246:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_ADV") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD_ADV"
            mNext.Push(56)
            GoTo Atualizar
        End If
LblExcluir247:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_VLR") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD_VLR"
            mNext.Push(57)
            GoTo Atualizar
        End If
LblExcluir248:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA"
            mNext.Push(58)
            GoTo Atualizar
        End If
LblExcluir249:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_ADV") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA_ADV"
            mNext.Push(59)
            GoTo Atualizar
        End If
LblExcluir250:
        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_VLR") Then
            mSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA_VLR"
            mNext.Push(60)
            GoTo Atualizar
        End If
LblExcluir251:
        If fSeJaExisteTabela("ESO_PAGTO_NAO_IDENTIF") Then
            mSQL = "DROP TABLE ESO_PAGTO_NAO_IDENTIF"
            mNext.Push(61)
            GoTo Atualizar
        End If
LblExcluir252:
        ' Code 62 is the last one. It leads to LblFim, the same place control reaches when this
        ' table is absent.
        If fSeJaExisteTabela("ESO_S1399_MENSAL_FECHAMENTO") Then
            mSQL = "DROP TABLE ESO_S1399_MENSAL_FECHAMENTO"
            mNext.Push(62)
            GoTo Atualizar
        End If

' LblFim is reached either by falling past the last drop check or through code 62.
LblFim:
        ' The bar is set to 100 however many statements ran. On a second run after a clean first
        ' one, only the ESO_S5012_IRRF_CC drop, create and index run. The last report before this
        ' line is therefore 3 × 1.6129 ≈ 4.84.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty return value is what signals success to the caller.
        fSvcPack749C = ""
LblFecharDB:
        ' Both the success path and a stop chosen in Erro pass through here to close the progress
        ' window.
        oProg.CR_Termina()
        ' Exit Function keeps the success path from falling into Erro and then into Atualizar,
        ' which sit below it.
        Exit Function

' Erro is entered only through On Error. Both of its exits use Resume, which clears the error
' state before execution continues.
Erro:
        ' The message holds the error number in parentheses, the description, "Processo:" with
        ' mProcesso, and the full SQL text on its own line. For example, a failed dependants
        ' create shows "Processo: Criando ESO_CAD_TRABALHADOR_DEP" followed by the CREATE text.
        ' The question is appended directly after the SQL with no line break.
        mMsgErro = "(" & Err.Number & ")-" &
                     Err.Description & vbCrLf &
                     "Processo: " & mProcesso & vbCrLf &
                     mSQL
        ' Answering Yes resumes at the statement after the one that failed. When Execute fails,
        ' that is the mClasseBD check. The progress count still moves, and the code pushed before
        ' the jump is still popped, so the failed statement is skipped and the run goes on with
        ' the next step. An error in an existence check outside Atualizar resumes right after that
        ' check instead.
        If VB6Methods.MsgBox6(mMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack749C = mMsgErro
        ' Answering No returns the message to the caller. Resume LblFecharDB clears the error
        ' state and still closes the progress window.
        Resume LblFecharDB

' Atualizar sits after Erro and is reached only by GoTo. Exit Function and the two Resume
' statements above keep execution from falling into it.
Atualizar:
        ' AtualizaPostgres receives every statement before mHdlADO executes it, whatever the value
        ' of mClasseBD. An error in either call lands in Erro, with mSQL still holding the
        ' statement text for the message.
        AtualizaPostgres(mSQL)
        Call mHdlADO.Execute(mSQL)

        ' sSetPermiteStrNula runs only when mClasseBD is 0, and only for statements that contain
        ' the exact prefix "CREATE " & mTableComplemento & " TABLE". DROP and CREATE INDEX
        ' statements never match. The text passed is cut from mSQL between the end of that prefix
        ' and the first parenthesis. The CREATE prefixes built above and this prefix therefore
        ' have to change together.
        If mClasseBD = 0 Then
            ' InStr is 1-based. Every CREATE TABLE statement built above starts with this prefix,
            ' so here it returns 1. DROP and CREATE INDEX statements return 0.
            mPos1 = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If mPos1 <> 0 Then
                mPos2 = InStr(mSQL, "(")
                ' For "CREATE " & mTableComplemento & " TABLE ESO_REINTEGRACAO (", let P be 13
                ' plus Len(mTableComplemento). mPos1 becomes P + 1, and the "(" sits at P + 19,
                ' giving an 18-character span.
                mPos1 = mPos1 + Len("CREATE " & mTableComplemento & " TABLE")
                ' Continuing the example, Mid takes the 18 characters " ESO_REINTEGRACAO " and
                ' Trim strips the two spaces, leaving ESO_REINTEGRACAO for sSetPermiteStrNula.
                mNomeTab = Trim(Mid(mSQL, mPos1, (mPos2 - mPos1)))
                sSetPermiteStrNula(mNomeTab)
            End If
        End If

        ' The count goes up once for each statement that reached this point, whether it succeeded
        ' or was skipped after an error. The value reported is the count times mProgDelta, so it
        ' reaches 100 only when all 62 statements run. How many statements run depends on which
        ' tables need dropping or creating.
        mProgValor = mProgValor + 1
        ' mPos1 only matters inside the block above, so it is reused here to take the return value
        ' of CR_SetProgresso.
        mPos1 = oProg.CR_SetProgresso(mProcesso, mProgValor * mProgDelta)

        ' DoEvents6 runs after each statement's progress report, before the next step is chosen.
        VB6Methods.DoEvents6()

        ' Arriving here with no pushed code raises error 3, the number VB uses for Return without
        ' GoSub. The Erro handler then reports it before Pop can run on an empty stack.
        If mNext.Count = 0 Then
            ' Error 3 goes to Erro like any other failure, so the user sees it in the same Yes/No
            ' prompt.
            Err.Raise(3)
        End If
        ' Each Push code maps to exactly one Case here, and that Case names the label to continue
        ' at. Codes 1 to 62 are each used once. A new step needs a new code in both places, and a
        ' reused code sends two steps to the same label. A popped code with no Case leaves the
        ' Select and reaches End Function. The function then returns Nothing and CR_Termina is
        ' never called.
        Select Case mNext.Pop
            ' The cases are listed in code order, and each names the label that follows the step
            ' that pushed it. Reading a Push number down here gives the next step.
            Case 1
                GoTo LblCriar1
            Case 2
                GoTo LblIndice1
            Case 3
                GoTo LblCriar2
            Case 4
                GoTo LblCriar2a
            Case 5
                GoTo LblCriar3
            Case 6
                GoTo LblCriar3a
            Case 7
                GoTo LblIndice3
            Case 8
                GoTo LblCriar4
            Case 9
                GoTo LblCriar4a
            Case 10
                GoTo LblIndice4
            Case 11
                GoTo LblCriar5
            Case 12
                GoTo LblCriar5a
            Case 13
                GoTo LblIndice5
            Case 14
                GoTo LblCriar6
            Case 15
                GoTo LblCriar6a
            Case 16
                GoTo LblIndice6
            Case 17
                GoTo LblCriar7
            Case 18
                GoTo LblCriar7a
            Case 19
                GoTo LblIndice7
            Case 20
                GoTo LblCriar8
            Case 21
                GoTo LblCriar8a
            Case 22
                GoTo LblIndice8
            Case 23
                GoTo LblCriar9
            ' Codes 24, 25 and 26 form the group chain. They drop ESO_MONIT_SAU_TRAB,
            ' ESO_MONIT_SAU_TRAB_EXAMES and ESO_MONIT_SAU_TRAB_MONITBIO in turn, then reach
            ' LblCriar9a.
            Case 24
                GoTo LblCriar9b
            Case 25
                GoTo LblCriar9c
            Case 26
                GoTo LblCriar9a
            ' Code 27 is pushed only after the parent's CREATE, so LblIndice9 never runs for a
            ' parent table that already existed.
            Case 27
                GoTo LblIndice9
            Case 28
                GoTo LblCriar10
            Case 29
                GoTo LblExcluir220
            Case 30
                GoTo LblExcluir221
            Case 31
                GoTo LblExcluir222
            Case 32
                GoTo LblExcluir223
            Case 33
                GoTo LblExcluir224
            Case 34
                GoTo LblExcluir225
            Case 35
                GoTo LblExcluir226
            Case 36
                GoTo LblExcluir227
            Case 37
                GoTo LblExcluir228
            Case 38
                GoTo LblExcluir229
            Case 39
                GoTo LblExcluir230
            Case 40
                GoTo LblExcluir231
            Case 41
                GoTo LblExcluir232
            Case 42
                GoTo LblExcluir233
            Case 43
                GoTo LblExcluir234
            Case 44
                GoTo LblExcluir235
            Case 45
                GoTo LblExcluir236
            Case 46
                GoTo LblExcluir237
            Case 47
                GoTo LblExcluir238
            Case 48
                GoTo LblExcluir239
            Case 49
                GoTo LblExcluir240
            Case 50
                GoTo LblExcluir241
            Case 51
                GoTo LblExcluir242
            Case 52
                GoTo LblExcluir243
            Case 53
                GoTo LblExcluir244
            Case 54
                GoTo LblExcluir245
            Case 55
                GoTo LblExcluir246
            Case 56
                GoTo LblExcluir247
            Case 57
                GoTo LblExcluir248
            Case 58
                GoTo LblExcluir249
            Case 59
                GoTo LblExcluir250
            Case 60
                GoTo LblExcluir251
            Case 61
                GoTo LblExcluir252
            ' Code 62 is the only code that ends the run. All the others lead back into the step
            ' sequence above.
            Case 62
                GoTo LblFim
        End Select
    End Function

End Module
