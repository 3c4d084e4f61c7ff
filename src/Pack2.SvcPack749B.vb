Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Brings the eSocial tables up to the current layout. Each step checks the catalog, builds one
    ''' statement in vSQLCmd, pushes the number of the step to resume at, and jumps to S749B_400.
    ''' S749B_400 runs the statement and jumps back through its Select Case, so it acts as a
    ''' subroutine call inside one function. Returns an empty string when every step ran, or when
    ''' the user chose to continue past each error. Returns the error text when the user stopped,
    ''' and a fixed message when Oracle tablespaces were not supplied.
    ''' </summary>
    Public Function fSvcPack749B() As String
        'Inclusão do S2299 - 15/08/2019
        'Inclusão do S1200 - 22/08/2019
        Dim StackItem As New Stack(Of Integer)
        ' From here on, every run-time error goes to TrataErro and can be skipped by the user.
        ' That covers errors in the catalog checks as well as in the statements.
        On Error GoTo TrataErro
        ' Holds the one statement in flight. Every step starts it afresh with a plain assignment
        ' rather than appending, so no text from the previous statement carries over. S749B_400
        ' executes it and TrataErro prints it under the error text.
        Dim vSQLCmd As String = ""
        ' Takes the InStr result in S749B_400 and is also overwritten by the return of
        ' CR_SetProgresso; the next pass recomputes it before reading it.
        Dim vPos As Int16
        ' Starts empty. On a database other than Oracle, an error in the very first catalog check
        ' therefore shows "Processo: " with nothing after it, because no step has set a text yet.
        Dim vTabela As String = ""
        ' Filled only inside S749B_400, and only for mClasseBD 0. It takes the table name cut out
        ' of a CREATE TABLE statement and is handed on to sSetPermiteStrNula.
        Dim vNomeTabela As String = ""
        ' Position of the first '(' in vSQLCmd. In every CREATE TABLE built here, that parenthesis
        ' opens the column list right after the table name, so the name ends just before it.
        Dim vPosTabCpo As Int16
        ' vPercAtual is the progress added per executed statement, and vQtdProc counts the
        ' statements run so far.
        Dim vPercAtual As Double, vQtdProc As Int16
        Dim vAlt As String = ""
        ' vInc and vAP go between the table name and the first column of the FICHAFINANC_HEADER
        ' ALTER, and vFP goes after the last column. All three get their text from
        ' InicializaVariaveis and are used nowhere else in this function.
        Dim vInc As String = ""
        Dim vAP As String = ""
        Dim vFP As String = ""
        ' Error text shown in the prompt and, when the user stops, returned to the caller.
        Dim vError As String = ""

        ' Configures the shared progress object before anything uses it. The later CR_SetProgresso
        ' calls and the closing CR_Termina all act on this same oProg.
        With oProg
            ' With CR_iPermiteInterromper False, the only early exits in this function are the
            ' tablespace refusal and the No answer in TrataErro.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 749B"
            .CR_iTituloProcesso = "Atualizando tabelas fase 2..."
        End With
        ' Each executed statement adds vPercAtual (100 / 102, one share per step) to the progress
        ' value, so it stays within 100.
        vPercAtual = 100 / 102
        ' Counting starts at zero. No run can execute more than 99 statements: push numbers 1 to
        ' 102 each occur at most once, because every Select Case target lies further down, and the
        ' pairs 19/20, 31/32 and 42/43 exclude each other. The bar therefore peaks at CShort(99 *
        ' 100 / 102) = 97 until S749B_102 sets 100.
        vQtdProc = 0
        ' Starts the bar at one share (vPercAtual * 1) before any statement runs.
        oProg.CR_SetProgresso("Verificação", CShort(vPercAtual * 1))
        ' Pumps pending window messages so the progress window repaints before the first catalog
        ' query, which can take a while.
        VB6Methods.DoEvents6()

        ' Oracle (mClasseBD = 1) needs a data and an index tablespace for every CREATE below. The
        ' dialog is shown once, here, when either one is still empty, so no statement is built
        ' with a missing tablespace name.
        If mClasseBD = 1 And (gsTSDados = "" Or gsTSIndex = "") Then
            ' vTabela is the step text shown in the progress window and in any error message.
            vTabela = "Solicitação Tablespaces"
            ' Modal: execution waits here until the tablespace dialog closes, and gfTSStatus is
            ' read right after it.
            SPTablespace.Show(1, Nothing)

            ' A false status ends the run before InicializaVariaveis and before any catalog check,
            ' so the database is not even queried.
            If Not gfTSStatus Then
                ' Leaves before any statement has run, so the schema is untouched. The caller gets
                ' this text instead of an empty string.
                oProg.CR_Termina()
                ' CR_Termina has already been called just above. This Return leaves without
                ' passing through SaidaFnc, so the progress window is closed only once.
                Return "Tablespaces não informadas!"
            End If
        End If
        ' Must run before the ALTER below, which splices vInc, vAP and vFP into its
        ' text.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        'S1200
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESDtEfAcConv") Then
            ' fihESDtEfAcConv stands in for all five columns. They are added in one ALTER, so if
            ' it exists the others are taken to exist too and the whole step is skipped.
            vTabela = "Alterando FICHAFINANC_HEADER"
            ' The ALTER is built only when its marker column is missing. vInc and vAP come
            ' straight after the table name, and the five column clauses follow with nothing in
            ' between.
            vSQLCmd = "ALTER TABLE FICHAFINANC_HEADER" & vInc & vAP
            ' The last fTpDado argument is 3 for every column but the last, which gets 4. Keep
            ' that pattern when adding a column to this ALTER.
            vSQLCmd = vSQLCmd & "fihESDtEfAcConv " & fTpDado(8, 0, False, 3)
            ' fihESDscAcConv is built with (10, 255), the same arguments the REC_PA tables use for
            ' dsc.
            vSQLCmd = vSQLCmd & "fihESDscAcConv " & fTpDado(10, 255, False, 3)
            ' fihESDtLei uses (8, 0), the same arguments as DtLei in ESO_S1202_RMRPPS_REC_PA.
            vSQLCmd = vSQLCmd & "fihESDtLei " & fTpDado(8, 0, False, 3)
            ' fihESNrLei uses (10, 30), matching NrLei in ESO_S1202_RMRPPS_REC_PA.
            vSQLCmd = vSQLCmd & "fihESNrLei " & fTpDado(10, 30, False, 3)
            ' This is the last column, so it gets 4 as the final argument; vFP follows right after
            ' it.
            vSQLCmd = vSQLCmd & "fihESDtEfLei " & fTpDado(8, 0, False, 4)
            ' vFP is appended after the last column, completing the ALTER text.
            vSQLCmd = vSQLCmd & vFP

            ' Push 1 resumes at S749B_1. Only S749B_400 executes vSQLCmd, so a step that builds a
            ' statement without this jump never runs it.
            StackItem.Push(1)
            ' When the marker column already exists, the If is skipped and control falls straight
            ' into S749B_1, exactly where push 1 would have returned.
            GoTo S749B_400

        End If
' Reached in two ways: by fall-through when FICHAFINANC_HEADER already had its columns, or through
' push 1 after the ALTER ran.
S749B_1:
        ' An ESO_S1200_REMUN that still has the column versao is in the old layout and is dropped
        ' with all its rows. The CREATE below has no versao column, so a table recreated here is
        ' never dropped again.
        If fSeJaExisteTabela("ESO_S1200_REMUN") Then
            ' The column check is nested inside the table check, so the catalog is never asked
            ' about the columns of a table that is absent.
            If fSeJaExisteColuna("ESO_S1200_REMUN", "versao") Then
                ' This DROP sets no vTabela. The progress window and any error prompt show
                ' whatever was set last: "Alterando FICHAFINANC_HEADER" if the ALTER ran,
                ' "Solicitação Tablespaces" if only the Oracle prompt ran, or an empty string
                ' otherwise.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN"
                ' Push 2 resumes at S749B_2. There the table is now missing, so it is recreated in
                ' the current layout.
                StackItem.Push(2)
                GoTo S749B_400
            End If
        End If

S749B_2:
        ' Reached with the table missing either from the start or after the drop above.
        If Not fSeJaExisteTabela("ESO_S1200_REMUN") Then
            ' This text is shown in the progress window while the CREATE runs, and it is printed
            ' in the error prompt if the CREATE fails.
            vTabela = "Criando ESO_S1200_REMUN"
            ' The '(' at the end of this opening text is the first parenthesis in the statement.
            ' S749B_400 cuts the table name off at the first '(', so no text containing a
            ' parenthesis may come before it.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN ("
            ' No comma is written between columns anywhere in this code, so the text fTpDado
            ' returns has to end with the separator that lets the next column, or the Constraint
            ' clause, follow. The third argument is True for every column named in the primary key
            ' below.
            vSQLCmd = vSQLCmd & "DataGeracao  " & fTpDado(8, 0, True, 0)
            ' DataGeracao (8, 0), HoraGeracao (10, 8), CodEmpresa (10, 3), Competencia (4, 0) and
            ' cpfTrab (10, 20) are built with the same arguments in every S1200 table below. A
            ' child row can therefore hold its header's key values unchanged.
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            ' NroFilial is passed False and stays out of this key. In the S1250 to S1280 tables it
            ' is passed True and is keyed.
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            ' cpfTrab closes the header key. Each S1200 child table repeats it right after
            ' Competencia and then adds its own key columns.
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            ' CodPessoa is optional in the header. ESO_S1200_REMUN_REC and the items, operator,
            ' dependants and PA tables pass it True and key on it.
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            ' This is the column that the IDX_S1200 index at S749B_3 covers. That statement spells
            ' it IdEvento, and unquoted SQL names are not case sensitive.
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "indMV " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "infComplNmTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "infComplDtNascto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "infComplCodCBO " & fTpDado(10, 10, False, 0)
            vSQLCmd = vSQLCmd & "infComplNatAtividade " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "infComplQtdDiasTrab " & fTpDado(3, 0, False, 0)
            ' Every column in every CREATE here passes 0 as the fourth argument, including the
            ' last one, because the Constraint clause follows directly. Only the
            ' FICHAFINANC_HEADER ALTER uses 3 and 4.
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            ' The key allows one header row per generation date and time, company, period and
            ' cpfTrab.
            vSQLCmd = vSQLCmd & "Constraint PK_S1200REM "
            ' These five key columns are exactly the ones passed True above. NroFilial, CodPessoa
            ' and the rest stay outside the key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"
            ' On Oracle, the key's index goes to the index tablespace and the table to the data
            ' tablespace. Both branches must close the column list with ')'.
            If mClasseBD = 1 Then
                ' On Oracle, USING INDEX TABLESPACE is attached to the primary key constraint. It
                ' goes inside the column list, before the closing parenthesis is written.
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                ' The ')' ends the column list, and the TABLESPACE clause after it places the
                ' table itself. Both tablespace names were required to be non-empty at the start
                ' on Oracle.
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                ' Other databases get only the closing parenthesis, with no storage clause. The
                ' statement is then complete.
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 3 leads to the IdEvento index, which is built only right after this CREATE.
            StackItem.Push(3)
            GoTo S749B_400
        Else
            ' An existing table skips S749B_3, so its IdEvento index is never checked or rebuilt
            ' here.
            GoTo S749B_4
        End If

S749B_3:
        ' The IdEvento index step sets its own text. The (CodEmpresa, dtPgto) index steps further
        ' down do not set one.
        vTabela = "Criando Indice ID de ESO_S1200_REMUN"
        ' Has no existence check of its own. It relies on arriving only right after the CREATE
        ' above; a dropped table takes its indexes with it.
        vSQLCmd = "CREATE INDEX IDX_S1200 ON ESO_S1200_REMUN(IdEvento)"
        ' The index needs no parenthesis to close, so on Oracle the tablespace clause is simply
        ' appended at the end.
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 4 moves on to the checks for ESO_S1200_REMUN_OUTR_REM_MV at S749B_4.
        StackItem.Push(4)
        GoTo S749B_400

S749B_4:
        'ESO_S1200_REMUN_OUTR_REM_MV
        If fSeJaExisteTabela("ESO_S1200_REMUN_OUTR_REM_MV") Then
            ' A table without CodCateg is in an older layout and is dropped with its rows. The
            ' CREATE below includes CodCateg, so after one successful run this check no longer
            ' fires.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_OUTR_REM_MV", "CodCateg") Then
                ' A table without CodCateg is dropped with its rows rather than altered. CodCateg
                ' is the last column of the CREATE at S749B_5, so the rebuilt table passes this
                ' check on the next run.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_OUTR_REM_MV"
                ' Push 5 resumes at S749B_5. The table is now missing, so it is created.
                StackItem.Push(5)
                GoTo S749B_400
            End If
        End If

S749B_5:
        ' Runs whether or not the drop above happened. A table that passed the column check is
        ' left as it is, and nothing runs for it.
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_OUTR_REM_MV") Then
            vTabela = "Criando ESO_S1200_REMUN_OUTR_REM_MV"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_OUTR_REM_MV ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            ' OutrRemTpInsc and OutrRemNrInsc are both passed True and extend the header's five
            ' key columns. The header's columns come first, with the header's arguments.
            vSQLCmd = vSQLCmd & "OutrRemTpInsc " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemNrInsc " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemVlrRemunOE " & fTpDado(7, 0, False, 0)
            ' CodCateg uses (10, 3), the same arguments as codCateg in the REC tables below.
            vSQLCmd = vSQLCmd & "CodCateg " & fTpDado(10, 3, False, 0)
            ' Like the index names, every primary key constraint in this function gets its own
            ' name, made from the event number and a table suffix.
            vSQLCmd = vSQLCmd & "Constraint PK_S1200MV "
            ' Several rows per header key are allowed, as long as the pair OutrRemTpInsc and
            ' OutrRemNrInsc differs.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, OutrRemTpInsc, OutrRemNrInsc)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 6 goes on to the PROC_JUDICIAL checks at S749B_6.
            StackItem.Push(6)
            GoTo S749B_400
        End If
S749B_6:
        'ESO_S1200_REMUN_PROC_JUDICIAL
        If fSeJaExisteTabela("ESO_S1200_REMUN_PROC_JUDICIAL") Then
            ' ProcJudCodSusp marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_PROC_JUDICIAL", "ProcJudCodSusp") Then
                ' An older PROC_JUDICIAL table without ProcJudCodSusp is dropped with its rows. It
                ' is rebuilt at S749B_7.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_PROC_JUDICIAL"
                ' Push 7 resumes at S749B_7, where the table is now missing.
                StackItem.Push(7)
                GoTo S749B_400
            End If
        End If

S749B_7:
        ' Also reached by fall-through when the table was absent from the start or already had
        ' ProcJudCodSusp.
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_PROC_JUDICIAL") Then
            vTabela = "Criando ESO_S1200_REMUN_PROC_JUDICIAL"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_PROC_JUDICIAL ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudTpTrib " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0)
            ' ProcJudCodSusp is the only column outside the key. It is also the marker the check
            ' at S749B_6 looks for.
            vSQLCmd = vSQLCmd & "ProcJudCodSusp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200PROCJUD "
            ' One row per tax type and process number under each header key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ProcJudTpTrib, ProcJudNrProcJud)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 8 leads to S749B_8, where the two-table check for the REC tables begins.
            StackItem.Push(8)
            GoTo S749B_400
        End If

S749B_8:
        ' Unlike the tables above, a failed check here leads to two drops in a row. Push 9 returns
        ' to another drop at S749B_9 rather than to a CREATE.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") Then
            ' A stale REC_ITENS also takes ESO_S1200_REMUN_REC with it: push 9 resumes at S749B_9,
            ' which drops the parent. Both are then recreated in the current layout by S749B_10
            ' and S749B_12. This check has to stay ahead of S749B_10, which decides whether the
            ' parent must be created.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS", "fatorRubr") Then
                ' This is the first of the two drops. Because no vTabela is set, an error here
                ' shows the text of the last CREATE or index step that ran.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_ITENS"
                ' Push 9 resumes at S749B_9, which removes ESO_S1200_REMUN_REC as well.
                StackItem.Push(9)
                GoTo S749B_400
            End If
        End If
        ' With REC_ITENS already current, the parent drop at S749B_9 is skipped.
        GoTo S749B_10

S749B_9:
        ' Reached only through push 9. ESO_S1200_REMUN_REC is dropped without a column check,
        ' losing its rows.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC") Then
            vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC"
            ' Push 10 resumes at S749B_10. ESO_S1200_REMUN_REC is now missing there, so it is
            ' created again together with its IX1 index.
            StackItem.Push(10)
            GoTo S749B_400
        End If

' Reached by push 10, by the GoTo before S749B_9 when REC_ITENS was current, or by fall-through
' when ESO_S1200_REMUN_REC was already absent at S749B_9.
S749B_10:
        'ESO_S1200_REMUN_REC
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC") Then
            vTabela = "Criando ESO_S1200_REMUN_REC"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            ' ideRecPgto and CodPessoa, both passed True, extend the header key. The REC key is
            ' therefore the header's five columns plus these two.
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "indSimples " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "grauExp " & fTpDado(3, 0, False, 0)
            ' dtPgto is the second column of IX1_S1200RREC, which is built right after this
            ' CREATE.
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "MatrESocial " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RC "
            ' One row per receipt id and person under each header key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto,  CodPessoa)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 11 leads to S749B_11, the IX1 index. The Else below jumps past that step for an
            ' existing table.
            StackItem.Push(11)
            GoTo S749B_400
        Else
            ' An existing parent skips the index step, so IX1_S1200RREC is built only together
            ' with a fresh table.
            GoTo S749B_12
        End If
S749B_11:
        ' This step sets no vTabela. An error here shows "Criando ESO_S1200_REMUN_REC", the text
        ' of the CREATE that ran just before it.
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S1200RREC"
        ' Index names share one namespace per schema, so each table below gets its own IX1_ name.
        vSQLCmd = vSQLCmd & " ON ESO_S1200_REMUN_REC(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 12 goes on to the items table at S749B_12.
        StackItem.Push(12)
        GoTo S749B_400

' Reached after the IX1 index, or by the Else jump when ESO_S1200_REMUN_REC already existed.
S749B_12:
        'ESO_S1200_REMUN_REC_ITENS
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") Then
            vTabela = "Criando ESO_S1200_REMUN_REC_ITENS"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_ITENS ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            ' The three ideEstabLot columns are passed False and stay out of the key. Of the
            ' location columns, only ideChaveLocal, passed True, joins the key.
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            ' This is the marker column S749B_8 checks. If it were taken out of this CREATE, every
            ' run would drop and rebuild both this table and ESO_S1200_REMUN_REC, along with their
            ' rows.
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            ' qtdDiasAv appears only in this items table. None of the other items tables built
            ' here has it.
            vSQLCmd = vSQLCmd & "qtdDiasAv " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RCIT "
            ' Within one receipt, person and ideChaveLocal, a codRubr may appear only once. A
            ' second row with the same combination breaks this key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, ideChaveLocal,CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 13 moves on to S749B_13, where the pension table is removed.
            StackItem.Push(13)
            GoTo S749B_400
        End If
S749B_13:
        ' ESO_S1200_REMUN_REC_PENSAO is dropped whenever it is present and is not recreated by
        ' this function, so its rows are lost.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO") Then
            ' This drop has no column check and no CREATE after it. Once it has run, the next run
            ' finds no table and does nothing here.
            vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PENSAO"
            ' Push 14 goes to the health operator checks at S749B_14.
            StackItem.Push(14)
            GoTo S749B_400
        End If
S749B_14:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then
            ' Here the trigger is inverted: it is the presence of relDep that marks the old
            ' layout. The CREATE below has no relDep, so a rebuilt table is not dropped again.
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC_PLSAUOPDP", "relDep") Then
                ' relDep present means the old layout. The dependants table is dropped first, and
                ' push 15 then removes its operator table too.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PLSAUOPDP"
                ' Unlike most drops, the resume point for this push leads to another drop, not to
                ' the CREATE of the same table.
                StackItem.Push(15)
                GoTo S749B_400
            End If
        End If
        ' With the dependants table current, the parent drop at S749B_15 is skipped.
        GoTo S749B_16
S749B_15:
        ' Reached only after PLSAUOPDP was dropped, so the operator table and its dependants are
        ' rebuilt together.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOP") Then
            ' The operator table is dropped without a column check. It is rebuilt at S749B_16,
            ' before the dependants table is rebuilt at S749B_17.
            vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PLSAUOP"
            ' Push 16 resumes at S749B_16, where PLSAUOP is now missing.
            StackItem.Push(16)
            GoTo S749B_400
        End If
' Also the target of the GoTo after S749B_14 when the dependants table is current. In that case an
' existing PLSAUOP is kept as it is.
S749B_16:
        'ESO_S1200_REMUN_REC_PLSAUOP
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOP") Then
            vTabela = "Criando ESO_S1200_REMUN_REC_PLSAUOP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PLSAUOP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            ' cnpjOper is the last key column. The dependants table below repeats every key column
            ' of this table and adds only NroSeq.
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "regANS " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrPgTit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RCPLOP "
            ' One row per health operator (cnpjOper) for each receipt, person and ideChaveLocal.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal,cnpjOper)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 17 leads to the dependants table at S749B_17.
            StackItem.Push(17)
            GoTo S749B_400
        End If
S749B_17:
        'ESO_S1200_REMUN_REC_PLSAUOPDP
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then
            vTabela = "Criando ESO_S1200_REMUN_REC_PLSAUOPDP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PLSAUOPDP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            ' NroSeq is the only column the dependants key adds to the operator key. Two
            ' dependants under one operator row therefore need different NroSeq values.
            vSQLCmd = vSQLCmd & "NroSeq " & fTpDado(3, 0, True, 0)
            ' cpfDep is passed False and stays out of the key, so the same cpfDep may appear under
            ' several NroSeq values.
            vSQLCmd = vSQLCmd & "cpfDep " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nmDep " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "vlrPgDep " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RCPLODP "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal,cnpjOper, NroSeq)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 18 goes on to the REC_PA checks at S749B_18.
            StackItem.Push(18)
            GoTo S749B_400
        End If
