' Brings the database schema up to a target layout by running a fixed sequence of conditional DDL
' steps. Each step asks fSeJaExisteTabela or fSeJaExisteColuna whether a table or column is
' present and, only when work is needed, builds one CREATE TABLE, ALTER TABLE, DROP TABLE, DROP
' INDEX or CREATE INDEX statement in sSQL. It then pushes a number onto p_nNivel and jumps to
' ExecutarSQL, which runs the statement, advances the progress display in oProg, pops the number
' and jumps through a Select Case to the next step's label. Because every step tests first,
' objects already present are left alone, except where a marker column reveals an older layout and
' the tables are dropped and rebuilt. Any error goes to Sair, where the user can skip the failed
' statement or stop; both the finished path and the stopped path close the progress display.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ''' <summary>
    ''' Returns an empty string once the last step has run, or the text of the error message when
    ''' the user declines to continue after a failure. The steps are labelled 0 to 69, and the
    ''' number a step pushes before running its statement decides which label comes next. Adding a
    ''' step therefore needs its own label, a Push and a matching Case in ContinuarProximo; the
    ''' order of the blocks alone does not set the order of execution.
    ''' </summary>
    Public Function fSvcPack669D() As String

        ' Holds the single statement of the current step. Every step rebuilds it from scratch
        ' before jumping to ExecutarSQL, and Sair prints it in full when that statement fails.
        Dim sSQL As String

        ' Text of the current step for the progress display and the error message. Only the create
        ' and alter steps set it, so drop and index statements are reported under the text of the
        ' last step that did.
        Dim sProcesso As String
        Dim sMsg As String
        Dim sNomeTabela As String

        ' Position of the CREATE TABLE prefix in sSQL, used only when mClasseBD is 0 to cut out
        ' the new table's name. It also receives the result of CR_SetProgresso, which nothing
        ' reads before the next InStr overwrites it.
        Dim nPosSupres As Short
        Dim nPosTabela As Short

        ' Count of statements executed so far. It starts at the default 0 and grows by one in
        ' ExecutarSQL, also after a failed statement that the user chose to skip.
        Dim nCont As Short
        Dim nIt As Double
        ' Progress increment per executed statement: 100 / 78 is about 1.2821, so 10 statements
        ' show about 12.82 and 39 show 50. Only statements that actually run move the bar, and
        ' FimProcesso sets it to 100 at the end whatever the count reached.
        nIt = 100 / 78
        ' Switches on the index drop-and-recreate block at label 50. It is cleared at label 2 and
        ' set only at label 3, which is reached solely by returning from the step that creates
        ' ESO_S1200_REMUN_REC. The indexes are therefore rebuilt only in a run where that table
        ' was missing.
        Dim lSecurity As Boolean

        Dim sFP As String
        ' Stands in for a return address. Each step pushes exactly one number just before jumping
        ' to ExecutarSQL, and ContinuarProximo pops it and maps it to the next label. The stack
        ' thus never holds more than one entry.
        Dim p_nNivel As New Stack(Of Integer)

        ' Any failure lands in Sair, including a failed statement inside ExecutarSQL. Sair shows
        ' the error together with sProcesso and sSQL and lets the user skip the step.
        On Error GoTo Sair

        sSQL = ""

        Dim sInc As String
        Dim sAP As String
        Dim sAlt As String

        sAlt = ""

        sInc = ""
        sAP = ""
        lSecurity = False
        ' sInc, sAP and sFP are glued around every ALTER TABLE column addition below,
        ' so this call has to stay ahead of the first step.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Step pattern used throughout: test whether the object exists, build the statement only
        ' if it does not, push the number that leads to the next step, and jump to ExecutarSQL.
        ' When the test finds nothing to do, control falls through to the next label with nothing
        ' pushed.
        If Not fSeJaExisteTabela("ESO_S1200_REMUN") Then

            sProcesso = "Criando ESO_S1200_REMUN"

            ' The text "CREATE " & mTableComplemento & " TABLE" has to stay exactly in this form
            ' in every create step. When mClasseBD is 0, ExecutarSQL searches for the same text to
            ' pull out the table name.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN ("
            ' No comma is written between columns or before the Constraint clause, so the text
            ' returned by fTpDado has to close each column definition itself. The columns with
            ' True as the third argument are the ones marked Chave, and they are the ones named in
            ' the primary key below.
            sSQL = sSQL & "DataGeracao  " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "qtdDepSF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "qtdDepIRRF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indMV " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "infComplNmTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "infComplDtNascto " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "infComplCodCBO " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "infComplNatAtividade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "infComplQtdDiasTrab " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            ' The five key columns give one row per generation date and time, company, Competencia
            ' and cpfTrab. The child tables created next start their keys with the same five
            ' columns, but no foreign key is written, so the statements set up no link between the
            ' tables.
            sSQL = sSQL & "Constraint PK_S1200REM "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"

            ' Tablespaces are named only when mClasseBD is 1: the key index goes to gsTSINDEX
            ' inside the parentheses and the table goes to gsTSDADOS after them. Every other class
            ' simply closes the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 1 leads to label 0, the next step. Pushed numbers 1 to 4 each land one label
            ' lower, while from 5 to 51 the pushed number equals the label it leads to.
            p_nNivel.Push(1)
            GoTo ExecutarSQL
        End If

0:      If Not fSeJaExisteTabela("ESO_S1200_REMUN_OUTR_REM_MV") Then

            ' Extra rows under an ESO_S1200_REMUN key. The key adds OutrRemTpInsc and
            ' OutrRemNrInsc, so one worker line in a generation can hold one row per inscription
            ' pair, each with its own OutrRemVlrRemunOE.
            sProcesso = "Criando ESO_S1200_REMUN_OUTR_REM_MV"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_OUTR_REM_MV ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "OutrRemTpInsc " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "OutrRemNrInsc " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "OutrRemVlrRemunOE " & fTpDado(7, 0, False, 0)


            sSQL = sSQL & "Constraint PK_S1200MV "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, OutrRemTpInsc, OutrRemNrInsc)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 2 leads to label 1, the judicial process table.
            p_nNivel.Push(2)
            GoTo ExecutarSQL
        End If

