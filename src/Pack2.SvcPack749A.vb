' Creates or rebuilds a set of ESO_ tables and their IdEvento indexes, deciding for each table
' whether to drop it first by checking whether a table or a marker column exists. Every DDL
' statement is built in sSQL and run by the shared TrataOperacao block, which is reached by GoTo
' after a resume number is pushed onto scs. That block executes the text, advances the progress
' window held in oProg, and pops the number to jump back to the matching LBL label. Errors land in
' TrataErro, where the user either continues past the failing statement or stops. The result is ""
' when the run reaches the end, and an error or tablespace message when it stops early.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module Pack2
    ' Database classes (mClasseBD).
    Private Const CLASSE_ORACLE As Short = 1
    Private Const CLASSE_ACCESS As Short = 0
    ' fTpDado type codes.
    Private Const ESQL_CHAR As Short = 10
    Private Const ESQL_DATETIME As Short = 8
    Private Const ESQL_DECIMAL As Short = 7
    Private Const ESQL_SMALLINT As Short = 3

    ''' <summary>
    ''' Takes no arguments and works on module-wide state: mClasseBD picks the SQL dialect, mHdlADO
    ''' runs the statements, mTableComplemento goes between CREATE and TABLE, and gsTSDADOS and
    ''' gsTSINDEX name the Oracle tablespaces. If every statement succeeds, a second run finds each
    ''' table in its new layout. Every drop and create condition below is then false, so no
    ''' statement runs.
    ''' </summary>
    Public Function fSvcPack749A() As String
        Dim sSQL As String
        ' scs is a return stack for the GoTo subroutine TrataOperacao. Each step pushes a number n
        ' and jumps there, and the Select at the end pops n and jumps to label LBL(n-1); for
        ' example, Push(5) returns to LBL4. Each push is popped before the next push, so the stack
        ' never holds more than one value.
        Dim scs As New Stack(Of Integer)

        ' Any runtime error from here on goes to TrataErro. This includes a failed Execute and the
        ' Err.Raise in TrataOperacao.
        On Error GoTo TrataErro

        ' iInsTab first holds the InStr position of the CREATE TABLE prefix inside TrataOperacao
        ' and is later overwritten with the return value of CR_SetProgresso. iInsTabPos holds the
        ' position of the first "(" in the same statement.
        Dim iInsTab As Short
        Dim iInsTabPos As Short

        ' sOper is the step label passed to the progress window and shown in error messages. It is
        ' set only where an operation begins, so several statements can share one label. sMens
        ' builds the error text, and sMsg holds a table name cut from a CREATE statement.
        Dim sOper As String
        Dim sMens As String
        Dim sMsg As String
        ' iNumAlterTab counts the statements handed to TrataOperacao and drives the progress
        ' value.
        Dim iNumAlterTab As Short
        ' Progress step. Each executed statement adds dProperc (100 / 24, one share per statement
        ' this update can run), so the value stays within 100.
        Dim dProperc As Double

        ' These four strings start empty and are used only as arguments to InicializaVariaveis
        ' below.
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sEstrutTab As String

        sSQL = ""
        sOper = ""
        sMens = ""
        sMsg = ""

        ' The progress window is set up once here. Later updates go through CR_SetProgresso, and
        ' the window is closed by CR_Termina on the tablespace abort and at LBL24.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 749A"
            .CR_iTituloProcesso = "Atualizando tabelas fase 2..."
        End With

        ' Example: 100 / 24 ≈ 4.1667, so the opening call below reports about 4.17 and the twelfth
        ' executed statement reports 50.
        dProperc = 100 / 24
        iNumAlterTab = 0
        oProg.CR_SetProgresso("Verificação", dProperc * 1)
        ' DoEvents6 yields to pending window events after the progress update, as VB6 DoEvents
        ' does. The same call follows every later update in TrataOperacao.
        VB6Methods.DoEvents6()

        ' On Oracle, every CREATE below names gsTSDADOS and gsTSINDEX. If either
        ' is empty, the user is asked for them before any DDL runs.
        If (mClasseBD = CLASSE_ORACLE) Then
            ' Or evaluates both comparisons, so the form is shown when either name is empty, even
            ' if the other one is already set.
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                sOper = "Solicitação Tablespaces"
                ' SPTablespace is shown with style 1, and gfTSStatus is read once the call returns
                ' to decide whether to continue.
                SPTablespace.Show(1, Nothing)
                If Not gfTSStatus Then
                    ' On refusal the function returns this message and closes the progress window
                    ' before any statement reaches the database.
                    fSvcPack749A = "Tablespaces não informadas!"
                    oProg.CR_Termina()
                    Exit Function
                End If
            End If
        End If

        ' InicializaVariaveis runs after the tablespace check and before the first existence test.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The presence of ESO_S1000_TAB_EMPR_ALIQENT decides the whole S1000 group. All four
        ' tables are dropped in sequence through LBL0 to LBL2, and since none of them exists
        ' afterwards, the create blocks below rebuild ESO_S1000_TAB_EMPREGADOR and
        ' ESO_S1000_TAB_EMPR_SHOUSE. ALIQENT and LIMENT are not recreated, so on a later run this
        ' condition is false and nothing in the group is dropped again.
        If fSeJaExisteTabela("ESO_S1000_TAB_EMPR_ALIQENT") Then
            sOper = "Removendo ESO_S1000_TAB_EMPREGADOR"
            sSQL = "DROP TABLE ESO_S1000_TAB_EMPREGADOR"
            ' Every statement follows the same pattern: set sSQL, push the resume number, and jump
            ' to TrataOperacao. Here Push(1) resumes at LBL0, the very next line.
            scs.Push(1)
            GoTo TrataOperacao
' LBL0 to LBL2 sit inside the If, so they are entered only from the dispatch, each after the
' previous drop has run.
LBL0:
            sSQL = "DROP TABLE ESO_S1000_TAB_EMPR_ALIQENT"
            scs.Push(2)
            GoTo TrataOperacao
LBL1:
            sSQL = "DROP TABLE ESO_S1000_TAB_EMPR_LIMENT"
            scs.Push(3)
            GoTo TrataOperacao
LBL2:
            sSQL = "DROP TABLE ESO_S1000_TAB_EMPR_SHOUSE"
            scs.Push(4)
            GoTo TrataOperacao
        End If
' LBL3 is where the S1000 drop sequence ends. It is also where control arrives directly when
' ESO_S1000_TAB_EMPR_ALIQENT does not exist.
LBL3:
        ' The table is created only when absent, which is always the case after the drop sequence
        ' above. An existing table is left as it is.
        If Not fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") Then
            sOper = "Criando ESO_S1000_TAB_EMPREGADOR"
            ' The prefix "CREATE " & mTableComplemento & " TABLE" must stay in exactly this form,
            ' because TrataOperacao searches for the same text on Access to find the table name.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPREGADOR ("
            ' Column definitions are concatenated with nothing between them, so the separator
            ' after each column has to come from the text fTpDado returns. In every CREATE TABLE
            ' here, the third argument is True exactly for the columns named in that table's
            ' primary key.
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            ' dtIniValidade and dtFimValidade are 7-character text columns rather than dates. The
            ' dtIniNovaValidadeAlt and dtFimNovaValidadeAlt pair further down uses the same width.
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "nomeRazao " & fTpDado(ESQL_CHAR, 115, False, 0)
            sSQL = sSQL & "classTrib " & fTpDado(ESQL_SMALLINT, 5, False, 0)
            sSQL = sSQL & "natJuridica " & fTpDado(ESQL_SMALLINT, 5, False, 0)
            sSQL = sSQL & "indCooperativa " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indConstrutora " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indDesFolha " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indOptRegEletron " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "multTabRubricas " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "indEntEd " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "indEtt " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrRegEtt " & fTpDado(ESQL_CHAR, 30, False, 0)
            sSQL = sSQL & "ideMinLei " & fTpDado(ESQL_CHAR, 70, False, 0)
            sSQL = sSQL & "nrCertificado " & fTpDado(ESQL_CHAR, 40, False, 0)
            sSQL = sSQL & "dtEmissaoCertificado " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "dtVenctoCertificado " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "nrProtRenovacao " & fTpDado(ESQL_CHAR, 40, False, 0)
            sSQL = sSQL & "dtProtRenovacao " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "dtDou " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "pagDou " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nomeContato " & fTpDado(ESQL_CHAR, 80, False, 0)
            sSQL = sSQL & "cpfContato " & fTpDado(ESQL_CHAR, 15, False, 0)
            sSQL = sSQL & "foneFixoContato " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "foneCelularContato " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "emailContato " & fTpDado(ESQL_CHAR, 80, False, 0)
            sSQL = sSQL & "nrSiafi " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "ideEFR " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "cnpjEFR " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nmEnte " & fTpDado(ESQL_CHAR, 115, False, 0)
            sSQL = sSQL & "ufEnteFed " & fTpDado(ESQL_CHAR, 2, False, 0)
            sSQL = sSQL & "codMunic " & fTpDado(ESQL_CHAR, 10, False, 0)
            sSQL = sSQL & "indRPPS " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "subteto " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            ' vrSubteto is the only decimal column in this table and passes 0 as its size, leaving
            ' the precision to fTpDado.
            sSQL = sSQL & "vrSubteto " & fTpDado(ESQL_DECIMAL, 0, False, 0)
            sSQL = sSQL & "indAcordoIsencaoMulta " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indSituacaoEspecial " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indSitPF " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 250, False, 0)
            ' The constraint clause follows the last column directly and relies on the separator
            ' in the preceding fTpDado fragment.
            sSQL = sSQL & "Constraint PK_ESO_S1000 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, Operacao)"
            ' In Oracle, USING INDEX TABLESPACE belongs inside the parentheses right after the
            ' key definition, and TABLESPACE follows the closing parenthesis. Other engines just
            ' close the column list.
            If (mClasseBD = CLASSE_ORACLE) Then
                ' Example on Oracle: the statement ends "...Operacao) USING INDEX TABLESPACE " &
                ' gsTSINDEX & ") TABLESPACE " & gsTSDADOS. The first ")" closes the key list, and
                ' the one before TABLESPACE closes the column list.
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Push(5) brings control back to LBL4. The index is created there only because the
            ' table was just created inside this same If.
            scs.Push(5)
            GoTo TrataOperacao
LBL4:
            ' The index step sets its own sOper, so the progress window and any error message name
            ' the index rather than the table.
            sOper = "Criando Indice ID de ESO_S1000_TAB_EMPREGADOR"
            ' Every table created here that has an idEvento column gets an index on it. On Oracle
            ' the index goes into gsTSINDEX; other engines run the bare statement.
            sSQL = "CREATE INDEX IDX_S1000 ON ESO_S1000_TAB_EMPREGADOR(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(6)
            GoTo TrataOperacao
        End If
LBL5:
        ' The key repeats the first four key columns of ESO_S1000_TAB_EMPREGADOR and adds
        ' NroOcorrencia, so several rows can share those four values. The table has no idEvento
        ' column, so no index step follows.
        If Not fSeJaExisteTabela("ESO_S1000_TAB_EMPR_SHOUSE") Then
            sOper = "Criando ESO_S1000_TAB_EMPR_SHOUSE"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPR_SHOUSE ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "NroOcorrencia " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "cnpjSoftwareHouse " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nomeRazaoSH " & fTpDado(ESQL_CHAR, 115, False, 0)
            sSQL = sSQL & "nomeContatoSH " & fTpDado(ESQL_CHAR, 80, False, 0)
            sSQL = sSQL & "telefoneSH " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "emailSH " & fTpDado(ESQL_CHAR, 80, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1000_SH "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, NroOcorrencia)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Push(7) resumes at LBL6, going straight to the next table's check.
            scs.Push(7)
            GoTo TrataOperacao
        End If
LBL6:
        ' ESO_S1005_TAB_ESTABELECIMENTO is dropped when contPCD is missing. The layout below
        ' includes contPCD, so once the table is rebuilt the check passes and the table keeps its
        ' rows on later runs.
        If fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            If Not fSeJaExisteColuna("ESO_S1005_TAB_ESTABELECIMENTO", "contPCD") Then
                sSQL = "DROP TABLE ESO_S1005_TAB_ESTABELECIMENTO"
                scs.Push(8)
                GoTo TrataOperacao
            End If
        End If
LBL7:
        ' The table is absent here either because it never existed or because the drop above just
        ' ran.
        If Not fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            sOper = "Criando ESO_S1005_TAB_ESTABELECIMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1005_TAB_ESTABELECIMENTO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "IdentEstabelecimento " & fTpDado(ESQL_CHAR, 15, True, 0)
            sSQL = sSQL & "idChvEstabelecimento " & fTpDado(ESQL_CHAR, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscEstab " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrInscEstab " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "DenominacaoGPS " & fTpDado(ESQL_CHAR, 60, False, 0)
            sSQL = sSQL & "cnaePreponderante " & fTpDado(ESQL_CHAR, 10, False, 0)
            sSQL = sSQL & "aliqRat " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "fap " & fTpDado(ESQL_DECIMAL, 0, False, 0)
            sSQL = sSQL & "aliqRatAjustada " & fTpDado(ESQL_DECIMAL, 0, False, 0)
            sSQL = sSQL & "tpProcAdmJudRat " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrProcAdmJudRat " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspAdmJudRat " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpProcAdmJudFap " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrProcAdmJudFap " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspAdmJudFap " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpCaepf " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indSubstPatronalObra " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "regPt " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "contApr " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrProcInfoApr " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "contEntEd " & fTpDado(ESQL_CHAR, 1, False, 0)
            ' The ten nrInscEntEduc columns, numbered 0 to 9, give each row a fixed number of
            ' slots for repeated entries.
            sSQL = sSQL & "nrInscEntEduc0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrInscEntEduc9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "contPCD " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrProcJudPCD " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1005 "
            ' The key has seven columns. Operacao is part of it, so rows that differ only in
            ' Operacao can coexist.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentEstabelecimento, idChvEstabelecimento, Operacao)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(9)
            GoTo TrataOperacao
LBL8:
            ' As with IDX_S1000, this runs only right after the table was created in this block,
            ' so a table that kept its layout is never given a second IDX_S1005.
            sOper = "Criando Indice ID de ESO_S1005_TAB_ESTABELECIMENTO"
            sSQL = "CREATE INDEX IDX_S1005 ON ESO_S1005_TAB_ESTABELECIMENTO(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(10)
            GoTo TrataOperacao
        End If
LBL9:
        ' The test here is the reverse of the S1005 one: ESO_S1010_TAB_RUBRICA is dropped when
        ' indSegmento exists. The layout below has no indSegmento column, so the rebuilt table is
        ' not dropped again.
        If fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            If fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "indSegmento") Then
                sSQL = "DROP TABLE ESO_S1010_TAB_RUBRICA"
                scs.Push(11)
                GoTo TrataOperacao
            End If
        End If
LBL10:
        If Not fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            sOper = "Criando ESO_S1010_TAB_RUBRICA"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1010_TAB_RUBRICA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            ' CodRubrica is a smallint key column, so every code stored in it must fit that type.
            sSQL = sSQL & "CodRubrica " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ideTabRubr " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "descRubrica " & fTpDado(ESQL_CHAR, 100, False, 0)
            sSQL = sSQL & "natRubrica " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "indProvDesc " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "codIncidCP " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "codIncidIRRF " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "codIncidFGTS " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "codIncidSIND " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "repDSR " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "repDecTerceiro " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "repFerias " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "repRescisao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "observacao " & fTpDado(ESQL_CHAR, 250, False, 0)
            ' Repeated groups are flattened into numbered columns. There are eight CP groups (0 to
            ' 7) of four columns each, then ten groups (0 to 9) of two columns each for IRRF, FGTS
            ' and SIND: 32 + 60 = 92 columns in all.
            sSQL = sSQL & "tpProcessoCP0 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP0 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP0 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP1 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP1 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP1 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP2 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP2 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP2 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP3 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP3 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP3 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP4 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP4 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP4 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP5 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP5 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP5 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP6 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP6 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP6 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpProcessoCP7 " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP7 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspCP7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "extDecisaoCP7 " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrProcessoIRRF0 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF1 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF2 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF3 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF4 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF5 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF6 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF7 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF8 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoIRRF9 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspIRRF9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS0 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS1 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS2 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS3 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS4 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS5 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS6 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS7 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS8 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoFGTS9 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspFGTS9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND0 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND1 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND2 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND3 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND4 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND5 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND6 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND7 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND8 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nrProcessoSIND9 " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "codSuspSIND9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1010 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodRubrica, Operacao)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(12)
            GoTo TrataOperacao
LBL11:
            ' The IDX_S1010 step is reached only through the dispatch after the CREATE above, with
            ' its own sOper label.
            sOper = "Criando Indice ID de ESO_S1010_TAB_RUBRICA"
            sSQL = "CREATE INDEX IDX_S1010 ON ESO_S1010_TAB_RUBRICA(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(13)
            GoTo TrataOperacao
        End If
LBL12:
        ' Dropped when the table lacks codSusp0. The layout created below carries codSusp0
        ' through codSusp9, so a table already in that layout keeps its rows.
        If fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            If Not fSeJaExisteColuna("ESO_S1020_TAB_LOTACAO", "codSusp0") Then
                sSQL = "DROP TABLE ESO_S1020_TAB_LOTACAO"
                scs.Push(14)
                GoTo TrataOperacao
            End If
        End If
LBL13:
        ' The table is absent here either because it never existed or because the codSusp0 test
        ' above dropped it.
        If Not fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            sOper = "Criando ESO_S1020_TAB_LOTACAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1020_TAB_LOTACAO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "codLotacao " & fTpDado(ESQL_CHAR, 30, True, 0)
            sSQL = sSQL & "idChvLotacao " & fTpDado(ESQL_CHAR, 17, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "tpLotacao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "tpInscEstab " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrInscEstab " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "fpas " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "codTerceiros " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "codTercsSusp " & fTpDado(ESQL_CHAR, 4, False, 0)
            ' There are ten groups, numbered 0 to 9, each made of codProcJudTerc, nrProcJud and
            ' codSusp: 30 columns in all.
            sSQL = sSQL & "codProcJudTerc0 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp0 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc1 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp1 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc2 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp2 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc3 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp3 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc4 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp4 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc5 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp5 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc6 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp6 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc7 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp7 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc8 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp8 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codProcJudTerc9 " & fTpDado(ESQL_CHAR, 4, False, 0)
            sSQL = sSQL & "nrProcJud9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "codSusp9 " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscContratante " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrInscContratante " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscProprietario " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrInscProprietario " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            ' ChaveAlteracao is 150 characters in this table. The S1035, S1060 and S1070 tables
            ' use 100, and the S1000, SHOUSE, S1005 and S1010 tables use 250.
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 150, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1020 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codLotacao, idChvLotacao, Operacao)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(15)
            GoTo TrataOperacao
LBL14:
            ' IDX_S1020 follows the same rule: it is created only right after the table, and
            ' Push(16) then moves on to the S1035 check.
            sOper = "Criando Indice ID de ESO_S1020_TAB_LOTACAO"
            sSQL = "CREATE INDEX IDX_S1020 ON ESO_S1020_TAB_LOTACAO(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(16)
            GoTo TrataOperacao
        End If
LBL15:
        ' ESO_S1035_CARR_PUB has no column test. If it exists in any layout it is left untouched;
        ' only a missing table is created.
        If Not fSeJaExisteTabela("ESO_S1035_CARR_PUB") Then
            sOper = "Criando ESO_S1035_CARR_PUB"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1035_CARR_PUB ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "codCarreira " & fTpDado(ESQL_CHAR, 30, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dscCarreira " & fTpDado(ESQL_CHAR, 100, False, 0)
            sSQL = sSQL & "leiCarr " & fTpDado(ESQL_CHAR, 12, False, 0)
            sSQL = sSQL & "dtLeiCarr " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "sitCarr " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 100, False, 0)
            ' nroRecibo comes after ChaveAlteracao here, unlike in the other tables. Column order
            ' does not change the key or the index.
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1035 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codCarreira, Operacao)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(17)
            GoTo TrataOperacao
LBL16:
            ' IDX_S1035 is created only in the run that creates the table, then Push(18) continues
            ' to the S1060 check.
            sOper = "Criando Indice ID de ESO_S1035_CARR_PUB"
            sSQL = "CREATE INDEX IDX_S1035 ON ESO_S1035_CARR_PUB(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(18)
            GoTo TrataOperacao
        End If
LBL17:
        ' ESO_S1060_TAB_AMB_TRABALHO is dropped when UtilizaEPC is present. The layout below does
        ' not contain that column, so the rebuilt table passes this test on later runs.
        If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            If fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "UtilizaEPC") Then
                sSQL = "DROP TABLE ESO_S1060_TAB_AMB_TRABALHO"
                scs.Push(19)
                GoTo TrataOperacao
            End If
        End If
LBL18:

        If Not fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            sOper = "Criando ESO_S1060_TAB_AMB_TRABALHO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1060_TAB_AMB_TRABALHO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "CodAmbiente " & fTpDado(ESQL_CHAR, 50, True, 0)
            sSQL = sSQL & "IdentAmbiente " & fTpDado(ESQL_CHAR, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "tpInscAmbiente " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscAmbiente " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "DescrAmbiente0 " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "DescrAmbiente1 " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "DescrAmbiente2 " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "DescrAmbiente3 " & fTpDado(ESQL_CHAR, 250, False, 0)
            sSQL = sSQL & "localAmbiente " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            ' codFatorRisco is declared with True like the other key columns, because it is the
            ' last entry in the primary key below, even though it sits among non-key columns.
            sSQL = sSQL & "codFatorRisco " & fTpDado(ESQL_CHAR, 20, True, 0)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "CodRisco " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "DenominacaoRisco " & fTpDado(ESQL_CHAR, 80, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1060 "
            ' With eight key columns, one environment can hold one row per codFatorRisco for the
            ' same generation date, time and operation.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodAmbiente, IdentAmbiente,Operacao,codFatorRisco)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(20)
            GoTo TrataOperacao
LBL19:
            ' IDX_S1060 is created only in the run that creates the table, then Push(21) continues
            ' to the S1070 check.
            sOper = "Criando Indice ID de ESO_S1060_TAB_AMB_TRABALHO"
            sSQL = "CREATE INDEX IDX_S1060 ON ESO_S1060_TAB_AMB_TRABALHO(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(21)
            GoTo TrataOperacao
        End If
LBL20:

        ' ESO_S1070_TAB_PROCESSO is dropped when indMatProc is missing. The layout below includes
        ' indMatProc, so later runs keep the rebuilt table.
        If fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            If Not fSeJaExisteColuna("ESO_S1070_TAB_PROCESSO", "indMatProc") Then
                sSQL = "DROP TABLE ESO_S1070_TAB_PROCESSO"
                scs.Push(22)
                GoTo TrataOperacao
            End If
        End If
LBL21:
        If Not fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            sOper = "Criando ESO_S1070_TAB_PROCESSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1070_TAB_PROCESSO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(ESQL_DATETIME, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(ESQL_CHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(ESQL_CHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(ESQL_SMALLINT, 0, True, 0)
            sSQL = sSQL & "IdentProcesso " & fTpDado(ESQL_CHAR, 51, True, 0)
            sSQL = sSQL & "idChvProcesso " & fTpDado(ESQL_CHAR, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(ESQL_CHAR, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(ESQL_CHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(ESQL_CHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "tpProcesso " & fTpDado(ESQL_CHAR, 1, False, 0)
            sSQL = sSQL & "nrProcesso " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "indSusp " & fTpDado(ESQL_CHAR, 5, False, 0)
            sSQL = sSQL & "dtDecisao " & fTpDado(ESQL_DATETIME, 0, False, 0)
            sSQL = sSQL & "indDeposito " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "codSusp " & fTpDado(ESQL_CHAR, 20, False, 0)
            sSQL = sSQL & "indMatProc " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "ufVara " & fTpDado(ESQL_CHAR, 2, False, 0)
            sSQL = sSQL & "codMunicipio " & fTpDado(ESQL_CHAR, 10, False, 0)
            sSQL = sSQL & "idVara " & fTpDado(ESQL_CHAR, 10, False, 0)
            sSQL = sSQL & "indAuditoria " & fTpDado(ESQL_SMALLINT, 0, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(ESQL_CHAR, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(ESQL_CHAR, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(ESQL_CHAR, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1070 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentProcesso, idChvProcesso, Operacao)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            scs.Push(23)
            GoTo TrataOperacao
LBL22:
            ' IDX_S1070 is the last statement. Its Push(24) leads to LBL23 and the final progress
            ' call.
            sOper = "Criando Indice ID de ESO_S1070_TAB_PROCESSO"
            sSQL = "CREATE INDEX IDX_S1070 ON ESO_S1070_TAB_PROCESSO(IdEvento)"
            If (mClasseBD = CLASSE_ORACLE) Then
                sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            End If
            scs.Push(24)
            GoTo TrataOperacao
        End If
LBL23:
        ' Every run that did not stop reaches this point after the last check. Progress is forced
        ' to 100 because steps skipped for existing tables never add their share. For example, if
        ' only the S1035 table and its index are created, iNumAlterTab is 2 and the bar reads
        ' about 8.33 before it jumps to 100.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result tells the caller the run reached the end, including runs where the user
        ' chose to continue past errors.
        fSvcPack749A = ""
' LBL24 is the shared exit. Both the normal path and a refusal in TrataErro close the progress
' window here.
LBL24:
        oProg.CR_Termina()
        Exit Function

' The message carries the error number, the description, the last operation label and the failing
' SQL. Only the first DROP step sets sOper, so for a later drop it still shows the previous label.
TrataErro:
        ' Example: a failed CREATE on ESO_S1035_CARR_PUB gives "(number)-description", then
        ' "Processo: Criando ESO_S1035_CARR_PUB", then the full statement, each on its own line.
        sMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                "Processo: " & sOper & vbCrLf & _
                sSQL
        ' The question is appended only for display. If the user declines, sMens without the
        ' question becomes the return value.
        If VB6Methods.MsgBox6(sMens & "!Continua atualização?", _
                  vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues at the statement after the one that raised the error. For a
            ' failed Execute inside TrataOperacao that is the Access check, so the step is still
            ' counted, the resume number is popped, and the run moves on to the next step.
            Resume Next
        End If
        ' Declining returns the error text and leaves through LBL24, so the progress window is
        ' still closed. Resume also clears the active error before that exit.
        fSvcPack749A = sMens
        Resume LBL24

' TrataOperacao is a subroutine shared by all 24 steps: it runs sSQL, updates progress and returns
' through the number on scs. It must be entered only by GoTo right after a Push.
TrataOperacao:
        ' AtualizaPostgres receives each statement before mHdlADO executes it.
        AtualizaPostgres(sSQL)
        ' Execute runs the statement on the open connection. If it fails, control goes to
        ' TrataErro before the counter below moves.
        mHdlADO.Execute(sSQL)
        ' The table name is extracted only on Access, and only from CREATE TABLE statements.
        If (mClasseBD = CLASSE_ACCESS) Then
            ' InStr returns 0 when the prefix is absent, which is the case for DROP TABLE and
            ' CREATE INDEX statements, so the If below skips them.
            iInsTab = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iInsTab Then
                ' In every CREATE TABLE statement built above, the first "(" is the one that opens
                ' the column list, right after the table name.
                iInsTabPos = InStr(sSQL, "(")
                ' The cut starts right after "CREATE " & mTableComplemento & " TABLE" and ends
                ' before the first "(".
                sMsg = Trim(Mid(sSQL, iInsTab + Len("CREATE " & mTableComplemento & " TABLE"), iInsTabPos - iInsTab - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Example: for "CREATE " & mTableComplemento & " TABLE ESO_S1035_CARR_PUB (", the
                ' Mid call yields " ESO_S1035_CARR_PUB ". Trim reduces it to the bare name, and
                ' sSetPermiteStrNula is called with it right after the table has been created.
                Call sSetPermiteStrNula(sMsg)
            End If
        End If
        ' Progress grows by one share per executed statement; for example, the third statement
        ' reports 3 × 100 / 24 = 12.5. The progress call's return value goes into iInsTab,
        ' replacing the InStr position from above.
        iNumAlterTab = iNumAlterTab + 1
        iInsTab = oProg.CR_SetProgresso(sOper, iNumAlterTab * dProperc)
        VB6Methods.DoEvents6()
        ' An empty stack means TrataOperacao was entered without a Push. Error 3 is raised so
        ' control goes to TrataErro instead of reaching Pop on an empty stack.
        If scs.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each case maps n to LBL(n-1). Cases 1 to 3 continue the S1000 drops, and case 24 leads
        ' to LBL23 and the final progress call.
        Select Case scs.Pop
            Case 1
                GoTo LBL0
            Case 2
                GoTo LBL1
            Case 3
                GoTo LBL2
            Case 4
                GoTo LBL3
            Case 5
                GoTo LBL4
            Case 6
                GoTo LBL5
            Case 7
                GoTo LBL6
            Case 8
                GoTo LBL7
            Case 9
                GoTo LBL8
            Case 10
                GoTo LBL9
            Case 11
                GoTo LBL10
            Case 12
                GoTo LBL11
            Case 13
                GoTo LBL12
            Case 14
                GoTo LBL13
            Case 15
                GoTo LBL14
            Case 16
                GoTo LBL15
            Case 17
                GoTo LBL16
            Case 18
                GoTo LBL17
            Case 19
                GoTo LBL18
            Case 20
                GoTo LBL19
            Case 21
                GoTo LBL20
            Case 22
                GoTo LBL21
            Case 23
                GoTo LBL22
            Case 24
                GoTo LBL23
        End Select
        ' This line is reached only if the popped number is outside 1 to 24. The function then
        ' returns without calling CR_Termina.
        Exit Function
    End Function
End Module