S749B_18:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            ' Either missing column condemns the table. Both drop pushes, 19 and 20, resume at
            ' S749B_19, so once the first check has dropped the table the second is never
            ' evaluated.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "DtEfAcConv") Then
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PA"
                ' Push 19 resumes at S749B_19, where the table is now missing and is created.
                StackItem.Push(19)
                GoTo S749B_400
            End If
            ' Only reached when DtEfAcConv is present, because the drop above jumps away.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "vrRec") Then
                ' Reached only with DtEfAcConv present but vrRec missing. The table is dropped
                ' with its rows all the same.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PA"
                ' Push 20 lands on the same S749B_19 as push 19.
                StackItem.Push(20)
                GoTo S749B_400
            End If
        End If
' Reached through push 19 or 20, or by fall-through when the table was absent or passed both
' checks.
S749B_19:
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            vTabela = "Criando ESO_S1200_REMUN_REC_PA"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "dtAcConv " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "tpAcConv " & fTpDado(10, 1, False, 0)
            ' This is the first marker checked at S749B_18. It uses (8, 0), the same arguments as
            ' fihESDtEfAcConv added to FICHAFINANC_HEADER by the ALTER.
            vSQLCmd = vSQLCmd & "DtEfAcConv " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "dsc " & fTpDado(10, 255, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            ' This is the second marker checked at S749B_18. A table missing it is rebuilt even if
            ' DtEfAcConv is present.
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "indSimples " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "grauExp " & fTpDado(3, 0, False, 0)
            ' dtPgto is the second column of IX1_S1200RRECPA, which is built right after this
            ' CREATE.
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "MatrESocial " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RCPA "
            ' Keyed by ideChavePeriodo rather than by ideRecPgto, which is optional here.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 21 resumes at S749B_20, the index step, not at a label numbered 21. Label
            ' numbers and push numbers part ways here because 20 is already taken by the second
            ' drop above.
            StackItem.Push(21)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S1200RRECPA step.
            GoTo S749B_22
        End If
S749B_20:
        ' This step sets no vTabela, so the progress text stays "Criando ESO_S1200_REMUN_REC_PA"
        ' while the index is built.
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S1200RRECPA"
        vSQLCmd = vSQLCmd & " ON ESO_S1200_REMUN_REC_PA(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 22 goes to S749B_22, the label that directly follows this step.
        StackItem.Push(22)
        GoTo S749B_400

S749B_22:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS_PA") Then
            ' fatorRubr marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS_PA", "fatorRubr") Then
                ' A stale items PA table is dropped with its rows and rebuilt at S749B_23. Its
                ' parent REC_PA table is checked on its own at S749B_18, not here.
                vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_ITENS_PA"
                ' Push 23 resumes at S749B_23, where the table is now missing.
                StackItem.Push(23)
                GoTo S749B_400
            End If
        End If

S749B_23:
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS_PA") Then
            vTabela = "Criando ESO_S1200_REMUN_REC_ITENS_PA"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_ITENS_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            ' perRef uses (10, 7), the same arguments as perApuracao in the header tables.
            vSQLCmd = vSQLCmd & "perRef " & fTpDado(10, 7, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            ' This is the marker the check at S749B_22 reads. It must stay in this CREATE, or the
            ' table would be dropped on every run.
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1200RCITPA "
            ' perRef is part of the key, so the same rubric may repeat across reference periods
            ' within one ideChavePeriodo.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef, ideChaveLocal,CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 24 moves on to S749B_24, where the PA pension table is removed.
            StackItem.Push(24)
            GoTo S749B_400
        End If
S749B_24:
        ' Dropped whenever present and not recreated by this function.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO_PA") Then
            ' This is the PA counterpart of the drop at S749B_13. It runs once, and later runs
            ' find nothing to drop.
            vSQLCmd = "DROP TABLE ESO_S1200_REMUN_REC_PENSAO_PA"
            ' Push 25 crosses into the S1202 steps.
            StackItem.Push(25)
            GoTo S749B_400
        End If

        '------------------------------------------------------

        'S1202
S749B_25:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS") Then
            ' qtdDepFP marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS", "qtdDepFP") Then
                ' The S1200 header is tested for versao being present. The S1202 header is tested
                ' instead for qtdDepFP being absent.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS"
                ' Push 26 resumes at S749B_26, where the header is now missing.
                StackItem.Push(26)
                GoTo S749B_400
            End If
        End If
S749B_26:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS") Then
            vTabela = "Criando ESO_S1202_RMRPPS"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS ("
            vSQLCmd = vSQLCmd & "DataGeracao  " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' qtdDepFP takes the place of indMV and the five infCompl columns of the S1200 header.
            ' Every other column of this header matches the S1200 one.
            vSQLCmd = vSQLCmd & "qtdDepFP " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202REM "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 27 leads to the IdEvento index. The Else below skips that step for an existing
            ' header.
            StackItem.Push(27)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_28
        End If
S749B_27:
        ' This step has the same shape as IDX_S1200 at S749B_3. It is reached only right after
        ' this header's CREATE.
        vTabela = "Criando Indice ID de ESO_S1202_RMRPPS"
        vSQLCmd = "CREATE INDEX IDX_S1202 ON ESO_S1202_RMRPPS(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 28 goes to the PROC_JUDICIAL checks at S749B_28.
        StackItem.Push(28)
        GoTo S749B_400

S749B_28:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_PROC_JUDICIAL") Then
            ' ProcJudCodSusp marks the current layout.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_PROC_JUDICIAL", "ProcJudCodSusp") Then
                ' An older table without ProcJudCodSusp is dropped with its rows and rebuilt at
                ' S749B_29.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_PROC_JUDICIAL"
                ' Push 29 resumes at S749B_29.
                StackItem.Push(29)
                GoTo S749B_400
            End If
        End If
S749B_29:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_PROC_JUDICIAL") Then
            ' This table has the same columns, arguments and key as ESO_S1200_REMUN_PROC_JUDICIAL.
            ' Only the table and constraint names differ.
            vTabela = "Criando ESO_S1202_RMRPPS_PROC_JUDICIAL"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_PROC_JUDICIAL ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudTpTrib " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudCodSusp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202PROCJUD "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ProcJudTpTrib, ProcJudNrProcJud)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 30 leads to the REC checks at S749B_30.
            StackItem.Push(30)
            GoTo S749B_400
        End If
S749B_30:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC") Then
            ' vrRec marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC", "vrRec") Then
                ' An ESO_S1202_RMRPPS_REC without vrRec is dropped with its rows and rebuilt at
                ' S749B_31.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC"
                ' Push 31 resumes at S749B_31, where the table is now missing.
                StackItem.Push(31)
                GoTo S749B_400
            End If

            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "NrLei") Then
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC"
                StackItem.Push(32)
                GoTo S749B_400
            End If
        End If
' Also reached by fall-through when the table was absent or passed its checks.
S749B_31:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC"
            ' This table has the same columns and key as ESO_S1200_REMUN_REC, except that it has
            ' no indSimples or grauExp.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "MatrESocial " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RC "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, CodPessoa)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 33 resumes at S749B_32, the index step. Label 33 does not exist.
            StackItem.Push(33)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S1202RREC step.
            GoTo S749B_34
        End If
' Reached only through push 33, right after the CREATE above. An existing table jumps on to
' S749B_34.
S749B_32:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S1202_RMRPPS_REC".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S1202RREC"
        vSQLCmd = vSQLCmd & " ON ESO_S1202_RMRPPS_REC(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 34 moves on to the items table at S749B_34.
        StackItem.Push(34)
        GoTo S749B_400

S749B_34:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS") Then
            ' fatorRubr marks the current layout.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_ITENS", "fatorRubr") Then
                ' An items table without fatorRubr is dropped with its rows and rebuilt at
                ' S749B_35.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_ITENS"
                ' Push 35 resumes at S749B_35.
                StackItem.Push(35)
                GoTo S749B_400
            End If
        End If
S749B_35:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC_ITENS"
            ' This table is the same as ESO_S1200_REMUN_REC_ITENS without ideEstabLotCodLotacao
            ' and qtdDiasAv. The key is identical.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_ITENS ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RCIT "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, ideChaveLocal, CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 36 leads to the health operator checks at S749B_36.
            StackItem.Push(36)
            GoTo S749B_400
        End If
S749B_36:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOP") Then
            ' ideChaveLocal marks the current layout. It is also part of the key below, so an old
            ' table without it cannot be kept.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PLSAUOP", "ideChaveLocal") Then
                ' An operator table without ideChaveLocal is dropped with its rows and rebuilt at
                ' S749B_37.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PLSAUOP"
                ' Push 37 resumes at S749B_37.
                StackItem.Push(37)
                GoTo S749B_400
            End If
        End If
S749B_37:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOP") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC_PLSAUOP"
            ' This table matches the S1200 operator table without ideEstabLotCodLotacao, and its
            ' key is the same.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PLSAUOP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "regANS " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrPgTit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RCPLOP "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal, cnpjOper)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 38 goes to the dependants checks at S749B_38.
            StackItem.Push(38)
            GoTo S749B_400
        End If
S749B_38:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then
            ' Same marker as the operator table; ideChaveLocal is in this key as well.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PLSAUOPDP", "ideChaveLocal") Then
                ' Each of the two S1202 health tables has its own check and is dropped on its own.
                ' In S1200, by contrast, a stale dependants table also takes the operator table
                ' with it.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP"
                ' Push 39 resumes at S749B_39.
                StackItem.Push(39)
                GoTo S749B_400
            End If
        End If
S749B_39:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            ' This table has the operator table's columns plus NroSeq and the four dependant
            ' columns, again without ideEstabLotCodLotacao.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "NroSeq " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfDep " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nmDep " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "vlrPgDep " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RCPLODP "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal, cnpjOper, NroSeq)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 40 leads to the pension drop at S749B_40.
            StackItem.Push(40)
            GoTo S749B_400
        End If
S749B_40:
        ' Dropped whenever present and not recreated by this function.
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO") Then
            ' The S1202 pension table is removed once and is not rebuilt by this function.
            vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PENSAO"
            ' Push 41 goes to the REC_PA checks at S749B_41.
            StackItem.Push(41)
            GoTo S749B_400
        End If
S749B_41:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            ' DtLei and vrRec both have to exist. Both pushes resume at S749B_42, so once the
            ' first check has dropped the table the second is not reached.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "DtLei") Then
                ' A REC_PA table without DtLei is dropped with its rows and rebuilt at S749B_42.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PA"
                ' Push 42 resumes at S749B_42.
                StackItem.Push(42)
                GoTo S749B_400
            End If
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "vrRec") Then
                ' Reached with DtLei present but vrRec missing. The table is dropped all the same.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PA"
                ' Push 43 lands on the same S749B_42 as push 42.
                StackItem.Push(43)
                GoTo S749B_400
            End If
        End If