1:      If Not fSeJaExisteTabela("ESO_S1200_REMUN_PROC_JUDICIAL") Then

            ' The parent key plus ProcJudTpTrib and ProcJudNrProcJud, with no columns outside the
            ' key. Each row only records that such a pair exists for that worker line.
            sProcesso = "Criando ESO_S1200_REMUN_PROC_JUDICIAL"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_PROC_JUDICIAL ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ProcJudTpTrib " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0) 'Chave

            sSQL = sSQL & "Constraint PK_S1200PROCJUD "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ProcJudTpTrib, ProcJudNrProcJud)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 3 leads to label 2, which clears lSecurity before the ESO_S1200_REMUN_REC
            ' check.
            p_nNivel.Push(3)
            GoTo ExecutarSQL
        End If

2:      lSecurity = False
        ' lSecurity stays False from here unless this table is created now. The Else branch jumps
        ' past label 3, so an existing table never switches the index rebuild on.
        If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC") Then

            sProcesso = "Criando ESO_S1200_REMUN_REC"

            ' The column list has no dtPgto or MatrESocial. The two ALTER steps that follow add
            ' them to new and older tables alike, and the IX1_S1200RREC index built later depends
            ' on dtPgto being there.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            ' CodPessoa is a key column even though it is listed after vrRec. Key order comes only
            ' from the Primary Key clause, where CodPessoa comes last.
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "indSimples " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "grauExp " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RC "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto,  CodPessoa)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 4 leads to label 3, which sets lSecurity to True and falls into the dtPgto
            ' check. This is the only way into label 3, including the case where the create failed
            ' and was skipped in Sair.
            p_nNivel.Push(4)
            GoTo ExecutarSQL
        Else
            ' Skips label 3 and leaves lSecurity False, so labels 50 to 59 are bypassed when the
            ' table already existed.
            GoTo 4
        End If

3:      lSecurity = True
4:      If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC", "dtPgto") Then
            ' Adds dtPgto when it is absent. No space is written after the table name, so whatever
            ' separates it from the column comes from sInc and sAP, and sFP ends the statement.
            ' These ALTER steps pass 4 as the last fTpDado argument, where the create lists pass
            ' 0.
            sProcesso = "Alterando ESO_S1200_REMUN_REC"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC" & sInc & sAP
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            ' Returns to label 5, the MatrESocial check on the same table.
            p_nNivel.Push(5)
            GoTo ExecutarSQL
        End If

5:      If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC", "MatrESocial") Then
            ' Added as a statement of its own after dtPgto, so a failure in one ALTER can be
            ' skipped in Sair without losing the other.
            sProcesso = "Alterando ESO_S1200_REMUN_REC"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC" & sInc & sAP
            sSQL = sSQL & "MatrESocial " & fTpDado(10, 30, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(6)
            GoTo ExecutarSQL
        End If

6:      If fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") AndAlso Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS", "ideEstabLotTpInsc") Then
            ' An existing ESO_S1200_REMUN_REC_ITENS without ideEstabLotTpInsc is dropped, which
            ' deletes its rows; the next step then finds the table missing and creates it with the
            ' current columns. AndAlso keeps the column check from running when the table is not
            ' there at all.
            sProcesso = "Alterando ESO_S1200_REMUN_REC_ITENS"
            sSQL = "DROP TABLE ESO_S1200_REMUN_REC_ITENS"

            ' Returns to label 7, whose existence test now fails and triggers the create.
            p_nNivel.Push(7)
            GoTo ExecutarSQL

        End If

7:      If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") Then

            ' Item rows per receipt. The key adds ideRecPgto, ideChaveLocal, CodPessoa and codRubr
            ' to the worker key, so one row holds one codRubr for one location and person within a
            ' receipt.
            sProcesso = "Criando ESO_S1200_REMUN_REC_ITENS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_ITENS ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCIT "
            ' Nine key columns, while the ideEstabLot columns stay outside the key. The drop test
            ' before this step relies on ideEstabLotTpInsc being created here.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, ideChaveLocal,CodPessoa,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(8)
            GoTo ExecutarSQL
        End If

8:      If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO") Then

            ' Pension rows per receipt and location, one per cpfBenef. This table has no
            ' marker-column drop step in front of it, unlike ITENS, PLSAUOP and PLSAUOPDP.
            sProcesso = "Criando ESO_S1200_REMUN_REC_PENSAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PENSAO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "cpfBenef " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "dtNasctoBenef " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmBenefic " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "vlrPensao " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCPE "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal,cpfBenef)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 9 leads to label 9, the marker test for ESO_S1200_REMUN_REC_PLSAUOP.
            p_nNivel.Push(9)
            GoTo ExecutarSQL
        End If

9:      If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOP") AndAlso Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PLSAUOP", "ideEstabLotTpInsc") Then
            ' Same drop-and-recreate test as for the items table, with ideEstabLotTpInsc as the
            ' marker column. The drop loses the table's rows.
            sProcesso = "Alterando ESO_S1200_REMUN_REC_PLSAUOP"
            sSQL = "DROP TABLE ESO_S1200_REMUN_REC_PLSAUOP"

            p_nNivel.Push(10)
            GoTo ExecutarSQL

        End If

