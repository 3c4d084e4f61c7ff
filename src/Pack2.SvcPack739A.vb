' Runs a one-time schema update that drops and recreates a fixed set of ESO_ tables and their
' IdEvento indexes through the connection in mHdlADO, reporting progress through oProg.
' fSvcPack739A handles the steps in a fixed order. Each step builds one SQL statement in iTemp,
' pushes the number of the label to resume at onto pilhaRepeticao, and jumps to the shared Executa
' block. Executa runs the statement, advances the progress bar, and jumps back by popping that
' number. Whether a step drops or creates anything is decided by fSeJaExisteTabela and
' fSeJaExisteColuna checks made just before it, so after one fully successful run a second run
' executes no statement. On Oracle the tablespace names gsTSDADOS and gsTSINDEX must be known
' before any DDL, and every runtime error goes through TrataErro, which lets the user continue or
' stop.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80.Procedimentos
Imports CRProg80
Imports CRLibFAD80
Imports VBLibrary

Partial Module Pack2
    ' Database classes (mClasseBD).
    Private Enum eBDClasse
        ''' <summary>
        ''' These are the only two values tested against mClasseBD. Oracle adds tablespace clauses
        ''' to each CREATE, and Access triggers the sSetPermiteStrNula call after each CREATE TABLE.
        ''' Any other value of mClasseBD gets neither and uses the plain closing parenthesis.
        ''' </summary>
        Access = 0
        Oracle = 1
    End Enum

    ''' <summary>
    ''' Returns an empty string when the run reaches FimAtualizacao. It returns the tablespace
    ''' message when the dialog reports no tablespaces, and the TrataErro text when the user chooses
    ''' to stop after an error. All three outcomes leave through Sair, so oProg.CR_Termina runs
    ''' whatever the result.
    ''' </summary>
    Public Function fSvcPack739A() As String

        ' Holds the resume code for Executa. Every step pushes exactly one value just before GoTo
        ' Executa, and Executa pops it once, so the stack never holds more than one entry. The
        ' values 1 to 24 each map to one label in the Select Case at the end.
        Dim pilhaRepeticao As Stack(Of Integer) = New Stack(Of Integer)

        ' From here on, any runtime error jumps to TrataErro, including errors from the existence
        ' checks, AtualizaPostgres and mHdlADO.Execute. The handler can resume at the statement
        ' after the failing one, so the step order below must stay safe to continue after a
        ' skipped statement.
        On Error GoTo TrataErro

        ' Holds the SQL text of the current step. Executa runs it and TrataErro shows it, so it
        ' must be completely built before each GoTo Executa.
        Dim iTemp As String = ""

        Dim iAuxiliar As Short, iPosicaoInicial As Short
        ' Step label passed to CR_SetProgresso in Executa and shown in error messages. A step that
        ' does not assign it reports whatever text the previous step left here.
        Dim iEtapa As String = ""
        Dim iNomeTabela As String = ""
        Dim iMsgErro As String = ""

        ' Counts the statements Executa has processed in this run; it is multiplied by
        ' dProgIncremento to place the progress bar.
        Dim iNroEtapa As Short
        Dim dProgIncremento As Double

        Dim vgsAlt As String = ""
        Dim vgsInc As String = ""
        Dim vgsAP As String = ""
        Dim vgsFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 739A"
            .CR_iTituloProcesso = "Atualizando tabelas fase 2..."
        End With

        ' 24 is the most statements one run can execute: four drops in the S1000 branch, up to
        ' five conditional drops (S1005, S1010, S1020, S1060, S1070), eight CREATE TABLE and seven
        ' CREATE INDEX. This matches the push codes 1 to 24. Each statement adds about 4.1667, so
        ' after the 12th statement the bar is at 50.
        dProgIncremento = 100 / 24
        iNroEtapa = 0

        ' Shows one increment, about 4.17, while the checks run and before any statement executes.
        ' The first executed statement also reports 1 × 4.17, so the bar only moves forward from
        ' the second statement on.
        oProg.CR_SetProgresso("Verificação", dProgIncremento * 1)
        ' Processes pending window messages so the progress update is painted before the dialog
        ' and the database calls that follow.
        VB6Methods.DoEvents6()

        ' On Oracle both tablespace names are appended to every CREATE. If either one is empty,
        ' the user is asked for them before any DDL runs.
        If mClasseBD = eBDClasse.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            iEtapa = "Solicitação Tablespaces"
            ' The dialog is shown with 1 as the first argument, and gfTSStatus is read after Show
            ' returns. Only a False status stops the update here, before InicializaVariaveis and
            ' before any DDL.
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                ' This message becomes the return value. GoTo Sair is used instead of Exit
                ' Function so oProg.CR_Termina still runs on this path.
                fSvcPack739A = "Tablespaces não informadas!"
                GoTo Sair
            End If
        End If

        InicializaVariaveis(vgsAlt, vgsInc, vgsAP, vgsFP)

        ' The presence of ESO_S1000_TAB_EMPR_ALIQENT decides whether the four-drop branch runs.
        ' When it exists, EMPREGADOR, ALIQENT, LIMENT and SHOUSE are dropped in that order through
        ' codes 1 to 4, and none of the other three is checked first, so a missing one raises an
        ' error into TrataErro. When it does not exist, all four drops are skipped.
        If fSeJaExisteTabela("ESO_S1000_TAB_EMPR_ALIQENT") Then
            iEtapa = "Removendo ESO_S1000_TAB_EMPREGADOR"
            iTemp = "DROP TABLE ESO_S1000_TAB_EMPREGADOR"
            pilhaRepeticao.Push(1)
            GoTo Executa
        Else
            GoTo Retorno4
        End If

' Reached only by popping code 1 after the EMPREGADOR drop. Once ALIQENT is dropped here, the
' check at the top fails on later runs, so the drop chain runs at most once per database after
' success.
Retorno1:
        iTemp = "DROP TABLE ESO_S1000_TAB_EMPR_ALIQENT"
        pilhaRepeticao.Push(2)
        GoTo Executa

' Reached only through code 2. LIMENT is dropped without an existence check, just like the other
' tables in this chain.
Retorno2:
        iTemp = "DROP TABLE ESO_S1000_TAB_EMPR_LIMENT"
        pilhaRepeticao.Push(3)
        GoTo Executa

' SHOUSE is dropped here so that Retorno6 finds it missing and recreates it with the layout
' defined there.
Retorno3:
        iTemp = "DROP TABLE ESO_S1000_TAB_EMPR_SHOUSE"
        pilhaRepeticao.Push(4)
        GoTo Executa

' Reached either from the drop chain through code 4 or directly when ALIQENT was absent. After the
' chain EMPREGADOR is always missing and is rebuilt. Otherwise it is created only if it did not
' exist at all.
Retorno4:
        If Not fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") Then
            iEtapa = "Criando ESO_S1000_TAB_EMPREGADOR"
            ' mTableComplemento is inserted between CREATE and TABLE. Executa searches for this
            ' exact prefix to find the table name on Access, so any change to how the statement
            ' starts must match the search string there.
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPREGADOR ("
            ' Each column name is followed directly by the text fTpDado returns, with no comma
            ' written here, and the Constraint clause follows the last column the same way. The
            ' statement therefore relies on that returned text to end each column definition. In
            ' every CREATE TABLE of this function, the third argument is True for exactly the
            ' columns later listed in the primary key.
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "nomeRazao " & fTpDado(eTpDado.tdTexto, 115, False, 0)
            iTemp = iTemp & "classTrib " & fTpDado(eTpDado.tdNumero, 5, False, 0)
            iTemp = iTemp & "natJuridica " & fTpDado(eTpDado.tdNumero, 5, False, 0)
            iTemp = iTemp & "indCooperativa " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indConstrutora " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indDesFolha " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indOptRegEletron " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "multTabRubricas " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "indEntEd " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "indEtt " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrRegEtt " & fTpDado(eTpDado.tdTexto, 30, False, 0)
            iTemp = iTemp & "ideMinLei " & fTpDado(eTpDado.tdTexto, 70, False, 0)
            iTemp = iTemp & "nrCertificado " & fTpDado(eTpDado.tdTexto, 40, False, 0)
            iTemp = iTemp & "dtEmissaoCertificado " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "dtVenctoCertificado " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "nrProtRenovacao " & fTpDado(eTpDado.tdTexto, 40, False, 0)
            iTemp = iTemp & "dtProtRenovacao " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "dtDou " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "pagDou " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nomeContato " & fTpDado(eTpDado.tdTexto, 80, False, 0)
            iTemp = iTemp & "cpfContato " & fTpDado(eTpDado.tdTexto, 15, False, 0)
            iTemp = iTemp & "foneFixoContato " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "foneCelularContato " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "emailContato " & fTpDado(eTpDado.tdTexto, 80, False, 0)
            iTemp = iTemp & "nrSiafi " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "ideEFR " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "cnpjEFR " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nmEnte " & fTpDado(eTpDado.tdTexto, 115, False, 0)
            iTemp = iTemp & "ufEnteFed " & fTpDado(eTpDado.tdTexto, 2, False, 0)
            iTemp = iTemp & "codMunic " & fTpDado(eTpDado.tdTexto, 10, False, 0)
            iTemp = iTemp & "indRPPS " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "subteto " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "vrSubteto " & fTpDado(eTpDado.tdNumDbl15_2, 0, False, 0)
            iTemp = iTemp & "indAcordoIsencaoMulta " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indSituacaoEspecial " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indSitPF " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            ' The key is the five columns passed True above. A second row with the same
            ' DataGeracao, HoraGeracao, CodEmpresa, NroFilial and Operacao is rejected by the
            ' database.
            iTemp = iTemp & "Constraint PK_ESO_S1000 "
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, Operacao)"

            ' The column list is closed inside these appends, so both branches must supply the
            ' final parenthesis. On Oracle the text ends as "...Operacao) USING INDEX TABLESPACE "
            ' then gsTSINDEX, then ") TABLESPACE " then gsTSDADOS. The key's index goes to the
            ' index tablespace and the table to the data tablespace.
            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            ' Code 5 sends Executa to Retorno5, so the IdEvento index is built only right after
            ' this table was created. When the table already existed, the Else jumps to Retorno6
            ' and no index is attempted, which avoids creating IDX_S1000 twice.
            pilhaRepeticao.Push(5)
            GoTo Executa
        Else
            GoTo Retorno6
        End If

Retorno5:
        ' This is the only step label set for the index; the CREATE INDEX that follows has no
        ' fSeJaExiste check of its own and relies on the table having just been created.
        iEtapa = "Criando Indice ID de ESO_S1000_TAB_EMPREGADOR"

        ' On databases other than Oracle the statement ends after the column list; on Oracle only
        ' the tablespace clause below is added.
        iTemp = "CREATE INDEX IDX_S1000 ON ESO_S1000_TAB_EMPREGADOR(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(6)
        GoTo Executa

Retorno6:
        ' When SHOUSE already exists, no statement runs and execution falls straight into Retorno7
        ' without a jump. SHOUSE gets no IdEvento index, so its push goes directly to code 7.
        If Not fSeJaExisteTabela("ESO_S1000_TAB_EMPR_SHOUSE") Then
            iEtapa = "Criando ESO_S1000_TAB_EMPR_SHOUSE"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPR_SHOUSE ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "NroOcorrencia " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "cnpjSoftwareHouse " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nomeRazaoSH " & fTpDado(eTpDado.tdTexto, 115, False, 0)
            iTemp = iTemp & "nomeContatoSH " & fTpDado(eTpDado.tdTexto, 80, False, 0)
            iTemp = iTemp & "telefoneSH " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "emailSH " & fTpDado(eTpDado.tdTexto, 80, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1000_SH "
            ' NroOcorrencia is the only key column beyond the shared generation, company and
            ' branch columns. Several rows may therefore share DataGeracao, HoraGeracao,
            ' CodEmpresa and NroFilial as long as NroOcorrencia differs.
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, NroOcorrencia)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            pilhaRepeticao.Push(7)
            GoTo Executa
        End If

Retorno7:
        ' S1005 is rebuilt when it lacks the contPCD column. The CREATE below includes contPCD, so
        ' once rebuilt the table passes this check on later runs. Dropping removes its rows, and
        ' the new table starts empty.
        If fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            If Not fSeJaExisteColuna("ESO_S1005_TAB_ESTABELECIMENTO", "contPCD") Then
                ' iEtapa is not assigned for this drop, so progress and error text show the label
                ' of the preceding step.
                iTemp = "DROP TABLE ESO_S1005_TAB_ESTABELECIMENTO"
                pilhaRepeticao.Push(8)
                GoTo Executa
            End If
        End If

Retorno8:
        ' Reached either after the drop through code 8 or by falling through when no drop was
        ' needed. The existence check then decides between creating the table and jumping to
        ' Retorno10.
        If Not fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            iEtapa = "Criando ESO_S1005_TAB_ESTABELECIMENTO"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1005_TAB_ESTABELECIMENTO ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "IdentEstabelecimento " & fTpDado(eTpDado.tdTexto, 15, True, 0)
            iTemp = iTemp & "idChvEstabelecimento " & fTpDado(eTpDado.tdTexto, 20, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscEstab " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrInscEstab " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "CodGPS " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "DenominacaoGPS " & fTpDado(eTpDado.tdTexto, 60, False, 0)
            iTemp = iTemp & "cnaePreponderante " & fTpDado(eTpDado.tdTexto, 10, False, 0)
            iTemp = iTemp & "aliqRat " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "fap " & fTpDado(eTpDado.tdNumDbl15_2, 0, False, 0)
            iTemp = iTemp & "aliqRatAjustada " & fTpDado(eTpDado.tdNumDbl15_2, 0, False, 0)
            iTemp = iTemp & "tpProcAdmJudRat " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrProcAdmJudRat " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspAdmJudRat " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpProcAdmJudFap " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrProcAdmJudFap " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspAdmJudFap " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpCaepf " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indSubstPatronalObra " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "regPt " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "contApr " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrProcInfoApr " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "contEntEd " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            ' The same field is laid out as ten numbered columns, suffixes 0 to 9, inside the row
            ' itself. Code that reads or writes them must use these exact names.
            iTemp = iTemp & "nrInscEntEduc0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrInscEntEduc9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "contPCD " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrProcJudPCD " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1005 "
            ' Seven-column key. Because Operacao is part of it, the same establishment identifiers
            ' can hold one row per Operacao value for the same generation date and time.
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentEstabelecimento, idChvEstabelecimento, Operacao)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            ' Code 9 leads to the IDX_S1005 step; the Else path skips the index because the
            ' existing table is assumed to have it.
            pilhaRepeticao.Push(9)
            GoTo Executa
        Else
            GoTo Retorno10
        End If

Retorno9:
        iEtapa = "Criando Indice ID de ESO_S1005_TAB_ESTABELECIMENTO"

        iTemp = "CREATE INDEX IDX_S1005 ON ESO_S1005_TAB_ESTABELECIMENTO(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(10)
        GoTo Executa

Retorno10:
        If fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            ' Here the presence of the column triggers the drop, the reverse of the S1005 test.
            ' The CREATE below has no indSegmento column, so a table rebuilt by this function is
            ' not dropped again on the next run.
            If fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "indSegmento") Then
                iTemp = "DROP TABLE ESO_S1010_TAB_RUBRICA"
                pilhaRepeticao.Push(11)
                GoTo Executa
            End If
        End If

Retorno11:
        If Not fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            iEtapa = "Criando ESO_S1010_TAB_RUBRICA"
            ' This is the widest statement in the function. It has process groups CP0 to CP7 with
            ' four columns each (32 columns), and IRRF, FGTS and SIND groups 0 to 9 with two
            ' columns each (60 columns), on top of the common header and trailer columns.
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1010_TAB_RUBRICA ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "CodRubrica " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ideTabRubr " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "descRubrica " & fTpDado(eTpDado.tdTexto, 100, False, 0)
            iTemp = iTemp & "natRubrica " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "indProvDesc " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "codIncidCP " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "codIncidIRRF " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "codIncidFGTS " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "codIncidSIND " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "repDSR " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "repDecTerceiro " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "repFerias " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "repRescisao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "observacao " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            ' Within each CP group, tpProcessoCP is text of length 1 while extDecisaoCP is
            ' numeric. This four-column pattern repeats for suffixes 0 to 7 only, two fewer groups
            ' than the IRRF, FGTS and SIND lists, which run to 9.
            iTemp = iTemp & "tpProcessoCP0 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP0 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP0 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP1 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP1 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP1 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP2 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP2 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP2 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP3 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP3 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP3 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP4 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP4 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP4 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP5 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP5 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP5 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP6 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP6 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP6 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpProcessoCP7 " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcessoCP7 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspCP7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "extDecisaoCP7 " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrProcessoIRRF0 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF1 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF2 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF3 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF4 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF5 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF6 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF7 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF8 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoIRRF9 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspIRRF9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS0 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS1 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS2 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS3 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS4 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS5 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS6 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS7 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS8 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoFGTS9 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspFGTS9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND0 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND1 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND2 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND3 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND4 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND5 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND6 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND7 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND8 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nrProcessoSIND9 " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "codSuspSIND9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1010 "
            ' The key adds CodRubrica and Operacao to the shared four columns, so each CodRubrica
            ' can appear once per Operacao value for a given generation date and time.
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodRubrica, Operacao)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            ' Code 12 leads to IDX_S1010; when the table already existed, the Else path skips to
            ' Retorno13.
            pilhaRepeticao.Push(12)
            GoTo Executa
        Else
            GoTo Retorno13
        End If

Retorno12:
        iEtapa = "Criando Indice ID de ESO_S1010_TAB_RUBRICA"

        iTemp = "CREATE INDEX IDX_S1010 ON ESO_S1010_TAB_RUBRICA(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(13)
        GoTo Executa

Retorno13:
        If fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            ' An existing S1020 table is dropped whenever fSeJaExisteColuna reports no column
            ' named codSusp0.
            If Not fSeJaExisteColuna("ESO_S1020_TAB_LOTACAO", "codSusp0") Then
                ' The CREATE below contains codSusp0, so a table rebuilt by this function is kept
                ' on the next run, and only an older layout without it is replaced.
                iTemp = "DROP TABLE ESO_S1020_TAB_LOTACAO"
                pilhaRepeticao.Push(14)
                GoTo Executa
            End If
        End If

Retorno14:
        ' Reached after the drop through code 14 or by falling through when the table was kept;
        ' only a missing table is created.
        If Not fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            iEtapa = "Criando ESO_S1020_TAB_LOTACAO"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1020_TAB_LOTACAO ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "codLotacao " & fTpDado(eTpDado.tdTexto, 30, True, 0)
            iTemp = iTemp & "idChvLotacao " & fTpDado(eTpDado.tdTexto, 17, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "tpLotacao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "tpInscEstab " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrInscEstab " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "fpas " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "codTerceiros " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "codTercsSusp " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            ' Each of the ten groups, suffixes 0 to 9, is codProcJudTerc, nrProcJud and codSusp
            ' with lengths 4, 20 and 20.
            iTemp = iTemp & "codProcJudTerc0 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp0 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc1 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp1 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc2 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp2 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc3 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp3 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc4 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp4 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc5 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp5 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc6 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp6 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc7 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp7 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc8 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp8 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codProcJudTerc9 " & fTpDado(eTpDado.tdTexto, 4, False, 0)
            iTemp = iTemp & "nrProcJud9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "codSusp9 " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscContratante " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrInscContratante " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscProprietario " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrInscProprietario " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            ' ChaveAlteracao is 150 here. It is 250 in S1000, SHOUSE, S1005 and S1010, and 100 in
            ' S1035, S1060 and S1070.
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 150, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1020 "
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codLotacao, idChvLotacao, Operacao)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            pilhaRepeticao.Push(15)
            GoTo Executa
        Else
            GoTo Retorno16
        End If

Retorno15:
        iEtapa = "Criando Indice ID de ESO_S1020_TAB_LOTACAO"

        iTemp = "CREATE INDEX IDX_S1020 ON ESO_S1020_TAB_LOTACAO(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(16)
        GoTo Executa

Retorno16:
        ' S1035 has no column check and no drop. An existing table of any layout is kept, and only
        ' a missing one is created along with its index.
        If Not fSeJaExisteTabela("ESO_S1035_CARR_PUB") Then
            iEtapa = "Criando ESO_S1035_CARR_PUB"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1035_CARR_PUB ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "codCarreira " & fTpDado(eTpDado.tdTexto, 30, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dscCarreira " & fTpDado(eTpDado.tdTexto, 100, False, 0)
            iTemp = iTemp & "leiCarr " & fTpDado(eTpDado.tdTexto, 12, False, 0)
            iTemp = iTemp & "dtLeiCarr " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "sitCarr " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            ' In this table ChaveAlteracao comes before nroRecibo, the reverse of the other
            ' tables. Code that reads columns by position must follow this order.
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 100, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1035 "
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codCarreira, Operacao)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            pilhaRepeticao.Push(17)
            GoTo Executa
        Else
            GoTo Retorno18
        End If

Retorno17:
        ' Runs only after the S1035 table was created in this run through code 17.
        iEtapa = "Criando Indice ID de ESO_S1035_CARR_PUB"

        iTemp = "CREATE INDEX IDX_S1035 ON ESO_S1035_CARR_PUB(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(18)
        GoTo Executa

Retorno18:
        If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            ' S1060 is dropped when it still has UtilizaEPC. The layout below has no such column,
            ' so a rebuilt table survives later runs.
            If fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "UtilizaEPC") Then
                iTemp = "DROP TABLE ESO_S1060_TAB_AMB_TRABALHO"
                pilhaRepeticao.Push(19)
                GoTo Executa
            End If
        End If

Retorno19:
        ' Reached after the drop through code 19 or by falling through; only a missing table is
        ' created.
        If Not fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            iEtapa = "Criando ESO_S1060_TAB_AMB_TRABALHO"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1060_TAB_AMB_TRABALHO ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "CodAmbiente " & fTpDado(eTpDado.tdTexto, 50, True, 0)
            iTemp = iTemp & "IdentAmbiente " & fTpDado(eTpDado.tdTexto, 20, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "tpInscAmbiente " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscAmbiente " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            ' Four description columns of 250 characters, suffixes 0 to 3, hold the environment
            ' description within the row.
            iTemp = iTemp & "DescrAmbiente0 " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "DescrAmbiente1 " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "DescrAmbiente2 " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "DescrAmbiente3 " & fTpDado(eTpDado.tdTexto, 250, False, 0)
            iTemp = iTemp & "localAmbiente " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            ' codFatorRisco is passed True and placed last in the key even though it sits among
            ' the non-key columns. One environment can therefore hold several rows that differ
            ' only in codFatorRisco.
            iTemp = iTemp & "codFatorRisco " & fTpDado(eTpDado.tdTexto, 20, True, 0)
            iTemp = iTemp & "CodGrupoRisco " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "CodRisco " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "DenominacaoRisco " & fTpDado(eTpDado.tdTexto, 80, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 100, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1060 "
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodAmbiente, IdentAmbiente,Operacao,codFatorRisco)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            pilhaRepeticao.Push(20)
            GoTo Executa
        Else
            GoTo Retorno21
        End If

Retorno20:
        ' Runs only after the S1060 table was created through code 20.
        iEtapa = "Criando Indice ID de ESO_S1060_TAB_AMB_TRABALHO"
        iTemp = "CREATE INDEX IDX_S1060 ON ESO_S1060_TAB_AMB_TRABALHO(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(21)
        GoTo Executa

Retorno21:
        If fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            ' S1070 is rebuilt when it lacks indMatProc. The CREATE below includes that column, so
            ' the rebuilt table passes this check later.
            If Not fSeJaExisteColuna("ESO_S1070_TAB_PROCESSO", "indMatProc") Then
                iTemp = "DROP TABLE ESO_S1070_TAB_PROCESSO"
                pilhaRepeticao.Push(22)
                GoTo Executa
            End If
        End If

Retorno22:
        ' Reached after the drop through code 22 or by falling through; only a missing table is
        ' created.
        If Not fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            iEtapa = "Criando ESO_S1070_TAB_PROCESSO"
            iTemp = "CREATE " & mTableComplemento & " TABLE ESO_S1070_TAB_PROCESSO ("
            iTemp = iTemp & "DataGeracao " & fTpDado(eTpDado.tdDtDBF, 0, True, 0)
            iTemp = iTemp & "HoraGeracao " & fTpDado(eTpDado.tdTexto, 8, True, 0)
            iTemp = iTemp & "CodEmpresa " & fTpDado(eTpDado.tdTexto, 3, True, 0)
            iTemp = iTemp & "NroFilial " & fTpDado(eTpDado.tdNumero, 0, True, 0)
            iTemp = iTemp & "IdentProcesso " & fTpDado(eTpDado.tdTexto, 51, True, 0)
            iTemp = iTemp & "idChvProcesso " & fTpDado(eTpDado.tdTexto, 20, True, 0)
            iTemp = iTemp & "Operacao " & fTpDado(eTpDado.tdTexto, 1, True, 0)
            iTemp = iTemp & "IndExportacao " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Exportado " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "Evento " & fTpDado(eTpDado.tdTexto, 6, False, 0)
            iTemp = iTemp & "versao " & fTpDado(eTpDado.tdTexto, 11, False, 0)
            iTemp = iTemp & "idEvento " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "tpAmb " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "procEmi " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "verProc " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "tpInscricao " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nrInscricao " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "dtIniValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimValidade " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "tpProcesso " & fTpDado(eTpDado.tdTexto, 1, False, 0)
            iTemp = iTemp & "nrProcesso " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "indSusp " & fTpDado(eTpDado.tdTexto, 5, False, 0)
            iTemp = iTemp & "dtDecisao " & fTpDado(eTpDado.tdDtDBF, 0, False, 0)
            iTemp = iTemp & "indDeposito " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "codSusp " & fTpDado(eTpDado.tdTexto, 20, False, 0)
            iTemp = iTemp & "indMatProc " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "ufVara " & fTpDado(eTpDado.tdTexto, 2, False, 0)
            iTemp = iTemp & "codMunicipio " & fTpDado(eTpDado.tdTexto, 10, False, 0)
            iTemp = iTemp & "idVara " & fTpDado(eTpDado.tdTexto, 10, False, 0)
            iTemp = iTemp & "indAuditoria " & fTpDado(eTpDado.tdNumero, 0, False, 0)
            iTemp = iTemp & "nroRecibo " & fTpDado(eTpDado.tdTexto, 50, False, 0)
            iTemp = iTemp & "dtIniNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "dtFimNovaValidadeAlt " & fTpDado(eTpDado.tdTexto, 7, False, 0)
            iTemp = iTemp & "ChaveAlteracao " & fTpDado(eTpDado.tdTexto, 100, False, 0)
            iTemp = iTemp & "Constraint PK_ESO_S1070 "
            iTemp = iTemp & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentProcesso, idChvProcesso, Operacao)"

            If mClasseBD = eBDClasse.Oracle Then
                iTemp = iTemp & " USING INDEX TABLESPACE " & gsTSINDEX
                iTemp = iTemp & ") TABLESPACE " & gsTSDADOS
            Else
                iTemp = iTemp & ")"
            End If
            pilhaRepeticao.Push(23)
            GoTo Executa
        Else
            ' When S1070 already exists, the run ends here without executing the remaining
            ' statements. FimAtualizacao then sets the bar straight to 100.
            GoTo FimAtualizacao
        End If

Retorno23:
        ' This is the last step. Its code 24 is the only one that sends Executa to FimAtualizacao
        ' instead of another Retorno label.
        iEtapa = "Criando Indice ID de ESO_S1070_TAB_PROCESSO"

        iTemp = "CREATE INDEX IDX_S1070 ON ESO_S1070_TAB_PROCESSO(IdEvento)"

        If mClasseBD = eBDClasse.Oracle Then
            iTemp = iTemp & " TABLESPACE " & gsTSINDEX
        End If
        pilhaRepeticao.Push(24)
        GoTo Executa

FimAtualizacao:
        ' Every completed path ends here. The bar is forced to 100 however many statements ran,
        ' for example after 12 statements it jumps from 50 to 100. The empty string signals that
        ' no error stopped the update.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack739A = ""

Sair:
        ' This is the shared exit for a completed run, missing tablespaces and a stop after an
        ' error, and CR_Termina runs once on each of them.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message carries the error number, the description, the last step label and the full
        ' SQL text. For example: "(3)-<description>", then "Processo: Criando ESO_S1035_CARR_PUB",
        ' then the CREATE text. Only the first DROP sets iEtapa; for the later ones the label is the
        ' one from the previous step.
        iMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & iEtapa & vbCrLf & iTemp

        ' Yes resumes at the statement after the one that failed. If mHdlADO.Execute failed,
        ' execution continues with the Access naming check, the progress update and the stack pop.
        ' The failed statement is skipped, the bar still advances, and the chain goes on to its
        ' next step.
        If VB6Methods.MsgBox6(iMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' No makes the error text the return value. Resume Sair, unlike GoTo, clears the pending
        ' error before leaving through Sair.
        fSvcPack739A = iMsgErro
        Resume Sair

Executa:
        ' Every step arrives here with iTemp fully built and exactly one code on pilhaRepeticao.
        ' The same text is first given to AtualizaPostgres and then executed on mHdlADO, and an
        ' error from either goes to TrataErro.
        AtualizaPostgres(iTemp)
        mHdlADO.Execute(iTemp)

        If mClasseBD = eBDClasse.Access Then
            ' Only CREATE TABLE statements contain this prefix. For DROP and CREATE INDEX, InStr
            ' returns 0 and the block is skipped. Here the statements start with the prefix, so
            ' iAuxiliar is 1, and the first "(" is the one right after the table name.
            iAuxiliar = InStr(iTemp, "CREATE " & mTableComplemento & " TABLE")
            If iAuxiliar Then
                ' For the S1035 statement, the text between the end of the prefix and this "(" is
                ' " ESO_S1035_CARR_PUB ", which Trim turns into the bare table name.
                iPosicaoInicial = InStr(iTemp, "(")
                ' The name is taken from the end of the "CREATE ... TABLE" prefix up to the first "("
                ' and trimmed.
                iNomeTabela = Trim(Mid(iTemp, iAuxiliar + Len("CREATE " & mTableComplemento & " TABLE"), iPosicaoInicial - iAuxiliar - Len("CREATE " & mTableComplemento & " TABLE")))
                ' sSetPermiteStrNula is called only for Access, and only with the name of the
                ' table this statement just created.
                sSetPermiteStrNula(iNomeTabela)
            End If
        End If

        ' This count includes statements that failed and were resumed, so the bar reflects steps
        ' attempted rather than steps that succeeded.
        iNroEtapa = iNroEtapa + 1
        ' The value passed is the number of executed statements times dProgIncremento (100 / 24),
        ' so it stays within 100. iAuxiliar is reused here to hold the return value.
        iAuxiliar = oProg.CR_SetProgresso(iEtapa, iNroEtapa * dProgIncremento)

        ' Lets the progress window repaint between statements while the long update runs on the
        ' same thread.
        VB6Methods.DoEvents6()

        ' The stack is empty only if Executa was reached without a preceding Push. Err.Raise(3)
        ' then reports that case to TrataErro as error number 3.
        If pilhaRepeticao.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop removes the code pushed by the step, leaving the stack empty again. Values 1 to 23
        ' resume at the matching Retorno label and 24 ends the run. A new step must push a number
        ' that has a Case here and add the matching label.
        Select Case pilhaRepeticao.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case 6
                GoTo Retorno6
            Case 7
                GoTo Retorno7
            Case 8
                GoTo Retorno8
            Case 9
                GoTo Retorno9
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
                GoTo FimAtualizacao
        End Select

        ' Only reached if the popped value matches no Case; every value pushed in this function
        ' jumps away before this line.
        Exit Function

    End Function

End Module