' Reached through push 42 or 43, or by fall-through when the table was absent or passed both
' checks.
S749B_42:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC_PA"
            ' Unlike the S1200 REC_PA table, this one holds DtLei, NrLei and DtEfLei in place of
            ' dtAcConv, tpAcConv, DtEfAcConv and dsc, and it has no indSimples or grauExp.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            ' DtLei is the first marker the check at S749B_41 reads.
            vSQLCmd = vSQLCmd & "DtLei " & fTpDado(8, 0, False, 0)
            ' NrLei uses (10, 30), the same arguments as fihESNrLei in the FICHAFINANC_HEADER
            ' ALTER.
            vSQLCmd = vSQLCmd & "NrLei " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "DtEfLei " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "MatrESocial " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RCPA "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 44 resumes at S749B_43, the index step. Label 44 does not exist.
            StackItem.Push(44)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S1202RRECPA step.
            GoTo S749B_45
        End If
' Reached only through push 44, right after the CREATE above. An existing table jumps to S749B_45.
S749B_43:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S1202_RMRPPS_REC_PA".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S1202RRECPA"
        vSQLCmd = vSQLCmd & " ON ESO_S1202_RMRPPS_REC_PA(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 45 moves on to the items PA checks at S749B_45.
        StackItem.Push(45)
        GoTo S749B_400