10:     If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOP") Then

            ' Recreated with ideEstabLotTpInsc present, so the test before it will not drop this
            ' table again on a later run. The key gives one row per cnpjOper within a receipt and
            ' location.
            sProcesso = "Criando ESO_S1200_REMUN_REC_PLSAUOP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PLSAUOP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "cnpjOper " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "regANS " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "vrPgTit " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCPLOP "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal,cnpjOper)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(11)
            GoTo ExecutarSQL
        End If

11:     If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") AndAlso Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PLSAUOPDP", "ideEstabLotTpInsc") Then
            ' Same marker test for ESO_S1200_REMUN_REC_PLSAUOPDP, placed after its PLSAUOP sibling
            ' has been rebuilt.
            sProcesso = "Alterando ESO_S1200_REMUN_REC_PLSAUOPDP"
            sSQL = "DROP TABLE ESO_S1200_REMUN_REC_PLSAUOPDP"

            p_nNivel.Push(12)
            GoTo ExecutarSQL

        End If

12:     If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then

            ' NroSeq closes the key, so several rows under the same cnpjOper differ only by that
            ' sequence number. cpfDep is optional and outside the key.
            sProcesso = "Criando ESO_S1200_REMUN_REC_PLSAUOPDP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PLSAUOPDP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "cnpjOper " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "NroSeq " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "cpfDep " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmDep " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "relDep " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "vlrPgDep " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCPLODP "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,ideChaveLocal,cnpjOper, NroSeq)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(13)
            GoTo ExecutarSQL
        End If

13:     If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            ' Labels 13 to 17 replace an older ESO_S1200_REMUN_REC_PA. A copy that still has
            ' perRef is dropped here, and its two child tables are dropped at labels 14 and 15. A
            ' copy without perRef, or no table at all, jumps straight to label 16.
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "perRef") Then
                ' Dropping the header first means labels 14 and 15 always follow it, whatever the
                ' child tables look like.
                sSQL = "DROP TABLE ESO_S1200_REMUN_REC_PA"

                p_nNivel.Push(14)
                GoTo ExecutarSQL

            Else
                GoTo 16
            End If

        Else
            GoTo 16
        End If

14:     sSQL = "DROP TABLE ESO_S1200_REMUN_REC_ITENS_PA"

        ' Labels 14 and 15 run only after the drop at step 13 and do not test for their tables
        ' first. If a child table is absent, the DROP fails into Sair, where answering Yes moves
        ' on to the next statement in the chain.
        p_nNivel.Push(15)
        GoTo ExecutarSQL


15:     sSQL = "DROP TABLE ESO_S1200_REMUN_REC_PENSAO_PA"

        ' Returns to label 16, which checks the header again. Since it was just dropped, the vrReq
        ' test finds nothing and control falls to the create at label 17.
        p_nNivel.Push(16)
        GoTo ExecutarSQL


16:     If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            ' A header that already lacks perRef but still has vrReq is dropped here on its own;
            ' its child tables are not touched, and label 17 recreates the header.
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "vrReq") Then

                sSQL = "DROP TABLE ESO_S1200_REMUN_REC_PA"

                p_nNivel.Push(17)
                GoTo ExecutarSQL

            End If

        End If

17:     If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then

            ' Rebuilt header, keyed by ideChavePeriodo and CodPessoa. ideRecPgto is only an
            ' ordinary column here, and the table has neither perRef nor vrReq, so neither drop
            ' test fires on the next run.
            sProcesso = "Criando ESO_S1200_REMUN_REC_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "dtAcConv " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "tpAcConv " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "indSimples " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "grauExp " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(18)
            GoTo ExecutarSQL
        End If

18:     If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "dtPgto") Then
            ' dtPgto and MatrESocial are added by ALTER even right after the create above, as for
            ' ESO_S1200_REMUN_REC. IX1_S1200RRECPA later indexes dtPgto.
            sProcesso = "Alterando ESO_S1200_REMUN_REC_PA"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC_PA" & sInc & sAP
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(19)
            GoTo ExecutarSQL
        End If

19:     If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "MatrESocial") Then
            sProcesso = "Alterando ESO_S1200_REMUN_REC_PA"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC_PA" & sInc & sAP
            sSQL = sSQL & "MatrESocial " & fTpDado(10, 30, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(20)
            GoTo ExecutarSQL
        End If

20:     If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS_PA") Then

            ' Items for the rebuilt header. perRef is a key column here next to ideChavePeriodo,
            ' so one period key can hold items for several reference periods.
            sProcesso = "Criando ESO_S1200_REMUN_REC_ITENS_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_ITENS_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "perRef " & fTpDado(10, 7, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCITPA "
            ' Ten key columns. Any change to this list or to the header key has to keep
            ' ideChavePeriodo in both, since it is the only column tying items to their header.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef, ideChaveLocal,CodPessoa,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(21)
            GoTo ExecutarSQL
        End If

21:     If Not fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO_PA") Then

            ' Pension rows under the same ideChavePeriodo and perRef pair, one per cpfBenef,
            ' location and person.
            sProcesso = "Criando ESO_S1200_REMUN_REC_PENSAO_PA"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1200_REMUN_REC_PENSAO_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "perRef " & fTpDado(10, 7, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "dtNasctoBenef " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmBenefic " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "vlrPensao " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1200RCPEPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,perRef, ideChaveLocal,CodPessoa, cpfBenef)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(22)
            GoTo ExecutarSQL
        End If

22:     If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAG") Then
            ' An ESO_S1210_PAGTO_REND_TRAB_PAG without CodPessoa marks the older layout. The
            ' header ESO_S1210_PAGTO_REND_TRAB is dropped first and the PAG table at label 23,
            ' then labels 24 and 25 create both again. When PAG is missing or already has
            ' CodPessoa, control jumps to 24.
            If Not fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB_PAG", "CodPessoa") Then
                sSQL = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB"

                p_nNivel.Push(23)
                GoTo ExecutarSQL

            Else
                GoTo 24
            End If

        Else
            GoTo 24
        End If

23:     sSQL = "DROP TABLE ESO_S1210_PAGTO_REND_TRAB_PAG"

        ' Returns to label 24, where the header is now missing and is created again.
        p_nNivel.Push(24)
        GoTo ExecutarSQL

24:     If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then

            ' The header has the same five-column key as ESO_S1200_REMUN, with no qtdDep or
            ' infCompl columns.
            sProcesso = "Criando ESO_S1210_PAGTO_REND_TRAB"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S1210RNTR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(25)
            GoTo ExecutarSQL
        End If

25:     If Not fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAG") Then

            ' Payment detail rows, where chvIdentificacao and chvSegmento extend the worker key
            ' and CodPessoa stays an ordinary column. Its presence is what the drop test at label
            ' 22 reads, so removing it from this list would make every run drop both S1210 tables.
            sProcesso = "Criando ESO_S1210_PAGTO_REND_TRAB_PAG"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1210_PAGTO_REND_TRAB_PAG ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "indResBr " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "tpPgto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "chvSegmento " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "perRefFol " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "vlrPgtoFol " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ideRecPgtoFol " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "vlrPgtoRes " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ideRecPgtoRes " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "nrReqArqRes " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "codPaisExt " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "indNIFExt " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nifBenefExt " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dscLogradExt " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "nrLogradExt " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "complemExt " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "bairroExt " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nmCidExt " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "codPostalExt " & fTpDado(10, 20, False, 0)

            sSQL = sSQL & "Constraint PK_S1210RNTRPAG "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, chvIdentificacao, chvSegmento)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(26)
            GoTo ExecutarSQL
        End If

26:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS") Then

            ' ESO_S1202_RMRPPS and its child tables follow the S1200 set: the same header key and
            ' fewer columns. Only the _PA header gets a drop-and-recreate chain.
            sProcesso = "Criando ESO_S1202_RMRPPS"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS ("
            sSQL = sSQL & "DataGeracao  " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "qtdDepIRRF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S1202REM "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(27)
            GoTo ExecutarSQL
        End If

27:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_PROC_JUDICIAL") Then

            ' Same layout as ESO_S1200_REMUN_PROC_JUDICIAL: the header key plus the process pair,
            ' with no other columns.
            sProcesso = "Criando ESO_S1202_RMRPPS_PROC_JUDICIAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_PROC_JUDICIAL ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ProcJudTpTrib " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0) 'Chave

            sSQL = sSQL & "Constraint PK_S1202PROCJUD "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ProcJudTpTrib, ProcJudNrProcJud)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(28)
            GoTo ExecutarSQL
        End If

28:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC") Then

            ' Receipt rows keyed like ESO_S1200_REMUN_REC but without indSimples and grauExp.
            ' dtPgto and MatrESocial come from the next two ALTER steps, and IX1_S1202RREC relies
            ' on dtPgto.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RC "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, CodPessoa)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(29)
            GoTo ExecutarSQL

        End If

29:     If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC", "dtPgto") Then
            ' Adds dtPgto the same way as for ESO_S1200_REMUN_REC, with sInc, sAP and sFP around
            ' the column.
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC" & sInc & sAP
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(30)
            GoTo ExecutarSQL
        End If

30:     If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC", "MatrESocial") Then
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC" & sInc & sAP
            sSQL = sSQL & "MatrESocial " & fTpDado(10, 30, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(31)
            GoTo ExecutarSQL
        End If

31:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS") Then

            ' Items here have no location columns and no ideChaveLocal, so the key is receipt,
            ' person and codRubr on top of the worker key.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_ITENS"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_ITENS ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCIT "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, CodPessoa,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(32)
            GoTo ExecutarSQL
        End If

32:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO") Then

            ' Pensions per receipt keyed by cpfBenef, without location columns.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PENSAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PENSAO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "cpfBenef " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "dtNasctoBenef " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmBenefic " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "vlrPensao " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCPE "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,cpfBenef)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(33)
            GoTo ExecutarSQL
        End If

33:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOP") Then

            ' One row per cnpjOper within a receipt, again without ideChaveLocal.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PLSAUOP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PLSAUOP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "cnpjOper " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "regANS " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "vrPgTit " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCPLOP "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,cnpjOper)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(34)
            GoTo ExecutarSQL
        End If


34:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then

            ' NroSeq again closes the key, telling apart rows under the same cnpjOper.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "cnpjOper " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "NroSeq " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "cpfDep " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtNasctoDep " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmDep " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "relDep " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "vlrPgDep " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCPLODP "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, CodPessoa, ideRecPgto,cnpjOper, NroSeq)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(35)
            GoTo ExecutarSQL
        End If

35:     If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            ' Same replacement chain as labels 13 to 17, for the S1202 _PA tables. A header with
            ' perRef is dropped together with its two child tables at labels 36 and 37; otherwise
            ' control jumps to 38.
            If fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "perRef") Then
                sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PA"

                p_nNivel.Push(36)
                GoTo ExecutarSQL

            Else
                GoTo 38
            End If

        Else
            GoTo 38
        End If

36:     sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_ITENS_PA"

        ' Like labels 14 and 15, the drops at labels 36 and 37 do not test for their tables and
        ' run only after the header drop above.
        p_nNivel.Push(37)
        GoTo ExecutarSQL


37:     sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PENSAO_PA"

        ' Returns to label 38, where the header is gone and control falls to the create at label
        ' 39.
        p_nNivel.Push(38)
        GoTo ExecutarSQL


38:     If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            ' A header without perRef but with vrReq is dropped on its own, and label 39 recreates
            ' it.
            If fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "vrReq") Then

                sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PA"

                p_nNivel.Push(39)
                GoTo ExecutarSQL

            End If

        End If

39:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then

            ' Rebuilt S1202 header keyed by ideChavePeriodo and CodPessoa, with ideRecPgto as an
            ' ordinary column. It matches ESO_S1200_REMUN_REC_PA except that it has no indSimples
            ' or grauExp.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(40)
            GoTo ExecutarSQL
        End If

40:     If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "dtPgto") Then
            ' dtPgto and then MatrESocial are added as for the other receipt tables.
            ' IX1_S1202RRECPA later indexes dtPgto.
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC_PA"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_PA" & sInc & sAP
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(41)
            GoTo ExecutarSQL
        End If

41:     If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "MatrESocial") Then
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC_PA"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_PA" & sInc & sAP
            sSQL = sSQL & "MatrESocial " & fTpDado(10, 30, False, 4)
            sSQL = sSQL & sFP

            p_nNivel.Push(42)
            GoTo ExecutarSQL
        End If

42:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS_PA") Then

            ' perRef joins the key next to ideChavePeriodo, as in ESO_S1200_REMUN_REC_ITENS_PA,
            ' but there is no ideChaveLocal or location columns.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_ITENS_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_ITENS_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "perRef " & fTpDado(10, 7, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCITPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef,CodPessoa,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(43)
            GoTo ExecutarSQL
        End If

43:     If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO_PA") Then

            ' Pensions per period key and perRef, one per cpfBenef and person, without location
            ' columns.
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PENSAO_PA"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PENSAO_PA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "perRef " & fTpDado(10, 7, True, 0) 'Chave
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "dtNasctoBenef " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nmBenefic " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "vlrPensao " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1202RCPEPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef, CodPessoa, cpfBenef)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(44)
            GoTo ExecutarSQL
        End If

44:     If Not fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then

            ' Keyed by branch instead of worker: NroFilial, cnpjSind, tpInscContr and nrInscContr
            ' follow the four common columns. That gives one row per combination of these within a
            ' branch in a generation.
            sProcesso = "Criando ESO_S1270_CAD_TRAB_AVUL_NP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1270_CAD_TRAB_AVUL_NP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "cnpjSind " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "nomeSind " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "fpasSind " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codTercs " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "tpInscContr " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "nrInscContr " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "vlrRemun " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vr13 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrDescCP " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1270 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, cnpjSind, tpInscContr, nrInscContr )"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(45)
            GoTo ExecutarSQL
        End If

45:     If Not fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then

            ' One row per NroFilial and cnpjOpPortuario in a generation, with the remaining
            ' columns optional.
            sProcesso = "Criando ESO_S1280_INFO_COMPL_PERIODIC"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1280_INFO_COMPL_PERIODIC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "indSubstPatr " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "percRedContrib " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "cnpjOpPortuario " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "indSubstPatrOpPort " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "percRedContribOpPort " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "fatorMes " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "fator13 " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1280 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, cnpjOpPortuario)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(46)
            GoTo ExecutarSQL
        End If

46:     If Not fSeJaExisteTabela("ESO_S1300_CONTR_SIND_PATRON") Then

            ' One row per NroFilial and cnpjSindic in a generation.
            sProcesso = "Criando ESO_S1300_CONTR_SIND_PATRON"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1300_CONTR_SIND_PATRON ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "cnpjSindic " & fTpDado(10, 20, True, 0) 'Chave
            sSQL = sSQL & "tpContribSind " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtRecolhCS " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "vlrContribSind " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrEncContrSinc " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1300 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, cnpjSindic)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(47)
            GoTo ExecutarSQL
        End If

47:     If Not fSeJaExisteTabela("ESO_S1298_REABERTURA_EVENTO") Then

            ' Keyed only by the four common columns and NroFilial, so a generation holds one row
            ' per branch. The table carries only the event columns shared by the other headers
            ' plus nrReciboRetorno.
            sProcesso = "Criando ESO_S1298_REABERTURA_EVENTO"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1298_REABERTURA_EVENTO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1298 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(48)
            GoTo ExecutarSQL
        End If

48:     If Not fSeJaExisteTabela("ESO_S1299_FECHAMENTO_EVENTO") Then

            ' Same per-branch key as ESO_S1298_REABERTURA_EVENTO, with nmResp, cpfResp, telefone
            ' and email and a set of one-character columns added.
            sProcesso = "Criando ESO_S1299_FECHAMENTO_EVENTO"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1299_FECHAMENTO_EVENTO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)

            sSQL = sSQL & "nmResp " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cpfResp " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "telefone " & fTpDado(10, 13, False, 0)
            sSQL = sSQL & "email " & fTpDado(10, 60, False, 0)

            sSQL = sSQL & "indApurAliqFap " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "evtRemun " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtPgtos " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtPgtosNI " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtAqProd " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtComProd " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtContratAvNP " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "evtInfoComplPer " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "compSemMovto " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "movFinancSocios " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1299 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(49)
            GoTo ExecutarSQL
        End If

49:     If Not fSeJaExisteTabela("ESO_S1220_PAGTO_BENEF_NI") Then

            ' dtPgto is part of the key here, so a branch can hold one row per payment date in a
            ' generation.
            sProcesso = "Criando ESO_S1220_PAGTO_BENEF_NI"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1220_PAGTO_BENEF_NI ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)

            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "perRef " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "vlrLiq " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrReaj " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vlrIRRF " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_S1220 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, dtPgto)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(50)
            GoTo ExecutarSQL
        End If