S749B_45:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS_PA") Then
            ' fatorRubr marks the current layout.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_ITENS_PA", "fatorRubr") Then
                ' An items PA table without fatorRubr is dropped with its rows and rebuilt at
                ' S749B_46.
                vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_ITENS_PA"
                ' Push 46 resumes at S749B_46.
                StackItem.Push(46)
                GoTo S749B_400
            End If
        End If
S749B_46:
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS_PA") Then
            vTabela = "Criando ESO_S1202_RMRPPS_REC_ITENS_PA"
            ' This table is the same as ESO_S1200_REMUN_REC_ITENS_PA without
            ' ideEstabLotCodLotacao. The key is identical.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_ITENS_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "perRef " & fTpDado(10, 7, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1202RCITPA "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef,ideChaveLocal, CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 47 leads to the PA pension drop at S749B_47.
            StackItem.Push(47)
            GoTo S749B_400
        End If
S749B_47:
        ' Dropped whenever present and not recreated by this function.
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO_PA") Then
            ' This table is removed once and not rebuilt. Later runs skip the step.
            vSQLCmd = "DROP TABLE ESO_S1202_RMRPPS_REC_PENSAO_PA"
            ' Push 48 crosses into the S1207 steps.
            StackItem.Push(48)
            GoTo S749B_400
        End If
        '------------------------------------------------------


        'ESO_S1207_BEN_PREV
S749B_48:
        ' The S1207 tables have no layout check: an existing table is kept whatever its columns.
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV") Then
            ' An S1207 header is created only when it is missing. The IdEvento index then follows
            ' through push 49.
            vTabela = "Criando ESO_S1207_BEN_PREV"
            ' This header has the same columns as the S1202 header without qtdDepFP, and its key
            ' is the same.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV ("
            vSQLCmd = vSQLCmd & "DataGeracao  " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1207BPR "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 49 leads to the IdEvento index. The Else below skips that step for an existing
            ' table.
            StackItem.Push(49)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_50
        End If
S749B_49:
        ' This is the same kind of step as IDX_S1200 and IDX_S1202, reached only right after the
        ' CREATE above.
        vTabela = "Criando Indice ID de ESO_S1207_BEN_PREV"
        vSQLCmd = "CREATE INDEX IDX_S1207 ON ESO_S1207_BEN_PREV(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 50 goes on to the REC table at S749B_50.
        StackItem.Push(50)
        GoTo S749B_400

S749B_50:
        'ESO_S1207_BEN_PREV_REC
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC") Then
            vTabela = "Criando ESO_S1207_BEN_PREV_REC"
            ' This table has the same key as the S1200 and S1202 REC tables. tpBenef and nrBenef
            ' stand where those tables hold codCateg.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_REC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            ' tpBenef uses (10, 2), the same arguments as mtvDeslig in the S2299 and S2399
            ' headers.
            vSQLCmd = vSQLCmd & "tpBenef " & fTpDado(10, 2, False, 0)
            vSQLCmd = vSQLCmd & "nrBenef " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "MatrESocial " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1207RC "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, CodPessoa)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 51 leads to IX1_S1207RREC. The Else below skips that step for an existing
            ' table.
            StackItem.Push(51)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S1207RREC step.
            GoTo S749B_52
        End If
S749B_51:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S1207_BEN_PREV_REC".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S1207RREC"
        vSQLCmd = vSQLCmd & " ON ESO_S1207_BEN_PREV_REC(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 52 moves on to the items table at S749B_52.
        StackItem.Push(52)
        GoTo S749B_400

S749B_52:
        'ESO_S1207_BEN_PREV_REC_ITENS
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC_ITENS") Then
            vTabela = "Criando ESO_S1207_BEN_PREV_REC_ITENS"
            ' This is the leanest items table here. After codRubr it holds only ideTabRubr and
            ' vrRubr, with no qtdRubr, fatorRubr or vrUnit.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_REC_ITENS ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1207RCIT "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, ideChaveLocal, CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 53 crosses into the S1210 steps.
            StackItem.Push(53)
            GoTo S749B_400
        End If
        '-------
        '---------------------------------------------------------
        'S1210
S749B_53:
        If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
            ' VrDedDep marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB", "VrDedDep") Then
                ' An S1210 header without VrDedDep is dropped with its rows and rebuilt at
                ' S749B_54.
                vSQLCmd = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB"
                ' Push 54 resumes at S749B_54.
                StackItem.Push(54)
                GoTo S749B_400
            End If
        End If
S749B_54:
        If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
            vTabela = "Criando ESO_S1210_PAGTO_REND_TRAB"
            ' This header has the same columns as the S1207 header plus VrDedDep before
            ' nrReciboRetorno. The key is the same five columns.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "VrDedDep " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1210RNTR "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 55 leads to the IdEvento index. The Else below skips that step for an existing
            ' table.
            StackItem.Push(55)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_56
        End If
S749B_55:
        ' Reached only right after the S1210 header's CREATE.
        vTabela = "Criando Indice ID de ESO_S1210_PAGTO_REND_TRAB"
        vSQLCmd = "CREATE INDEX IDX_S1210 ON ESO_S1210_PAGTO_REND_TRAB(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 56 goes to the payment table checks at S749B_56.
        StackItem.Push(56)
        GoTo S749B_400

S749B_56:
        If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAG") Then
            ' indPgtoTt marks the current layout. It is passed True but is not part of the key.
            If Not fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB_PAG", "indPgtoTt") Then
                ' A payment table without indPgtoTt is dropped with its rows and rebuilt at
                ' S749B_57. Its child tables PAGI and PAGP are not touched by this drop.
                vSQLCmd = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB_PAG"
                ' Push 57 resumes at S749B_57.
                StackItem.Push(57)
                GoTo S749B_400
            End If
        End If