50:     If lSecurity Then
            ' Labels 50 to 59 run only when lSecurity is True; otherwise control jumps to label
            ' 60. Each index is dropped and created again, and the DROP form depends on mClasseBD:
            ' 0 names the table with ON, 2 writes table.index, and any other class uses the bare
            ' index name.
            If mClasseBD = 0 Then
                sSQL = "DROP INDEX IX1_NROCPF ON PESSOA_FISICA"

                ' The three pushes 51, 52 and 53 all lead to label 51, so the create follows
                ' whichever DROP form ran.
                p_nNivel.Push(51)
                GoTo ExecutarSQL

            ElseIf mClasseBD = 2 Then
                sSQL = "DROP INDEX PESSOA_FISICA.IX1_NROCPF"

                p_nNivel.Push(52)
                GoTo ExecutarSQL
            Else
                sSQL = "DROP INDEX IX1_NROCPF"

                p_nNivel.Push(53)
                GoTo ExecutarSQL
            End If
        Else
            GoTo 60
        End If

51:     sSQL = "CREATE INDEX "
        ' Recreates IX1_NROCPF on PESSOA_FISICA(pfiCPFNumeroDigito). For mClasseBD 1 only the
        ' index is placed in gsTSINDEX, without the USING INDEX form used inside CREATE TABLE.
        sSQL = sSQL & "IX1_NROCPF"
        sSQL = sSQL & " ON PESSOA_FISICA(pfiCPFNumeroDigito)"

        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        ' Case 54 leads to label 52, the next drop-and-create pair.
        p_nNivel.Push(54)
        GoTo ExecutarSQL

52:     If mClasseBD = 0 Then
            ' If IX1_S1200RREC does not exist, the DROP fails into Sair. Answering Yes there still
            ' reaches the create at label 53, because the pushed number is popped as usual.
            sSQL = "DROP INDEX IX1_S1200RREC ON ESO_S1200_REMUN_REC"

            p_nNivel.Push(55)
            GoTo ExecutarSQL

        ElseIf mClasseBD = 2 Then
            sSQL = "DROP INDEX ESO_S1200_REMUN_REC.IX1_S1200RREC"

            p_nNivel.Push(56)
            GoTo ExecutarSQL
        Else
            sSQL = "DROP INDEX IX1_S1200RREC"

            p_nNivel.Push(57)
            GoTo ExecutarSQL
        End If

53:     sSQL = "CREATE INDEX "
        ' Indexes ESO_S1200_REMUN_REC on CodEmpresa and dtPgto. dtPgto is checked and added at
        ' label 4, earlier in the same run.
        sSQL = sSQL & "IX1_S1200RREC"
        sSQL = sSQL & " ON ESO_S1200_REMUN_REC(CodEmpresa, dtPgto)"

        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        ' Case 58 leads to label 54, the _PA index pair.
        p_nNivel.Push(58)
        GoTo ExecutarSQL


54:     If mClasseBD = 0 Then
            ' Same three DROP forms for IX1_S1200RRECPA; pushes 59 to 61 all lead to the create at
            ' label 55.
            sSQL = "DROP INDEX IX1_S1200RRECPA ON ESO_S1200_REMUN_REC_PA"

            p_nNivel.Push(59)
            GoTo ExecutarSQL

        ElseIf mClasseBD = 2 Then
            sSQL = "DROP INDEX ESO_S1200_REMUN_REC_PA.IX1_S1200RRECPA"

            p_nNivel.Push(60)
            GoTo ExecutarSQL
        Else
            sSQL = "DROP INDEX IX1_S1200RRECPA"

            p_nNivel.Push(61)
            GoTo ExecutarSQL
        End If

55:     sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_S1200RRECPA"
        ' Same two index columns as IX1_S1200RREC, on the _PA header whose dtPgto comes from label
        ' 18.
        sSQL = sSQL & " ON ESO_S1200_REMUN_REC_PA(CodEmpresa, dtPgto)"

        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        p_nNivel.Push(62)
        GoTo ExecutarSQL

56:     If mClasseBD = 0 Then
            ' Drop of IX1_S1202RREC; pushes 63 to 65 all lead to label 57.
            sSQL = "DROP INDEX IX1_S1202RREC ON ESO_S1202_RMRPPS_REC"

            p_nNivel.Push(63)
            GoTo ExecutarSQL

        ElseIf mClasseBD = 2 Then
            sSQL = "DROP INDEX ESO_S1202_RMRPPS_REC.IX1_S1202RREC"

            p_nNivel.Push(64)
            GoTo ExecutarSQL
        Else
            sSQL = "DROP INDEX IX1_S1202RREC"

            p_nNivel.Push(65)
            GoTo ExecutarSQL
        End If

57:     sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_S1202RREC"
        ' The dtPgto indexed here comes from the ALTER at label 29.
        sSQL = sSQL & " ON ESO_S1202_RMRPPS_REC(CodEmpresa, dtPgto)"

        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        p_nNivel.Push(66)
        GoTo ExecutarSQL


58:     If mClasseBD = 0 Then
            ' Drop of IX1_S1202RRECPA; pushes 67 to 69 all lead to label 59.
            sSQL = "DROP INDEX IX1_S1202RRECPA ON ESO_S1202_RMRPPS_REC_PA"

            p_nNivel.Push(67)
            GoTo ExecutarSQL

        ElseIf mClasseBD = 2 Then
            sSQL = "DROP INDEX ESO_S1202_RMRPPS_REC_PA.IX1_S1202RRECPA"

            p_nNivel.Push(68)
            GoTo ExecutarSQL

        Else
            sSQL = "DROP INDEX IX1_S1202RRECPA"

            p_nNivel.Push(69)
            GoTo ExecutarSQL

        End If

59:     sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_S1202RRECPA"
        ' The last index of the block, relying on dtPgto from label 40.
        sSQL = sSQL & " ON ESO_S1202_RMRPPS_REC_PA(CodEmpresa, dtPgto)"

        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        ' Case 70 leads to label 60, where the index block ends. With lSecurity False, the jump at
        ' label 50 goes there directly.
        p_nNivel.Push(70)
        GoTo ExecutarSQL