S749B_57:
        If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAG") Then
            vTabela = "Criando ESO_S1210_PAGTO_REND_TRAB_PAG"
            ' The S1210 payment tables are keyed by chvIdentificacao and chvSegmento under the
            ' header key, rather than by ideRecPgto and CodPessoa as in the REC tables.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB_PAG ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            ' CodPessoa is passed False here, while the REC tables pass it True and key on it.
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "indResBr " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "tpPgto " & fTpDado(3, 0, False, 0)
            ' chvSegmento completes the payment key. PAGI, PAGP and PAGR all repeat it right after
            ' chvIdentificacao.
            vSQLCmd = vSQLCmd & "chvSegmento " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "perRefFol " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "vlrPgtoFol " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgtoFol " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "nrReqArqRes " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indTpPgto " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "indPgtoTt " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "CodCategFer " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "dtIniGozFer " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "qtdiasFer " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codPaisExt " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "indNIFExt " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nifBenefExt " & fTpDado(10, 30, False, 0)
            ' dscLogradExt is the only column in this function built with (10, 100).
            vSQLCmd = vSQLCmd & "dscLogradExt " & fTpDado(10, 100, False, 0)
            vSQLCmd = vSQLCmd & "nrLogradExt " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "complemExt " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "bairroExt " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "nmCidExt " & fTpDado(10, 60, False, 0)
            vSQLCmd = vSQLCmd & "codPostalExt " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1210RNTRPAG "
            ' One row per chvIdentificacao and chvSegmento under each header key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, chvIdentificacao, chvSegmento)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 58 leads to the PAGI table at S749B_58.
            StackItem.Push(58)
            GoTo S749B_400
        End If
S749B_58:
        ' PAGI and PAGP are only created when missing. Neither has a column check, so an existing
        ' table stays as it is.
        If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAGI") Then
            vTabela = "Criando ESO_S1210_PAGTO_REND_TRAB_PAGI"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB_PAGI ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "chvSegmento " & fTpDado(10, 50, True, 0)
            ' codRubr is the one column PAGI adds to the payment key.
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1210RNTRPGI "
            ' The key is the payment key plus codRubr.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, chvIdentificacao, chvSegmento,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 59 goes on to PAGP at S749B_59.
            StackItem.Push(59)
            GoTo S749B_400
        End If
S749B_59:
        If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAGP") Then
            vTabela = "Criando ESO_S1210_PAGTO_REND_TRAB_PAGP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB_PAGP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "chvSegmento " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            ' cpfBenef is passed True and is the last key column.
            vSQLCmd = vSQLCmd & "cpfBenef " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "dtNasctoBenef " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nmBenefic " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "vlrPensao " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1210RNTRPGP "
            ' The key is the rubric key plus cpfBenef, so each beneficiary appears once per
            ' rubric.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, chvIdentificacao, chvSegmento,codRubr,cpfBenef)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 60 leads to the PAGR checks at S749B_60.
            StackItem.Push(60)
            GoTo S749B_400
        End If
S749B_60:
        If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAGR") Then
            ' codCategAnt marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB_PAGR", "codCategAnt") Then
                ' A PAGR table without codCategAnt is dropped with its rows and rebuilt at
                ' S749B_61.
                vSQLCmd = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB_PAGR"
                ' Push 61 resumes at S749B_61.
                StackItem.Push(61)
                GoTo S749B_400
            End If
        End If
S749B_61:
        If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAGR") Then
            vTabela = "Criando ESO_S1210_PAGTO_REND_TRAB_PAGR"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB_PAGR ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "chvSegmento " & fTpDado(10, 50, True, 0)
            ' codCategAnt is passed False and stays out of the key, even though it is the layout
            ' marker.
            vSQLCmd = vSQLCmd & "codCategAnt " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "perRef " & fTpDado(10, 7, True, 0)
            ' perRef and tpBcIRRF are both passed True and extend the payment key.
            vSQLCmd = vSQLCmd & "tpBcIRRF " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "vrBcIRRF " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S1210RNTRPGR "
            ' One row per reference period and tpBcIRRF within each payment.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, chvIdentificacao, chvSegmento,  perRef, tpBcIRRF)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 62 crosses into the S2299 steps.
            StackItem.Push(62)
            GoTo S749B_400
        End If
        '------------------------------------------------------

        'S2299
S749B_62:
        ' An S2299 header with versao is in the old layout. Push 63 resumes at S749B_63, which
        ' drops ESO_S2299_REMUN_REC too, so both come back together.
        If fSeJaExisteTabela("ESO_S2299_REMUN") Then
            If fSeJaExisteColuna("ESO_S2299_REMUN", "versao") Then
                ' The rows of the old header are lost. The header is rebuilt at S749B_64 and its
                ' REC table at S749B_66.
                vSQLCmd = "DROP TABLE ESO_S2299_REMUN"
                ' Push 63 leads to the REC drop, so a header rebuild always comes with a REC
                ' rebuild.
                StackItem.Push(63)
                GoTo S749B_400
            End If
        End If
        ' With the header current, the REC drop at S749B_63 is skipped.
        GoTo S749B_64
S749B_63:
        ' Reached only through push 63. Dropped without a column check, losing its rows.
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC") Then
            ' Push 63 is the only way here; the GoTo just before this label skips the step
            ' otherwise.
            vSQLCmd = "DROP TABLE ESO_S2299_REMUN_REC"
            ' Push 64 resumes at S749B_64, where the header is now missing.
            StackItem.Push(64)
            GoTo S749B_400
        End If

' Reached through push 64, through the GoTo after the header check, or by fall-through when the
' REC table was already absent.
S749B_64:
        'ESO_S2299_REMUN
        If Not fSeJaExisteTabela("ESO_S2299_REMUN") Then
            vTabela = "Criando ESO_S2299_REMUN"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN ("
            vSQLCmd = vSQLCmd & "DataGeracao  " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            ' cpfTrab is optional here and is not part of the key. S2299 rows are keyed by
            ' chvIdentificacao, and every S2299 detail table below carries it in its key.
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            ' chvIdentificacao is passed True and closes the header key, in the place cpfTrab
            ' holds in the S1200 to S1210 headers.
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "indMV " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "mtvDeslig " & fTpDado(10, 2, False, 0)
            vSQLCmd = vSQLCmd & "dtDeslig " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "indPagtoAPI " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "dtProjFimAPI " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "idPensaoAlim " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "percAliment " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrPensaoAlim " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrCertObito " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "nrProcTrab " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "idCumprParc " & fTpDado(3, 0, False, 0)
            ' observacao uses (10, 255), like dsc and fihESDscAcConv.
            vSQLCmd = vSQLCmd & "observacao " & fTpDado(10, 255, False, 0)
            vSQLCmd = vSQLCmd & "cnpjSucessora " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "dtFimQuar " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299REM "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 65 leads to the IdEvento index. The Else below skips that step for an existing
            ' header.
            StackItem.Push(65)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_66
        End If
S749B_65:
        ' Reached only right after the S2299 header's CREATE.
        vTabela = "Criando Indice ID de ESO_S2299_REMUN"
        vSQLCmd = "CREATE INDEX IDX_S2299 ON ESO_S2299_REMUN(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 66 goes on to the REC table at S749B_66.
        StackItem.Push(66)
        GoTo S749B_400

S749B_66:
        'ESO_S2299_REMUN_REC
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC") Then
            vTabela = "Criando ESO_S2299_REMUN_REC"
            ' The key here holds neither cpfTrab nor CodPessoa. It is the header key plus
            ' ideRecPgto only.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "indSimples " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "grauExp " & fTpDado(3, 0, False, 0)
            ' dtPgto is the second column of IX1_S2299RREC, which is built right after this
            ' CREATE.
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RC "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 67 leads to IX1_S2299RREC. The Else below skips that step for an existing
            ' table.
            StackItem.Push(67)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S2299RREC step.
            GoTo S749B_68
        End If
S749B_67:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S2299_REMUN_REC".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S2299RREC"
        vSQLCmd = vSQLCmd & " ON ESO_S2299_REMUN_REC(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 68 moves on to the items checks at S749B_68.
        StackItem.Push(68)
        GoTo S749B_400

S749B_68:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS") Then
            ' fatorRubr marks the current layout.
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_ITENS", "fatorRubr") Then
                ' An items table without fatorRubr is dropped with its rows and rebuilt at
                ' S749B_69. Its REC parent is checked only through the header at S749B_62.
                vSQLCmd = "DROP TABLE ESO_S2299_REMUN_REC_ITENS"
                ' Push 69 resumes at S749B_69.
                StackItem.Push(69)
                GoTo S749B_400
            End If
        End If
S749B_69:
        'ESO_S2299_REMUN_REC_ITENS
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS") Then
            vTabela = "Criando ESO_S2299_REMUN_REC_ITENS"
            ' The key is the REC key plus ideChaveLocal and codRubr, with no CodPessoa column at
            ' all.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_ITENS ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RCIT "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto, ideChaveLocal,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 70 leads to the PROC_JUDICIAL checks at S749B_70.
            StackItem.Push(70)
            GoTo S749B_400
        End If
S749B_70:
        If fSeJaExisteTabela("ESO_S2299_REMUN_PROC_JUDICIAL") Then
            ' ProcJudCodSusp marks the current layout.
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_PROC_JUDICIAL", "ProcJudCodSusp") Then
                ' An older table without ProcJudCodSusp is dropped with its rows and rebuilt at
                ' S749B_71.
                vSQLCmd = "DROP TABLE ESO_S2299_REMUN_PROC_JUDICIAL"
                ' Push 71 resumes at S749B_71.
                StackItem.Push(71)
                GoTo S749B_400
            End If
        End If
S749B_71:
        'ESO_S2299_REMUN_PROC_JUDICIAL
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_PROC_JUDICIAL") Then
            vTabela = "Criando ESO_S2299_REMUN_PROC_JUDICIAL"
            ' This table has the same columns as the S1200 PROC_JUDICIAL table, with
            ' chvIdentificacao in place of cpfTrab.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_PROC_JUDICIAL ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudTpTrib " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudCodSusp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299PROCJUD "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ProcJudTpTrib, ProcJudNrProcJud)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 72 goes on to the operator table at S749B_72.
            StackItem.Push(72)
            GoTo S749B_400
        End If
S749B_72:
        'ESO_S2299_REMUN_REC_PLSAUOP
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_PLSAUOP") Then
            vTabela = "Criando ESO_S2299_REMUN_REC_PLSAUOP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_PLSAUOP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "regANS " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrPgTit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RCPLOP "
            ' The key has no CodPessoa. It runs from the header key through ideRecPgto,
            ' ideChaveLocal and cnpjOper.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto,ideChaveLocal,cnpjOper)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 73 leads to the dependants table at S749B_73.
            StackItem.Push(73)
            GoTo S749B_400
        End If
S749B_73:
        'ESO_S2299_REMUN_REC_PLSAUOPDP
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_PLSAUOPDP") Then
            vTabela = "Criando ESO_S2299_REMUN_REC_PLSAUOPDP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_PLSAUOPDP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "NroSeq " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfDep " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nmDep " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "vlrPgDep " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RCPLODP "
            ' This is the operator key plus NroSeq, as in the S1200 and S1202 dependants tables.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto,ideChaveLocal,cnpjOper, NroSeq)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 74 goes on to OUTR_REM_MV at S749B_74.
            StackItem.Push(74)
            GoTo S749B_400
        End If
S749B_74:
        'ESO_S2299_REMUN_OUTR_REM_MV
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_OUTR_REM_MV") Then
            vTabela = "Criando ESO_S2299_REMUN_OUTR_REM_MV"
            ' This table has the same columns as ESO_S1200_REMUN_OUTR_REM_MV, with
            ' chvIdentificacao in place of cpfTrab.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_OUTR_REM_MV ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemTpInsc " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemNrInsc " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemVlrRemunOE " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "CodCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299MV "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, OutrRemTpInsc, OutrRemNrInsc)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 75 leads to REC_PA at S749B_75.
            StackItem.Push(75)
            GoTo S749B_400
        End If
S749B_75:
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_PA") Then
            vTabela = "Criando ESO_S2299_REMUN_REC_PA"
            ' This table is like the S1200 REC_PA table, with chvIdentificacao in place of cpfTrab
            ' and without CodPessoa, matricula and MatrESocial. Its key is the header key plus
            ' ideChavePeriodo.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "dtAcConv " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "tpAcConv " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "DtEfAcConv " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "dsc " & fTpDado(10, 255, False, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "indSimples " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "grauExp " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RCPA "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideChavePeriodo)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 76 leads to IX1_S2299RRECPA. The Else below skips that step for an existing
            ' table.
            StackItem.Push(76)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S2299RRECPA step.
            GoTo S749B_77
        End If
S749B_76:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S2299_REMUN_REC_PA".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S2299RRECPA"
        vSQLCmd = vSQLCmd & " ON ESO_S2299_REMUN_REC_PA(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 77 moves on to the items PA table at S749B_77.
        StackItem.Push(77)
        GoTo S749B_400

S749B_77:
        If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS_PA") Then
            vTabela = "Criando ESO_S2299_REMUN_REC_ITENS_PA"
            ' The key has no CodPessoa. It is the header key plus ideChavePeriodo, perRef,
            ' ideChaveLocal and codRubr.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_ITENS_PA ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideChavePeriodo " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "perRef " & fTpDado(10, 7, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2299RCITPA "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideChavePeriodo, perRef, ideChaveLocal,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 78 crosses into the S2399 steps.
            StackItem.Push(78)
            GoTo S749B_400
        End If
        '------------------------------------------------------

        'S2399
S749B_78:
        ' Same pattern as S2299: a header with versao is dropped, and push 79 then drops
        ' ESO_S2399_REMUN_REC.
        If fSeJaExisteTabela("ESO_S2399_REMUN") Then
            If fSeJaExisteColuna("ESO_S2399_REMUN", "versao") Then
                ' The rows of the old header are lost. The header is rebuilt at S749B_80 and its
                ' REC table at S749B_82.
                vSQLCmd = "DROP TABLE ESO_S2399_REMUN"
                ' Push 79 leads to the REC drop at S749B_79.
                StackItem.Push(79)
                GoTo S749B_400
            End If
        End If
        ' With the header current, the REC drop at S749B_79 is skipped.
        GoTo S749B_80
S749B_79:
        ' Reached only through push 79. Dropped without a column check.
        If fSeJaExisteTabela("ESO_S2399_REMUN_REC") Then
            ' Push 79 is the only way here; the GoTo before this label skips the step otherwise.
            vSQLCmd = "DROP TABLE ESO_S2399_REMUN_REC"
            ' Push 80 resumes at S749B_80, where the header is now missing.
            StackItem.Push(80)
            GoTo S749B_400
        End If

' Reached through push 80, through the GoTo after the header check, or by fall-through when the
' REC table was already absent.
S749B_80:
        'ESO_S2399_REMUN
        If Not fSeJaExisteTabela("ESO_S2399_REMUN") Then
            vTabela = "Criando ESO_S2399_REMUN"
            ' This header matches the S2299 header up to indMV, then adds codCateg and has none of
            ' the columns from indPagtoAPI to cnpjSucessora. Neither header has indApuracao or
            ' perApuracao, which the S1200 to S1210 headers carry.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN ("
            vSQLCmd = vSQLCmd & "DataGeracao  " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, False, 0)
            ' As in S2299, cpfTrab is optional and the rows are keyed by chvIdentificacao.
            vSQLCmd = vSQLCmd & "cpfTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nisTrab " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "matricula " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "nomeTrab " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "indMV " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "codCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "mtvDeslig " & fTpDado(10, 2, False, 0)
            vSQLCmd = vSQLCmd & "dtDeslig " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "dtFimQuar " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399REM "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 81 leads to the IdEvento index. The Else below skips that step for an existing
            ' header.
            StackItem.Push(81)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_82
        End If