60:     If Not fSeJaExisteTabela("ESO_S2299_REMUN") Then

            ' Keyed by chvIdentificacao instead of cpfTrab, which is an ordinary column here. The
            ' child tables below also hang off chvIdentificacao.
            sProcesso = "Criando ESO_S2299_REMUN"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN ("
            sSQL = sSQL & "DataGeracao  " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "mtvDeslig " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "dtDeslig " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "indPagtoAPI " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "dtProjFimAPI " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "percAliment " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "nrCertObito " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "nrProcTrab " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "cnpjSucessora " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtFimQuar " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtAsoDem " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrCRM " & fTpDado(10, 15, False, 0)
            sSQL = sSQL & "ufCRM " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S2299REM "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(71)
            GoTo ExecutarSQL
        End If

61:     If Not fSeJaExisteTabela("ESO_S2299_REMUN_PROC_JUDICIAL") Then

            ' The process pair is added to the chvIdentificacao key, with no other columns.
            sProcesso = "Criando ESO_S2299_REMUN_PROC_JUDICIAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_PROC_JUDICIAL ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "ProcJudTpTrib " & fTpDado(3, 0, True, 0) 'Chave
            sSQL = sSQL & "ProcJudNrProcJud " & fTpDado(10, 50, True, 0) 'Chave

            sSQL = sSQL & "Constraint PK_S2299PROCJUD "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ProcJudTpTrib, ProcJudNrProcJud)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(72)
            GoTo ExecutarSQL
        End If

62:     If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC") Then

            ' dtPgto is part of this create list, so no ALTER step follows for it.
            sProcesso = "Criando ESO_S2299_REMUN_REC"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "indSimples " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "grauExp " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Constraint PK_S2299RC "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(73)
            GoTo ExecutarSQL
        End If

63:     If Not fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS") Then

            ' Items keyed by receipt, ideChaveLocal and codRubr under chvIdentificacao, with no
            ' CodPessoa or matricula.
            sProcesso = "Criando ESO_S2299_REMUN_REC_ITENS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2299_REMUN_REC_ITENS ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S2299RCIT "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto, ideChaveLocal,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(74)
            GoTo ExecutarSQL
        End If

64:     If fSeJaExisteTabela("ESO_S2399_REMUN") Then
            ' An ESO_S2399_REMUN without codCateg marks the older layout. It is dropped,
            ' ESO_S2399_REMUN_REC and ESO_S2399_REMUN_REC_ITENS follow at labels 65 and 66, and
            ' labels 67 to 69 recreate all three; otherwise control jumps to 67.
            If Not fSeJaExisteColuna("ESO_S2399_REMUN", "codCateg") Then
                sSQL = "DROP TABLE ESO_S2399_REMUN"

                p_nNivel.Push(75)
                GoTo ExecutarSQL

            Else
                GoTo 67
            End If

        Else
            GoTo 67
        End If

65:     sSQL = "DROP TABLE ESO_S2399_REMUN_REC"

        ' Like the other chained drops, labels 65 and 66 run only after the header drop and do not
        ' test for their tables first.
        p_nNivel.Push(76)
        GoTo ExecutarSQL


66:     sSQL = "DROP TABLE ESO_S2399_REMUN_REC_ITENS"

        p_nNivel.Push(77)
        GoTo ExecutarSQL


67:     If Not fSeJaExisteTabela("ESO_S2399_REMUN") Then

            ' Recreated with codCateg, so the test at label 64 leaves it alone on later runs.
            sProcesso = "Criando ESO_S2399_REMUN"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN ("
            sSQL = sSQL & "DataGeracao  " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "mtvDeslig " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "dtDeslig " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtFimQuar " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S2399REM "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(78)
            GoTo ExecutarSQL
        End If

68:     If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC") Then

            ' Same layout as ESO_S2299_REMUN_REC, with dtPgto already in the create list.
            sProcesso = "Criando ESO_S2399_REMUN_REC"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "vrRec " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "indSimples " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "grauExp " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtPgto " & fTpDado(8, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S2399RC "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            p_nNivel.Push(79)
            GoTo ExecutarSQL
        End If

69:     If Not fSeJaExisteTabela("ESO_S2399_REMUN_REC_ITENS") Then

            ' Same layout as ESO_S2299_REMUN_REC_ITENS, keyed under chvIdentificacao.
            sProcesso = "Criando ESO_S2399_REMUN_REC_ITENS"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2399_REMUN_REC_ITENS ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0) 'Chave
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0) 'Chave
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0) 'Chave
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0) 'Chave

            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "ideRecPgto " & fTpDado(4, 0, True, 0) 'Chave
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ideEstabLotCodLotacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(10, 50, True, 0) 'Chave
            sSQL = sSQL & "codRubr " & fTpDado(10, 30, True, 0) 'Chave
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S2399RCIT "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, ideRecPgto, ideChaveLocal,codRubr)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 80 leads to FimProcesso; it is the only pushed number that ends the run.
            p_nNivel.Push(80)
            GoTo ExecutarSQL
        End If

        ' Reached when ESO_S2399_REMUN_REC_ITENS already exists, so the last step has nothing to
        ' run.
        GoTo FimProcesso

' The message carries the error, the step text from sProcesso and the full statement, so the user
' can see which DDL failed.
Sair:   sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL

        ' With Yes, Resume Next carries on from the statement after the one that failed. For a
        ' failed DDL statement that point is still inside ExecutarSQL, so the counter advances and
        ' the pushed step number is popped as if the statement had run. The question text is
        ' appended right after the statement.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        ' Stopping leaves the error text as the result instead of the empty string that
        ' FimProcesso sets.
        fSvcPack669D = sMsg

        ' Resume clears the error state and goes to TerminaSetup, closing the progress display
        ' without passing FimProcesso.
        Resume TerminaSetup

ExecutarSQL:
        ' sSQL is passed to AtualizaPostgres before it is executed. An error from either call
        ' lands in Sair with sSQL still holding this statement.
        Call AtualizaPostgres(sSQL)

        ' Runs the statement on the connection held in mHdlADO; nothing reads a result from it.
        Call mHdlADO.Execute(sSQL)

        ' For mClasseBD 0 only, each table just created is passed by name to sSetPermiteStrNula.
        ' ALTER, DROP and CREATE INDEX statements lack the prefix, so InStr returns 0 and the
        ' block is skipped.
        If mClasseBD = 0 Then
            nPosSupres = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")

            If nPosSupres Then
                nPosTabela = InStr(sSQL, "(")
                ' Every CREATE TABLE statement starts with the prefix, so nPosSupres is 1, and the
                ' name runs from just past the prefix up to the first "(". With prefix length L
                ' and "(" at P, Mid starts at 1 + L and takes P - 1 - L characters: for L = 20 and
                ' P = 50 it reads 29 characters from position 21, and Trim removes the surrounding
                ' spaces.
                sNomeTabela = Trim(Mid(sSQL, nPosSupres + Len("CREATE " & mTableComplemento & " TABLE"), nPosTabela - nPosSupres - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Counts the statement, including one skipped after an error, and scales the count by nIt
        ' for the bar.
        nCont = nCont + 1
        nPosSupres = oProg.CR_SetProgresso(sProcesso, nCont * nIt)
        DoEvents6()

ContinuarProximo:

        ' The stack is empty only if ExecutarSQL was entered without a Push. Error 3 then goes to
        ' Sair like any other failure, so every new step must push before it jumps.
        If p_nNivel.Count = 0 Then
            Err.Raise(3) ' (Return without GoSub)
        End If

        ' Maps the popped number to the next label. Cases 1 to 4 lead one label lower and cases 5
        ' to 51 lead to the label of the same number. From 52 on, several numbers share a target
        ' because the three DROP INDEX forms meet at one create label.
        Select Case p_nNivel.Pop()
            Case 1
                GoTo 0
            Case 2
                GoTo 1
            Case 3
                GoTo 2
            Case 4
                GoTo 3
            Case 5
                GoTo 5
            Case 6
                GoTo 6
            Case 7
                GoTo 7
            Case 8
                GoTo 8
            Case 9
                GoTo 9
            Case 10
                GoTo 10
            Case 11
                GoTo 11
            Case 12
                GoTo 12
            Case 13
                GoTo 13
            Case 14
                GoTo 14
            Case 15
                GoTo 15
            Case 16
                GoTo 16
            Case 17
                GoTo 17
            Case 18
                GoTo 18
            Case 19
                GoTo 19
            Case 20
                GoTo 20
            Case 21
                GoTo 21
            Case 22
                GoTo 22
            Case 23
                GoTo 23
            Case 24
                GoTo 24
            Case 25
                GoTo 25
            Case 26
                GoTo 26
            Case 27
                GoTo 27
            Case 28
                GoTo 28
            Case 29
                GoTo 29
            Case 30
                GoTo 30
            Case 31
                GoTo 31
            Case 32
                GoTo 32
            Case 33
                GoTo 33
            Case 34
                GoTo 34
            Case 35
                GoTo 35
            Case 36
                GoTo 36
            Case 37
                GoTo 37
            Case 38
                GoTo 38
            Case 39
                GoTo 39
            Case 40
                GoTo 40
            Case 41
                GoTo 41
            Case 42
                GoTo 42
            Case 43
                GoTo 43
            Case 44
                GoTo 44
            Case 45
                GoTo 45
            Case 46
                GoTo 46
            Case 47
                GoTo 47
            Case 48
                GoTo 48
            Case 49
                GoTo 49
            Case 50
                GoTo 50
            Case 51
                GoTo 51
            ' Cases 52 and 53 are the other two DROP forms for IX1_NROCPF, so they join case 51 at
            ' label 51.
            Case 52
                GoTo 51
            Case 53
                GoTo 51
            Case 54
                GoTo 52
            ' Cases 55 to 57, 59 to 61, 63 to 65 and 67 to 69 each group the three DROP forms of
            ' one index in front of its create label.
            Case 55
                GoTo 53
            Case 56
                GoTo 53
            Case 57
                GoTo 53
            Case 58
                GoTo 54
            Case 59
                GoTo 55
            Case 60
                GoTo 55
            Case 61
                GoTo 55
            Case 62
                GoTo 56
            Case 63
                GoTo 57
            Case 64
                GoTo 57
            Case 65
                GoTo 57
            Case 66
                GoTo 58
            Case 67
                GoTo 59
            Case 68
                GoTo 59
            Case 69
                GoTo 59
            Case 70
                GoTo 60
            Case 71
                GoTo 61
            Case 72
                GoTo 62
            Case 73
                GoTo 63
            Case 74
                GoTo 64
            Case 75
                GoTo 65
            Case 76
                GoTo 66
            Case 77
                GoTo 67
            Case 78
                GoTo 68
            Case 79
                GoTo 69
            ' Only this case ends the run through FimProcesso.
            Case 80
                GoTo FimProcesso
        End Select

        ' Reached only when the popped number has no Case. The function then leaves without
        ' passing TerminaSetup and without setting its result.
        Exit Function

FimProcesso:

        ' Sets the bar to 100 whatever nCont reached, returns an empty string and falls through
        ' into TerminaSetup.
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack669D = ""

TerminaSetup:
        ' Both the finished path and the stop from Sair end here, so the progress display is
        ' closed either way.
        oProg.CR_Termina()
    End Function

End Module