S749B_81:
        ' Reached only right after the S2399 header's CREATE.
        vTabela = "Criando Indice ID de ESO_S2399_REMUN"
        vSQLCmd = "CREATE INDEX IDX_S2399 ON ESO_S2399_REMUN(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 82 goes on to the REC table at S749B_82.
        StackItem.Push(82)
        GoTo S749B_400

S749B_82:
        'ESO_S2399_REMUN_REC
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC") Then
            vTabela = "Criando ESO_S2399_REMUN_REC"
            ' This table has the same columns, arguments and key as ESO_S2299_REMUN_REC.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "vrRec " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "indSimples " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "grauExp " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "dtPgto " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399RC "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 83 leads to IX1_S2399RREC. The Else below skips that step for an existing
            ' table.
            StackItem.Push(83)
            GoTo S749B_400
        Else
            ' An existing table skips the IX1_S2399RREC step.
            GoTo S749B_84
        End If
S749B_83:
        ' This step sets no vTabela, so an error here shows "Criando ESO_S2399_REMUN_REC".
        vSQLCmd = "CREATE INDEX "
        vSQLCmd = vSQLCmd & "IX1_S2399RREC"
        vSQLCmd = vSQLCmd & " ON ESO_S2399_REMUN_REC(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 84 moves on to the items checks at S749B_84.
        StackItem.Push(84)
        GoTo S749B_400

S749B_84:
        If fSeJaExisteTabela("ESO_S2399_REMUN_REC_ITENS") Then
            ' fatorRubr marks the current layout.
            If Not fSeJaExisteColuna("ESO_S2399_REMUN_REC_ITENS", "fatorRubr") Then
                ' An items table without fatorRubr is dropped with its rows and rebuilt at
                ' S749B_85.
                vSQLCmd = "DROP TABLE ESO_S2399_REMUN_REC_ITENS"
                ' Push 85 resumes at S749B_85.
                StackItem.Push(85)
                GoTo S749B_400
            End If
        End If
S749B_85:
        'ESO_S2399_REMUN_REC_ITENS
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC_ITENS") Then
            vTabela = "Criando ESO_S2399_REMUN_REC_ITENS"
            ' This table has the same columns and key as ESO_S2299_REMUN_REC_ITENS.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC_ITENS ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "codRubr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideTabRubr " & fTpDado(10, 8, False, 0)
            vSQLCmd = vSQLCmd & "qtdRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fatorRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrUnit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRubr " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399RCIT "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto, ideChaveLocal,codRubr)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 86 leads to PROC_JUDICIAL at S749B_86.
            StackItem.Push(86)
            GoTo S749B_400
        End If
S749B_86:
        'ESO_S2399_REMUN_PROC_JUDICIAL
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_PROC_JUDICIAL") Then
            vTabela = "Criando ESO_S2399_REMUN_PROC_JUDICIAL"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_PROC_JUDICIAL ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudTpTrib " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ProcJudCodSusp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399PROCJUD "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ProcJudTpTrib, ProcJudNrProcJud)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 87 goes on to the operator table at S749B_87.
            StackItem.Push(87)
            GoTo S749B_400
        End If
S749B_87:
        'ESO_S2399_REMUN_REC_PLSAUOP
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC_PLSAUOP") Then
            vTabela = "Criando ESO_S2399_REMUN_REC_PLSAUOP"
            ' This table has the same columns and key as ESO_S2299_REMUN_REC_PLSAUOP.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC_PLSAUOP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "regANS " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrPgTit " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399RCPLOP "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto,ideChaveLocal,cnpjOper)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 88 leads to the dependants table at S749B_88.
            StackItem.Push(88)
            GoTo S749B_400
        End If
S749B_88:
        'ESO_S2399_REMUN_REC_PLSAUOPDP
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC_PLSAUOPDP") Then
            vTabela = "Criando ESO_S2399_REMUN_REC_PLSAUOPDP"
            ' This table has the same columns and key as ESO_S2299_REMUN_REC_PLSAUOPDP.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC_PLSAUOPDP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "ideRecPgto " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            vSQLCmd = vSQLCmd & "ideChaveLocal " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "cnpjOper " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "NroSeq " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "cpfDep " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "nmDep " & fTpDado(10, 80, False, 0)
            vSQLCmd = vSQLCmd & "vlrPgDep " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399RCPLODP "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto,ideChaveLocal,cnpjOper, NroSeq)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 89 goes on to OUTR_REM_MV at S749B_89.
            StackItem.Push(89)
            GoTo S749B_400
        End If
S749B_89:
        'ESO_S2399_REMUN_OUTR_REM_MV
        If Not fSeJaExisteTabela("ESO_S2399_REMUN_OUTR_REM_MV") Then
            vTabela = "Criando ESO_S2399_REMUN_OUTR_REM_MV"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_OUTR_REM_MV ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemTpInsc " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemNrInsc " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "OutrRemVlrRemunOE " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "CodCateg " & fTpDado(10, 3, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_S2399MV "
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, OutrRemTpInsc, OutrRemNrInsc)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 90 crosses into the S1250 step.
            StackItem.Push(90)
            GoTo S749B_400
        End If
        '------------------------------------------------------

        'S1250
S749B_90:
        If fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then
            ' codSuspProcJud marks the current layout; the CREATE below includes it.
            If Not fSeJaExisteColuna("ESO_S1250_MENSAL_AQS_PRODUCAO", "codSuspProcJud") Then
                ' An S1250 table without codSuspProcJud is dropped with its rows and rebuilt at
                ' S749B_91.
                vSQLCmd = "DROP TABLE ESO_S1250_MENSAL_AQS_PRODUCAO"
                ' Push 91 resumes at S749B_91.
                StackItem.Push(91)
                GoTo S749B_400
            End If
        End If
S749B_91:
        If Not fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then
            vTabela = "Criando ESO_S1250_MENSAL_AQS_PRODUCAO"
            ' The S1250 to S1280 tables carry no worker columns. NroFilial is passed True and
            ' joins the key right after Competencia.
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1250_MENSAL_AQS_PRODUCAO ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "InscricaoEmp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricaoAdq " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricaoAdq " & fTpDado(10, 20, False, 0)
            ' Of the three acquirer inscription columns, only InscricaoAdq is passed True and
            ' keyed. tpInscricaoAdq and nrInscricaoAdq are not.
            vSQLCmd = vSQLCmd & "InscricaoAdq " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "indAquisicao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrTotalAquisicaoAdq " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "tpInscProdutor " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscProdutor " & fTpDado(10, 20, False, 0)
            ' In the same way, InscricaoProdutor is the producer column that enters the key.
            vSQLCmd = vSQLCmd & "InscricaoProdutor " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nomeProdutor " & fTpDado(10, 60, False, 0)
            vSQLCmd = vSQLCmd & "vlrBrutoProd " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrContribDescPRProd " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrGilratDescPRProd " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrSenarDescPRProd " & fTpDado(7, 0, False, 0)
            ' serieNF and numDoctoNF are both passed True and are the last two key columns.
            vSQLCmd = vSQLCmd & "serieNF " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "numDoctoNF " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "dtEmissaoNF " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrBruto " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrContribDescPR " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrGilratDescPR " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrSenarDescPR " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrProcJud " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "codSuspProcJud " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrCPnRet " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRatNRet " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrSenarNRet " & fTpDado(7, 7, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_ESO_S1250 "
            ' One row per branch, acquirer, producer and invoice series and number under each
            ' generation key.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, InscricaoAdq, InscricaoProdutor, serieNF, numDoctoNF)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 92 leads to the IdEvento index. The Else below skips that step for an existing
            ' table.
            StackItem.Push(92)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_93
        End If
S749B_92:
        ' Reached only right after the S1250 CREATE.
        vTabela = "Criando Indice ID de ESO_S1250_MENSAL_AQS_PRODUCAO"
        vSQLCmd = "CREATE INDEX IDX_S1250 ON ESO_S1250_MENSAL_AQS_PRODUCAO(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 93 goes on to the S1260 checks.
        StackItem.Push(93)
        GoTo S749B_400

        'S1260
S749B_93:
        If fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            ' codSuspProcJud marks the current layout here as well.
            If Not fSeJaExisteColuna("ESO_S1260_MENSAL_COM_PRODUCAO", "codSuspProcJud") Then
                ' An S1260 table without codSuspProcJud is dropped with its rows and rebuilt at
                ' S749B_94.
                vSQLCmd = "DROP TABLE ESO_S1260_MENSAL_COM_PRODUCAO"
                ' Push 94 resumes at S749B_94.
                StackItem.Push(94)
                GoTo S749B_400
            End If
        End If
S749B_94:
        If Not fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            vTabela = "Criando ESO_S1260_MENSAL_COM_PRODUCAO"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1260_MENSAL_COM_PRODUCAO ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "InscricaoEmp " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricaoProd " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricaoProd " & fTpDado(10, 20, False, 0)
            ' InscricaoProd and InscricaoAdquirente are the two inscription columns passed True
            ' and keyed. Their tp and nr companions are not.
            vSQLCmd = vSQLCmd & "InscricaoProd " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "tpInscAdquirente " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscAdquirente " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "InscricaoAdquirente " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "nomeAdquirente " & fTpDado(10, 60, False, 0)
            vSQLCmd = vSQLCmd & "indComercializacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrTotalComercializacaoProd " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrComercializacao " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "serieNF " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "numDoctoNF " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "dtEmissaoNF " & fTpDado(8, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrBruto " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrContribDescPR " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrGilratDescPR " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vlrSenarDescPR " & fTpDado(7, 0, False, 0)
            ' tpProc appears in this table but not in the S1250 table.
            vSQLCmd = vSQLCmd & "tpProc " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrProcJud " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "codSuspProcJud " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "vrCPSusp " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrRatSusp " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrSenarSusp " & fTpDado(7, 7, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_ESO_S1260 "
            ' Same shape of key as S1250, with the producer and the acquirer as the parties.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, InscricaoProd, InscricaoAdquirente, serieNF, numDoctoNF)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 95 leads to the IdEvento index. The Else below skips that step for an existing
            ' table.
            StackItem.Push(95)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_96
        End If
S749B_95:
        ' Reached only right after the S1260 CREATE.
        vTabela = "Criando Indice ID de ESO_S1260_MENSAL_COM_PRODUCAO"
        vSQLCmd = "CREATE INDEX IDX_S1260 ON ESO_S1260_MENSAL_COM_PRODUCAO(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 96 goes on to the S1270 checks.
        StackItem.Push(96)
        GoTo S749B_400

        'S1270
S749B_96:
        If fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then
            ' codLotacaoContr marks the current layout. It is also part of the key below.
            If Not fSeJaExisteColuna("ESO_S1270_CAD_TRAB_AVUL_NP", "codLotacaoContr") Then
                ' An S1270 table without codLotacaoContr is dropped with its rows and rebuilt at
                ' S749B_97.
                vSQLCmd = "DROP TABLE ESO_S1270_CAD_TRAB_AVUL_NP"
                ' Push 97 resumes at S749B_97.
                StackItem.Push(97)
                GoTo S749B_400
            End If
        End If
S749B_97:
        If Not fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then
            vTabela = "Criando ESO_S1270_CAD_TRAB_AVUL_NP"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1270_CAD_TRAB_AVUL_NP ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, True, 0)
            ' tpInscContr, nrInscContr and codLotacaoContr are passed True and close the key.
            vSQLCmd = vSQLCmd & "tpInscContr " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "nrInscContr " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "codLotacaoContr " & fTpDado(10, 30, True, 0)
            vSQLCmd = vSQLCmd & "vrBcCp00 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrBcCp15 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrBcCp20 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrBcCp25 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrBcCp13 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrBcFgts " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "vrDescCP " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_ESO_S1270 "
            ' tpInscricao and nrInscricao are passed True but are not in the key; the contractor's
            ' inscription and lotação are.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial,  tpInscContr, nrInscContr, codLotacaoContr )"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 98 leads to the IdEvento index. The Else below skips that step for an existing
            ' table.
            StackItem.Push(98)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_99
        End If
S749B_98:
        ' Reached only right after the S1270 CREATE.
        vTabela = "Criando Indice ID de ESO_S1270_CAD_TRAB_AVUL_NP"
        vSQLCmd = "CREATE INDEX IDX_S1270 ON ESO_S1270_CAD_TRAB_AVUL_NP(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' Push 99 goes on to the S1280 checks.
        StackItem.Push(99)
        GoTo S749B_400

        'S1280
S749B_99:
        If fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then
            ' The presence of versao marks the old layout; the CREATE below has no versao.
            If fSeJaExisteColuna("ESO_S1280_INFO_COMPL_PERIODIC", "versao") Then
                ' The old S1280 table is dropped with its rows and rebuilt at S749B_100.
                vSQLCmd = "DROP TABLE ESO_S1280_INFO_COMPL_PERIODIC"
                ' Push 100 resumes at S749B_100.
                StackItem.Push(100)
                GoTo S749B_400
            End If
        End If
S749B_100:
        If Not fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then
            vTabela = "Criando ESO_S1280_INFO_COMPL_PERIODIC"
            vSQLCmd = "CREATE " & mTableComplemento & " TABLE ESO_S1280_INFO_COMPL_PERIODIC ("
            vSQLCmd = vSQLCmd & "DataGeracao " & fTpDado(8, 0, True, 0)
            vSQLCmd = vSQLCmd & "HoraGeracao " & fTpDado(10, 8, True, 0)
            vSQLCmd = vSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            vSQLCmd = vSQLCmd & "Competencia " & fTpDado(4, 0, True, 0)
            vSQLCmd = vSQLCmd & "NroFilial " & fTpDado(3, 0, True, 0)
            vSQLCmd = vSQLCmd & "IndExportacao " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Exportado " & fTpDado(10, 1, False, 0)
            vSQLCmd = vSQLCmd & "Evento " & fTpDado(10, 6, False, 0)
            vSQLCmd = vSQLCmd & "idEvento " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indRetificacao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrRecibo " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "indApuracao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "perApuracao " & fTpDado(10, 7, False, 0)
            vSQLCmd = vSQLCmd & "tpAmb " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "procEmi " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "verProc " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "tpInscricao " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrInscricao " & fTpDado(10, 20, False, 0)
            vSQLCmd = vSQLCmd & "indSubstPatr " & fTpDado(3, 0, False, 0)
            vSQLCmd = vSQLCmd & "percRedContrib " & fTpDado(7, 0, False, 0)
            ' cnpjOpPortuario is the only column this table adds to the branch key.
            vSQLCmd = vSQLCmd & "cnpjOpPortuario " & fTpDado(10, 20, True, 0)
            vSQLCmd = vSQLCmd & "fatorMes " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "fator13 " & fTpDado(7, 0, False, 0)
            vSQLCmd = vSQLCmd & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            vSQLCmd = vSQLCmd & "Constraint PK_ESO_S1280 "
            ' cnpjOpPortuario is part of the key and is passed True.
            vSQLCmd = vSQLCmd & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, cnpjOpPortuario)"
            If mClasseBD = 1 Then
                vSQLCmd = vSQLCmd & " USING INDEX TABLESPACE " & gsTSIndex
                vSQLCmd = vSQLCmd & ") TABLESPACE " & gsTSDados
            Else
                vSQLCmd = vSQLCmd & ")"
            End If
            ' Push 101 leads to the last IdEvento index. The Else below skips it and ends the run.
            StackItem.Push(101)
            GoTo S749B_400
        Else
            ' An existing table skips its IdEvento index step.
            GoTo S749B_102
        End If
S749B_101:
        ' Reached only right after the S1280 CREATE.
        vTabela = "Criando Indice ID de ESO_S1280_INFO_COMPL_PERIODIC"
        vSQLCmd = "CREATE INDEX IDX_S1280 ON ESO_S1280_INFO_COMPL_PERIODIC(IdEvento)"
        If mClasseBD = 1 Then
            vSQLCmd = vSQLCmd & " TABLESPACE " & gsTSIndex
        End If
        ' This is the last push. After its index runs, S749B_400 sends control to S749B_102.
        StackItem.Push(102)
        GoTo S749B_400

S749B_102:
        ' Reached only after the last step. This label is the final text the progress window
        ' shows.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result tells the caller the run finished.
        fSvcPack749B = ""
        ' Jumps over TrataErro and S749B_400, which lie between here and SaidaFnc. Neither may be
        ' entered by falling through.
        GoTo SaidaFnc

TrataErro:
        ' vTabela holds the text of the last step that set it. DROP statements and the
        ' (CodEmpresa, dtPgto) index steps don't set it, so an error there shows the text of the
        ' step before.
        vError = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                 "Processo: " & vTabela & vbNewLine & vSQLCmd
        ' Yes resumes at the statement after the one that failed. When that was the Execute in
        ' S749B_400, the rest of S749B_400 still runs: the step is counted in the progress and the
        ' chain moves on as if the statement had worked. After a failed CREATE TABLE, the index
        ' step pushed for that table still runs.
        If VB6Methods.MsgBox6(vError & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            ' No ends the run with the error text as the result. Statements already executed stay
            ' applied; nothing in this function wraps them in a transaction or undoes them.
            fSvcPack749B = vError
            ' Leaves through SaidaFnc, so the progress window is still closed.
            Resume SaidaFnc
        End If

' Entered only by a GoTo from a step that has just pushed its resume number. The GoTo SaidaFnc and
' the two Resume branches above keep control from falling into it.
S749B_400:
        'Aqui executa as instruções SQL
        AtualizaPostgres(vSQLCmd)

        ' Every statement of this function runs through this one Execute, right after
        ' AtualizaPostgres has been handed the same text. A step that jumps here without setting
        ' vSQLCmd would run the previous statement a second time.
        mHdlADO.Execute(vSQLCmd)
        ' Only for mClasseBD 0, and only for CREATE TABLE statements. The InStr pattern is the
        ' exact prefix that every CREATE above builds, so CREATE INDEX, DROP and ALTER never
        ' match. A CREATE written with different spacing or wording would skip sSetPermiteStrNula.
        If mClasseBD = 0 Then
            'Obtem nome da tabela para setar permite String Nula nas colunas
            vPos = InStr(vSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            ' InStr returns 0 when the CREATE TABLE prefix is absent, and the If treats 0 as
            ' False.
            If vPos Then
                ' The search starts at the beginning of the statement, so it finds the '(' that
                ' opens the column list.
                vPosTabCpo = InStr(vSQLCmd, "(")
                ' The text handed on starts right after the CREATE prefix and ends just before the
                ' first '(', then trimmed of spaces.
                vNomeTabela = Trim(Mid(vSQLCmd, vPos + Len("CREATE " & mTableComplemento & " TABLE"), (vPosTabCpo - vPos - Len("CREATE " & mTableComplemento & " TABLE"))))
                ' For "CREATE <c> TABLE ESO_S1200_REMUN (...", vPos is 1 and Mid starts just after
                ' TABLE. The length runs up to the '(', so Trim leaves "ESO_S1200_REMUN". The
                ' table exists at this point, since Execute has just run.
                sSetPermiteStrNula(vNomeTabela)
            End If
        End If

        ' Counted whether the statement succeeded or was skipped at the error prompt.
        vQtdProc = vQtdProc + 1
        ' For example, after the 51st statement this passes 50.
        vPos = oProg.CR_SetProgresso(vTabela, CShort(vQtdProc * vPercAtual))
        ' Lets the progress window repaint between statements.
        VB6Methods.DoEvents6()
        ' Raises a run-time error when no resume number was pushed. TrataErro handles it like any
        ' other error.
        If StackItem.Count = 0 Then Err.Raise(3)
        ' Each Case jumps to the step that follows the statement just run. Most pushes resume at
        ' the label with the same number, but not all. Pushes 19 and 20, 31 and 32, and 42 and 43
        ' share one target, and pushes 21, 33 and 44 resume at labels 20, 32 and 43. There are no
        ' labels 21, 33 or 44. When adding a step, add its push number here as well, or the run
        ' stops at that step.
        Select Case StackItem.Pop
            ' Case 1 is pushed only after the FICHAFINANC_HEADER ALTER.
            Case 1
                GoTo S749B_1
            Case 2
                GoTo S749B_2
            Case 3
                GoTo S749B_3
            Case 4
                GoTo S749B_4
            Case 5
                GoTo S749B_5
            Case 6
                GoTo S749B_6
            Case 7
                GoTo S749B_7
            Case 8
                GoTo S749B_8
            ' Case 9 leads to a second drop, not to a CREATE. The same is true of cases 15, 63 and
            ' 79.
            Case 9
                GoTo S749B_9
            Case 10
                GoTo S749B_10
            Case 11
                GoTo S749B_11
            Case 12
                GoTo S749B_12
            Case 13
                GoTo S749B_13
            Case 14
                GoTo S749B_14
            ' Resumes at the PLSAUOP drop after the dependants table was removed.
            Case 15
                GoTo S749B_15
            Case 16
                GoTo S749B_16
            Case 17
                GoTo S749B_17
            Case 18
                GoTo S749B_18
            ' Both drop paths for ESO_S1200_REMUN_REC_PA lead to its CREATE.
            Case 19, 20
                GoTo S749B_19
            ' The index for ESO_S1200_REMUN_REC_PA sits under label 20, so push 21 is sent there.
            Case 21
                GoTo S749B_20
            Case 22
                GoTo S749B_22
            Case 23
                GoTo S749B_23
            Case 24
                GoTo S749B_24
            Case 25
                GoTo S749B_25
            Case 26
                GoTo S749B_26
            Case 27
                GoTo S749B_27
            Case 28
                GoTo S749B_28
            Case 29
                GoTo S749B_29
            Case 30
                GoTo S749B_30
            ' Both drop paths for ESO_S1202_RMRPPS_REC lead to its CREATE.
            Case 31, 32
                GoTo S749B_31
            ' The index for ESO_S1202_RMRPPS_REC sits under label 32.
            Case 33
                GoTo S749B_32
            Case 34
                GoTo S749B_34
            Case 35
                GoTo S749B_35
            Case 36
                GoTo S749B_36
            Case 37
                GoTo S749B_37
            Case 38
                GoTo S749B_38
            Case 39
                GoTo S749B_39
            Case 40
                GoTo S749B_40
            Case 41
                GoTo S749B_41
            ' Both drop paths for ESO_S1202_RMRPPS_REC_PA lead to its CREATE.
            Case 42, 43
                GoTo S749B_42
            ' The index for ESO_S1202_RMRPPS_REC_PA sits under label 43.
            Case 44
                GoTo S749B_43
            Case 45
                GoTo S749B_45
            Case 46
                GoTo S749B_46
            Case 47
                GoTo S749B_47
            Case 48
                GoTo S749B_48
            Case 49
                GoTo S749B_49
            Case 50
                GoTo S749B_50
            Case 51
                GoTo S749B_51
            Case 52
                GoTo S749B_52
            Case 53
                GoTo S749B_53
            Case 54
                GoTo S749B_54
            Case 55
                GoTo S749B_55
            Case 56
                GoTo S749B_56
            Case 57
                GoTo S749B_57
            Case 58
                GoTo S749B_58
            Case 59
                GoTo S749B_59
            Case 60
                GoTo S749B_60
            Case 61
                GoTo S749B_61
            Case 62
                GoTo S749B_62
            ' Case 63 resumes at the REC drop after the S2299 header was removed.
            Case 63
                GoTo S749B_63
            Case 64
                GoTo S749B_64
            Case 65
                GoTo S749B_65
            Case 66
                GoTo S749B_66
            Case 67
                GoTo S749B_67
            Case 68
                GoTo S749B_68
            Case 69
                GoTo S749B_69
            Case 70
                GoTo S749B_70
            Case 71
                GoTo S749B_71
            Case 72
                GoTo S749B_72
            Case 73
                GoTo S749B_73
            Case 74
                GoTo S749B_74
            Case 75
                GoTo S749B_75
            Case 76
                GoTo S749B_76
            Case 77
                GoTo S749B_77
            Case 78
                GoTo S749B_78
            ' Case 79 resumes at the REC drop after the S2399 header was removed.
            Case 79
                GoTo S749B_79
            Case 80
                GoTo S749B_80
            Case 81
                GoTo S749B_81
            Case 82
                GoTo S749B_82
            Case 83
                GoTo S749B_83
            Case 84
                GoTo S749B_84
            Case 85
                GoTo S749B_85
            Case 86
                GoTo S749B_86
            Case 87
                GoTo S749B_87
            Case 88
                GoTo S749B_88
            Case 89
                GoTo S749B_89
            Case 90
                GoTo S749B_90
            Case 91
                GoTo S749B_91
            Case 92
                GoTo S749B_92
            Case 93
                GoTo S749B_93
            Case 94
                GoTo S749B_94
            Case 95
                GoTo S749B_95
            Case 96
                GoTo S749B_96
            Case 97
                GoTo S749B_97
            Case 98
                GoTo S749B_98
            Case 99
                GoTo S749B_99
            Case 100
                GoTo S749B_100
            Case 101
                GoTo S749B_101
            ' Case 102 ends the chain at the final progress step.
            Case 102
                GoTo S749B_102
        End Select

SaidaFnc:
        ' Success and the No answer both end here, and the progress window is closed.
        oProg.CR_Termina()

    End Function


End Module
