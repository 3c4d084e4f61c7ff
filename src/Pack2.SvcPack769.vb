Partial Module Pack2
    ' Database classes: en_Oracle guards the tablespace clauses (Oracle, 1), en_Sybase the class-4
    ' DEFAULT form (Sybase/SAP HANA, 4), en_Access the Access-only sSetPermiteStrNula (Access, 0).
    Private Enum enum_Classe_BD
        ''' <summary>
        ''' Any mClasseBD value other than these three takes the generic branches of the function.
        ''' Those are the named DROP CONSTRAINT form, DEFAULT(0) left as written, no USING INDEX or
        ''' TABLESPACE clauses, and no sSetPermiteStrNula call after a CREATE.
        ''' </summary>
        en_Access = 0
        en_Oracle = 1
        en_Sybase = 4
    End Enum

    ''' <summary>
    ''' Runs upgrade 769 as a chain of single SQL statements, each one executed through
    ''' ExcluiRegistros. The chain changes WEB_APROVACAO_STATUS, creates or alters the web
    ''' self-service tables, moves pending approval rows into them, and creates the history tables.
    ''' The function returns the error text when the user stops after a failure.
    ''' </summary>
    Function fSvcPack769() As String
        ' From here on, any runtime error jumps to TrataErro. That includes a failing statement, a
        ' recordset field read and a helper call. There the user chooses between resuming at the
        ' next statement and abandoning the upgrade.
        On Error GoTo TrataErro
        ' sSQL is the single statement buffer. Each step overwrites it, ExcluiRegistros executes
        ' it and TrataErro prints it. After an error it shows the text as it stood at that moment.
        ' If a field read fails while an insert is being assembled, that text is only partly
        ' built.
        Dim sSQL As String
        Dim Msg As String
        Dim sTabela As String
        ' PosIni and PosFim are Short and serve the Access table-name lookup in ExcluiRegistros.
        ' PosIni also receives the return value of CR_SetProgresso there. Between those two uses
        ' it is overwritten before it is read again.
        Dim PosIni As Short
        Dim PosFim As Short
        Dim NomeTabela As String
        ' hRSPessoas1 is the outer cursor over the pending approval rows of one Rotina. hRSPessoas
        ' is the inner cursor over the source rows of the person named by the current approval
        ' row. hRSData is a one-row existence check against the web table. Every migration section
        ' reuses these same three variables.
        Dim hRSPessoas1 As ADODB.Recordset
        Dim hRSPessoas As ADODB.Recordset
        Dim hRSData As ADODB.Recordset
        Dim sInc As String
        Dim sAP As String
        Dim StatusProgresso As Double
        Dim StatusIncremento As Integer
        Dim sAlt As String
        Dim sFP As String
        ' Pilha works as a return address for the shared ExcluiRegistros block. Every Push is
        ' followed at once by a jump to that block, and the block pops once. So between statements
        ' the stack holds at most one number, and nothing here ever nests deeper than that.
        Dim Pilha As Stack(Of Integer) = New Stack(Of Integer)()
        ' These window settings are applied before the first CR_SetProgresso call, so the window
        ' shows this title from the first progress message on.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 769"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement adds one to StatusIncremento, and the value passed to
        ' CR_SetProgresso is StatusIncremento times 100. After the fifth statement, for example,
        ' the value passed is 500.
        StatusProgresso = 100
        ' The counter is never reset between sections, so the value sent to CR_SetProgresso keeps
        ' rising through the whole upgrade. With 40 executed statements, the last call from
        ' ExcluiRegistros passes 4000. SetaVersao then sends a fixed 100.
        StatusIncremento = 0
        ' sInc, sAP and sFP are used by every ADD COLUMN statement below
        ' and are not assigned anywhere else in this function.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' This first call passes 100 (StatusProgresso times 1) under the label Verificação, before
        ' anything is executed. The first executed statement passes 100 again, because
        ' StatusIncremento has then become 1.
        Call oProg.CR_SetProgresso("Verificação", StatusProgresso * 1)
        ' DoEvents lets the progress window paint before the tablespace dialog or the first
        ' statement takes over the thread.
        VBLibrary.VB6Methods.DoEvents6()
        ' Only the Oracle class places tables in named tablespaces. Both names have to be known
        ' before any CREATE is built, because they are pasted straight into the statements. If
        ' either is missing, the user is asked for them in SPTablespace.
        If mClasseBD = enum_Classe_BD.en_Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' NomeTabela is set before the dialog is shown. An error raised while it is open, or
            ' while its result is checked, is reported under this process name.
            NomeTabela = "Solicitação Tablespaces"
            ' gfTSStatus is read right after this call, so the call must return only once the
            ' dialog has finished and left its result there.
            Call SPTablespace.Show(1, Nothing)
            ' If the tablespace dialog ends without a confirmed choice, the function returns this
            ' message before any DDL has run.
            If gfTSStatus = False Then
                fSvcPack769 = "Tablespaces não informadas!"
                ' CR_Termina also runs on this early exit, so the progress window opened above is
                ' closed before the function returns.
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If
        ' WEB_APROVACAO_STATUS has to gain NroReq and its wider key before any migration runs,
        ' because every approval insert below writes NroReq. When the column already exists, the
        ' whole change is skipped and the flow goes straight to the course table.
        If fSeJaExisteColuna("WEB_APROVACAO_STATUS", "NroReq") = False Then
            ' A table holds only one primary key, so the old key has to go before a new one that
            ' includes NroReq can be added. When NroReq is missing and PK_WAPROVST is not present,
            ' the drop is skipped and control falls into AlteraAprovacaoStatus directly, without a
            ' Push.
            If fSeJaExisteConstraint("WEB_APROVACAO_STATUS", "PK_WAPROVST") Then
                sSQL = "ALTER TABLE WEB_APROVACAO_STATUS DROP CONSTRAINT PK_WAPROVST"
                ' On the Sybase and Oracle classes the key is removed with DROP PRIMARY KEY, which
                ' needs no constraint name. The named DROP CONSTRAINT form is kept for every other
                ' class.
                If mClasseBD = enum_Classe_BD.en_Sybase Or mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = "ALTER TABLE WEB_APROVACAO_STATUS DROP PRIMARY KEY"
                End If
                ' Number 1 resumes at AlteraAprovacaoStatus. That is the same label reached by
                ' falling through when PK_WAPROVST is absent, so both paths add NroReq next.
                Pilha.Push(1)
                GoTo ExcluiRegistros
            End If
        Else
            GoTo CriaCurso
        End If
' Control arrives here only when NroReq is missing. It comes either after the old key has been
' dropped or directly when no PK_WAPROVST exists.
AlteraAprovacaoStatus:
        NomeTabela = "Alterando WEB_APROVACAO_STATUS"
        ' The table name is joined to sInc with no space, so sInc has to begin with its own
        ' separator for the statement to parse. StatusCurso and RequisFormacao put the space in
        ' themselves.
        sSQL = "ALTER TABLE WEB_APROVACAO_STATUS" & sInc & sAP
        ' NroReq gets fTpDado(4, 0, True, 4). A fourth argument of 4 appears only here and for
        ' prfNroSequencial, the two columns added without a comma strip. The literal DEFAULT(0) is
        ' the text the per-class Replace calls below search for.
        sSQL = sSQL & "NroReq " & fTpDado(4, 0, True, 4) & " DEFAULT(0)"
        ' No comma Replace runs before sFP here, unlike StatusCurso and RequisFormacao, so the
        ' text returned by fTpDado is kept whole.
        sSQL = sSQL & sFP
        ' Only the Oracle and Sybase classes rewrite the default. For every other class,
        ' DEFAULT(0) reaches the database in this parenthesised form.
        Select Case mClasseBD
            Case enum_Classe_BD.en_Oracle
                ' The order of these two Replace calls matters. Take a type text such as "INTEGER
                ' NOT NULL DEFAULT(0)". The first call gives "INTEGER DEFAULT 0 DEFAULT(0)" and
                ' the second gives "INTEGER DEFAULT 0 NOT NULL", so the default ends up in front
                ' of NOT NULL. With the calls swapped, the NOT NULL produced by the second replace
                ' would be turned back into DEFAULT 0.
                sSQL = Replace(sSQL, "NOT NULL", "DEFAULT 0")
                sSQL = Replace(sSQL, "DEFAULT(0)", "NOT NULL")
            ' On Sybase only the parentheses are removed. DEFAULT(0) becomes DEFAULT 0 and any NOT
            ' NULL stays where fTpDado put it.
            Case enum_Classe_BD.en_Sybase
                sSQL = Replace(sSQL, "DEFAULT(0)", "DEFAULT 0")
        End Select
        ' Number 2 resumes at PKAprovacaoStatus. The new key is therefore added only after NroReq
        ' exists and every existing row holds its default.
        Pilha.Push(2)
        GoTo ExcluiRegistros
' The new key PK_WAPROVST1 adds NroReq to the old key columns. Several approval rows for the same
' routine, level and people can then exist side by side, one per NroReq.
PKAprovacaoStatus:
        ' Unlike the CREATE statements, this ADD CONSTRAINT carries no tablespace clause on Oracle
        ' or on any other class.
        sSQL = "ALTER TABLE WEB_APROVACAO_STATUS ADD CONSTRAINT "
        sSQL = sSQL & "PK_WAPROVST1 PRIMARY KEY (Rotina, Nivel, CodPessoaRequis, CodPessoaRequisitado, NroReq)"
        ' Number 3 resumes at CriaCurso. That label is also reached directly when NroReq already
        ' existed, so from here both paths continue the same way.
        Pilha.Push(3)
        GoTo ExcluiRegistros
' Control arrives here after the approval-status change, or directly when NroReq already existed.
' The presence of WEB_CRL_CURSO decides between creating and migrating, and altering an older
' layout.
CriaCurso:
        'Cria upload do CURSO
        If fSeJaExisteTabela("WEB_CRL_CURSO") = False Then
            ' This label stays in NomeTabela through the whole course migration below, for the
            ' progress window and for any error report. It changes only when the next create or
            ' alter step sets NomeTabela again.
            NomeTabela = "Criando WEB_CRL_CURSO"
            ' mTableComplemento sits between CREATE and TABLE. On the Access class,
            ' ExcluiRegistros searches for exactly this CREATE, complement, TABLE text to find the
            ' new table's name.
            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CRL_CURSO "
            sSQL = sSQL & "("
            ' In every CREATE of this function, the columns that pass True as the third fTpDado
            ' argument are exactly the primary-key columns, and all others pass False. That holds
            ' for the web tables here and for the history tables at the end.
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            ' DataInicio and DataTermino are declared with the same type code 10 as the text
            ' columns. The migration below writes them as quoted literals, not through the date
            ' formatter.
            sSQL = sSQL & "DataInicio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataTermino " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Entidade " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Situacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            ' curDocAnexo is filled by the course migration from the source row's field of the
            ' same name. The school-education copy reads a differently named field instead.
            sSQL = sSQL & "curDocAnexo " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_WCRL_CURSO "
            sSQL = sSQL & "PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
            ' On the Oracle class the primary-key index goes to gsTSINDEX and the table data to
            ' gsTSDADOS. The closing parenthesis is added after USING INDEX TABLESPACE, so that
            ' clause sits inside the constraint and TABLESPACE follows the column list. Every
            ' CREATE below repeats this pattern.
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 4 resumes at MigraCurso. Pending course approvals are therefore migrated only
            ' on the run that creates WEB_CRL_CURSO.
            Pilha.Push(4)
            GoTo ExcluiRegistros
        Else
            ' An existing WEB_CRL_CURSO leads to AlteraCurso instead. On that path no course rows
            ' or approval rows are migrated.
            GoTo AlteraCurso
        End If
' Control reaches this label only through Pop 4, right after WEB_CRL_CURSO has been created.
MigraCurso:
        ' The approval rows are read into hRSPessoas1 and stay open for the whole loop. The copy
        ' and approval inserts run through ExcluiRegistros on the same connection while this
        ' cursor is still being read.
        sSQL = "Select *"
        ' Only approval rows still holding NroReq 0 are migrated. Existing rows get that value
        ' when NroReq is added with DEFAULT 0. Rows written by the approval inserts below carry
        ' the copied row's NroSequencial, so they are not picked up a second time. The sort puts
        ' each requested person's rows together, level 1 first.
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 4 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        ' Execute with options 0 returns the recordset that the loop walks with MoveNext and EOF
        ' only. Nothing moves the cursor backward, so each approval row is visited once.
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        ' The first pass jumps past the outer MoveNext so the first approval row is not skipped.
        ' An empty result goes straight to the delete of Rotina 4 rows.
        GoTo TestaAprovCurso
LeCurso:
        ' The person code is joined without quotes, so CodPessoaRequisitado has to hold a number
        ' for the WHERE clause to parse. The same applies to each inner query in the later
        ' sections.
        sSQL = "SELECT * FROM CRL_CURSO "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        ' Only course rows whose Status is not 1 are read. This is the same filter ExcluiCurso
        ' uses later, so the rows copied here are the ones removed from CRL_CURSO afterwards.
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        ' The previous person's cursor is closed before the new query. On the first pass
        ' hRSPessoas is still Nothing, and sFechaRecordset769 lets that through.
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        ' This jump likewise skips the inner MoveNext the first time, so the first course row for
        ' the person is tested before the cursor moves.
        GoTo TestaCurso
' Control reaches this label only from TestaCurso. At that point hRSPessoas is on a course row and
' hRSPessoas1 is on that person's current approval row.
CopiaCurso:
        ' Only a level-1 approval row copies the course data. Rows at other levels for the same
        ' person add their own approval rows and rely on the copy made at level 1. For a person
        ' with no level-1 approval row, nothing reaches WEB_CRL_CURSO, yet ExcluiCurso still
        ' removes that person's rows.
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            ' The lookup filters on all three key columns of WEB_CRL_CURSO. An empty hRSData
            ' therefore means that inserting this key cannot collide with an existing row.
            sSQL = "SELECT * FROM WEB_CRL_CURSO "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            ' The copy is keyed with CodPessoaRequis equal to CodPessoa, and the insert below
            ' writes the same two values. The lookup and the insert therefore agree on the key. A
            ' second pass over the same person does not insert a duplicate key.
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            ' The previous check's recordset is closed first, so hRSData holds at most one open
            ' recordset at a time.
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            ' When the row is already in WEB_CRL_CURSO, the insert is skipped and control falls
            ' through to AprovaCurso. The approval row is still written.
            If hRSData.EOF Then
                ' The column list and the VALUES part must stay in the same order. Values are
                ' appended one line per column, in list order.
                sSQL = "INSERT INTO WEB_CRL_CURSO ("
                sSQL = sSQL & "CodPessoa,CodPessoaRequis,NroSequencial,DataInicio,DataTermino,Denominacao,"
                sSQL = sSQL & "CodArea,Entidade,Cidade,Estado,Pais,CargaHoraria,Situacao,Status,Observacao,curDocAnexo"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value & ","
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value & ","
                sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value & ","
                ' Adding "" makes the field value text before its single quotes are doubled. That
                ' doubling keeps a quote inside the value from closing the SQL literal early.
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("DataInicio").Value & "", "'", "''") & "',"
                ' Each text value follows the same pattern: an opening quote, the value with its
                ' quotes doubled, a closing quote and a comma. A Null field concatenated with ""
                ' becomes an empty string, so it is written as '' and not as NULL.
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("DataTermino").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Denominacao").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("CodArea").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Entidade").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Cidade").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Estado").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Pais").Value & "", "'", "''") & "',"
                ' CargaHoraria and Situacao go through CR_fDesformatVlr, so a Null gives NULL.
                ' Status is never Null here, because only rows with Status <> 1 were read.
                sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas.Fields("CargaHoraria").Value) & ","
                sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas.Fields("Situacao").Value) & ","
                sSQL = sSQL & hRSPessoas.Fields("Status").Value & ","
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Observacao").Value & "", "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("curDocAnexo").Value & "", "'", "''") & "'"
                sSQL = sSQL & ")"
                ' Number 5 resumes at AprovaCurso, so the approval row for this course is written
                ' right after its copy.
                Pilha.Push(5)
                GoTo ExcluiRegistros
            End If
        End If
' Control enters here three ways. It comes by Pop 5 after a new copy, or it falls through when the
' copy already existed or when the approval row's Nivel is not 1. Each course row of the person
' thus gets one approval row per pending level.
AprovaCurso:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        ' Rotina and Nivel are copied unchanged from the old approval row, so the new row keeps
        ' routine 4 and its level.
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        ' CodPessoaRequis is filled from CodPessoaRequisitado, so the new approval row names the
        ' requested person as the requester. The old CodPessoaRequis value is not carried over.
        ' The vacation migration is the only one that keeps it.
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        ' The date is first written as dd/mm/yyyy text and then passed, with the database class,
        ' to CR_fFormatDataEdit. The result is placed in the statement without quotes, so whatever
        ' that call returns has to be a complete literal.
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        ' CodPessoaAprov and Notificacao go through CR_fDesformatVlr. Rotina, Nivel and the two
        ' person codes are concatenated raw.
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        ' NroReq takes the copied row's NroSequencial, so one old approval row turns into one
        ' approval row per pending course. Example: a person with pending courses 1, 2 and 3 and
        ' approval rows at levels 1 and 2 ends with three rows in WEB_CRL_CURSO and six new
        ' approval rows, with NroReq 1 to 3 at each level.
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 6 resumes at ProximoCurso, which moves to the next course row of the same person.
        Pilha.Push(6)
        GoTo ExcluiRegistros
' Control reaches this label only through Pop 6. Advancing the cursor here, after the approval
' insert, keeps hRSPessoas on the row whose NroSequencial that insert used.
ProximoCurso:
        hRSPessoas.MoveNext()
' Control enters first from LeCurso with no MoveNext, and then after each ProximoCurso. While
' course rows remain, the next one is copied and approved.
TestaCurso:
        If Not hRSPessoas.EOF Then
            GoTo CopiaCurso
        End If
        ' When a person's course rows run out, the outer cursor moves to the next approval row.
        ' That row may be the same person at a higher level, and in that case the courses are read
        ' again.
        hRSPessoas1.MoveNext()
' Control enters first straight after the approval query, and then after each outer MoveNext.
' While rows remain, LeCurso reopens the inner cursor for the person on the current approval row.
TestaAprovCurso:
        If Not hRSPessoas1.EOF Then
            GoTo LeCurso
        End If
        ' This delete must come after the loop, because the loop reads these NroReq 0 rows. The
        ' new approval rows survive it because their NroReq is the copied NroSequencial. A course
        ' whose NroSequencial is 0 produces an approval row with NroReq 0, and this statement
        ' deletes that row as well.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 4 and NroReq = 0"
        ' Number 7 resumes at ExcluiCurso. The old approval rows and the source rows are therefore
        ' deleted in that order, each by its own statement.
        Pilha.Push(7)
        GoTo ExcluiRegistros
ExcluiCurso:
        ' Every CRL_CURSO row whose Status is not 1 is removed, whether or not it was copied. This
        ' also happens when the approval query found no Rotina 4 rows at all. It runs only on the
        ' path where WEB_CRL_CURSO was just created.
        sSQL = "DELETE FROM CRL_CURSO WHERE Status <> 1"
        Pilha.Push(8)
        GoTo ExcluiRegistros
' Control reaches this label only by GoTo from CriaCurso, when WEB_CRL_CURSO already existed.
AlteraCurso:
        ' Status is the marker for an older WEB_CRL_CURSO. Once the column exists, the key drop
        ' and re-add are skipped. Running the step again therefore does not drop the primary key a
        ' second time.
        If fSeJaExisteColuna("WEB_CRL_CURSO", "Status") = False Then
            ' NomeTabela changes only when the alteration is needed. Otherwise the previous label
            ' stays until the next create or alter step sets it.
            NomeTabela = "Alterando WEB_CRL_CURSO"
            ' The key is dropped before the column is added and then recreated under the same
            ' name, PK_WCRL_CURSO. Its columns stay CodPessoa, CodPessoaRequis and NroSequencial.
            sSQL = "ALTER TABLE WEB_CRL_CURSO DROP CONSTRAINT PK_WCRL_CURSO"
            If mClasseBD = enum_Classe_BD.en_Sybase Or mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = "ALTER TABLE WEB_CRL_CURSO DROP PRIMARY KEY"
            End If
            ' Number 9 resumes at StatusCurso, so the column is added only after the key is gone.
            ' Number 10 then rebuilds the key.
            Pilha.Push(9)
            GoTo ExcluiRegistros
        Else
            ' On this path CRL_CURSO keeps all its rows, because ExcluiCurso is never reached.
            GoTo CriaFormacao
        End If
StatusCurso:
        ' A space follows the table name here. The NroReq and prfNroSequencial statements join
        ' sInc straight to the name instead.
        sSQL = "ALTER TABLE WEB_CRL_CURSO " & sInc & sAP
        sSQL = sSQL & " Status " & fTpDado(3, 0, False, 0) & " DEFAULT(0)"
        ' The column definitions in this file are joined with no separator of their own, so the
        ' separator comes from fTpDado. For a single-column ALTER, every comma in the statement is
        ' removed. This suits only a column whose type text carries no comma of its own.
        sSQL = Replace(sSQL, ",", "")
        ' sFP is appended after the comma strip, so any comma it carries stays in the statement.
        ' Commas that come from sInc or sAP, by contrast, are removed together with the rest.
        sSQL = sSQL & sFP
        Select Case mClasseBD
            Case enum_Classe_BD.en_Oracle
                ' The outcome depends on whether the type text from fTpDado contains NOT NULL. If
                ' it does, the result matches the NroReq trace, "DEFAULT 0 NOT NULL". If it does
                ' not, only the second Replace changes anything and turns DEFAULT(0) into NOT
                ' NULL.
                sSQL = Replace(sSQL, "NOT NULL", "DEFAULT 0")
                sSQL = Replace(sSQL, "DEFAULT(0)", "NOT NULL")
            Case enum_Classe_BD.en_Sybase
                sSQL = Replace(sSQL, "DEFAULT(0)", "DEFAULT 0")
        End Select
        ' Number 10 resumes at PKCurso, which restores the key that AlteraCurso dropped.
        Pilha.Push(10)
        GoTo ExcluiRegistros
PKCurso:
        ' The key is recreated with the same name and columns as in the CREATE, but without the
        ' Oracle USING INDEX TABLESPACE clause.
        sSQL = "ALTER TABLE WEB_CRL_CURSO ADD CONSTRAINT "
        sSQL = sSQL & "PK_WCRL_CURSO PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
        ' Number 11 joins the create path at CriaFormacao.
        Pilha.Push(11)
        GoTo ExcluiRegistros
' Control arrives by Pop 8 after the course migration, by Pop 11 after the course alteration, or
' by GoTo when no course change was needed. From here the school-education table follows the same
' create, migrate and delete pattern, or the alter pattern.
CriaFormacao:
        If fSeJaExisteTabela("WEB_CRL_FORMACAO_ESCOLAR") = False Then
            NomeTabela = "Criando WEB_CRL_FORMACAO_ESCOLAR"
            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CRL_FORMACAO_ESCOLAR "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeCurso " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodNivelCurso " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Entidade " & fTpDado(10, 70, False, 0)
            ' Cidade is 70 characters here, against 30 in the course, experience and
            ' professional-history tables.
            sSQL = sSQL & "Cidade " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DataInicio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataTermino " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Situacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "GrauInstrucao " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Enfase " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Andamento " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "GrupoCursos " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataInterrupcao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "TipoInstituicao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "InstitPublicaPrivada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Periodo " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "PeriodoMTN " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "IdBolsa " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PercBolsa " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "IdAjFund " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PercAjFund " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "FaseCurso " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "SitValidade " & fTpDado(3, 0, False, 0)
            ' DtValidada is declared with type code 3, the same code as SitValidade and Status.
            ' The date columns elsewhere in this function use code 8.
            sSQL = sSQL & "DtValidada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "cfeDocAnexo " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_WCRL_FORM_ESC "
            sSQL = sSQL & "PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 12 resumes at MigraFormacao, so Rotina 5 approvals are migrated only on the
            ' run that creates this table.
            Pilha.Push(12)
            GoTo ExcluiRegistros
        Else
            ' An existing table goes to AlteraFormacao. CRL_FORMACAO_ESCOLAR then keeps its rows,
            ' because ExcluiFormacao is not reached on that path.
            GoTo AlteraFormacao
        End If
' This is the same two-level loop as MigraCurso. Rotina 5 approvals form the outer cursor and
' CRL_FORMACAO_ESCOLAR rows the inner one.
MigraFormacao:
        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 5 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaAprovFormacao
LeFormacao:
        ' The Status <> 1 filter matches the one in ExcluiFormacao, so every copied row is among
        ' those that the later delete removes.
        sSQL = "SELECT * FROM CRL_FORMACAO_ESCOLAR "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaFormacao
CopiaFormacao:
        ' Only level-1 approval rows copy data. Rows at other levels go straight to
        ' AprovaFormacao, as in the course section.
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CRL_FORMACAO_ESCOLAR "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            If hRSData.EOF Then
                ' Seventeen columns receive values. The columns from Andamento to DtValidada in
                ' the CREATE are not named in this insert.
                sSQL = "INSERT INTO WEB_CRL_FORMACAO_ESCOLAR ("
                sSQL = sSQL & "CodPessoa,"
                sSQL = sSQL & "CodPessoaRequis,"
                sSQL = sSQL & "NroSequencial,"
                sSQL = sSQL & "NomeCurso,"
                sSQL = sSQL & "CodNivelCurso,"
                sSQL = sSQL & "Entidade,"
                sSQL = sSQL & "Cidade,"
                sSQL = sSQL & "Estado,"
                sSQL = sSQL & "Pais,"
                sSQL = sSQL & "DataInicio,"
                sSQL = sSQL & "DataTermino,"
                ' Observacao is listed before Situacao here, which is not the CREATE order. The
                ' values below follow this list, Observacao before Situacao, and must keep doing
                ' so.
                sSQL = sSQL & "Observacao,"
                sSQL = sSQL & "Situacao,"
                sSQL = sSQL & "GrauInstrucao,"
                sSQL = sSQL & "Enfase,"
                sSQL = sSQL & "Status,"
                sSQL = sSQL & "cfeDocAnexo"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("NroSequencial").Value
                ' From here on, each value line closes the previous value's quote and opens the
                ' next one. A line cannot be moved or dropped without adjusting its neighbours.
                ' Unquoted values such as Situacao and Status sit between a closing "'," and an
                ' opening ",'".
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("NomeCurso").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("CodNivelCurso").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Entidade").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Cidade").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Estado").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Pais").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("DataInicio").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("DataTermino").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao").Value & "", "'", "''")
                ' Situacao is the only value in this insert that passes through CR_fDesformatVlr.
                sSQL = sSQL & "'," & oLib.CR_fDesformatVlr(hRSPessoas.Fields("Situacao").Value)
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("GrauInstrucao").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Enfase").Value & "", "'", "''")
                sSQL = sSQL & "'," & hRSPessoas.Fields("Status").Value
                ' The value for cfeDocAnexo is read from a DocAnexo field of CRL_FORMACAO_ESCOLAR.
                ' That field has to exist in the source row, or reading it raises an error.
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("DocAnexo").Value & "", "'", "''") & "'"
                sSQL = sSQL & ")"
                ' Number 13 resumes at AprovaFormacao, the label that the two fall-through paths
                ' above also reach.
                Pilha.Push(13)
                GoTo ExcluiRegistros
            End If
        End If
' This insert has the same shape as AprovaCurso. The requested person goes into both person
' columns, and the dates pass through Format6 and CR_fFormatDataEdit. NroReq takes the
' NroSequencial of the current education row.
AprovaFormacao:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 14 resumes at ProximaFormacao, which advances the inner cursor only after the
        ' approval row has been written.
        Pilha.Push(14)
        GoTo ExcluiRegistros
ProximaFormacao:
        hRSPessoas.MoveNext()
TestaFormacao:
        If Not hRSPessoas.EOF Then
            GoTo CopiaFormacao
        End If
        ' The outer cursor advances once the person's education rows are used up. If the next
        ' approval row is the same person at a higher level, LeFormacao reads those rows again.
        hRSPessoas1.MoveNext()
TestaAprovFormacao:
        If Not hRSPessoas1.EOF Then
            GoTo LeFormacao
        End If
        ' This delete runs only after the loop has finished reading the NroReq 0 rows of Rotina 5.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 5 and NroReq = 0"
        Pilha.Push(15)
        GoTo ExcluiRegistros
ExcluiFormacao:
        ' Every row whose Status is not 1 is removed from the source table, copied or not, as in
        ' ExcluiCurso.
        sSQL = "DELETE FROM CRL_FORMACAO_ESCOLAR WHERE Status <> 1"
        ' Number 16 leads to CriaIdiomas, where Number 19 from the alter path also arrives.
        Pilha.Push(16)
        GoTo ExcluiRegistros
' Control reaches this label only by GoTo from CriaFormacao, when WEB_CRL_FORMACAO_ESCOLAR already
' existed.
AlteraFormacao:
        ' For WEB_CRL_FORMACAO_ESCOLAR, the missing column that marks the older layout is
        ' CodPessoaRequis, which becomes part of the key. The key therefore has to be dropped
        ' before the column is added and rebuilt afterwards.
        If fSeJaExisteColuna("WEB_CRL_FORMACAO_ESCOLAR", "CodPessoaRequis") = False Then
            NomeTabela = "Alterando WEB_CRL_FORMACAO_ESCOLAR"
            ' The key is dropped by name on every class except Sybase and Oracle, which switch to
            ' the unnamed form just below.
            sSQL = "ALTER TABLE WEB_CRL_FORMACAO_ESCOLAR DROP CONSTRAINT PK_WCRL_FORM_ESC"
            If mClasseBD = enum_Classe_BD.en_Sybase Or mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = "ALTER TABLE WEB_CRL_FORMACAO_ESCOLAR DROP PRIMARY KEY"
            End If
            ' Number 17 resumes at RequisFormacao. The sequence is: drop the key, add
            ' CodPessoaRequis, then rebuild the key under the old name.
            Pilha.Push(17)
            GoTo ExcluiRegistros
        Else
            ' When CodPessoaRequis is present the table needs no change. CRL_FORMACAO_ESCOLAR
            ' keeps its rows, because ExcluiFormacao is not reached.
            GoTo CriaIdiomas
        End If
RequisFormacao:
        ' As in StatusCurso, a space follows the table name and another precedes the column name.
        sSQL = "ALTER TABLE WEB_CRL_FORMACAO_ESCOLAR " & sInc & sAP
        ' The column is added with DEFAULT(0), which the per-database replaces below rewrite as in
        ' the other ADD COLUMN steps. Existing rows get CodPessoaRequis 0 before the new key that
        ' includes it is built.
        sSQL = sSQL & " CodPessoaRequis " & fTpDado(4, 0, True, 0) & " DEFAULT(0)"
        ' Every comma is removed before sFP is appended, exactly as in StatusCurso.
        sSQL = Replace(sSQL, ",", "")
        sSQL = sSQL & sFP
        Select Case mClasseBD
            ' Oracle reorders the default and NOT NULL with the same two-step Replace used for
            ' NroReq. The result again depends on whether the text of fTpDado(4, 0, True, 0)
            ' contains NOT NULL.
            Case enum_Classe_BD.en_Oracle
                sSQL = Replace(sSQL, "NOT NULL", "DEFAULT 0")
                sSQL = Replace(sSQL, "DEFAULT(0)", "NOT NULL")
            Case enum_Classe_BD.en_Sybase
                sSQL = Replace(sSQL, "DEFAULT(0)", "DEFAULT 0")
        End Select
        ' Number 18 resumes at PKFormacao, once the new column exists and every row holds its
        ' default.
        Pilha.Push(18)
        GoTo ExcluiRegistros
PKFormacao:
        ' The key is recreated under PK_WCRL_FORM_ESC, the name the drop used, and now has
        ' CodPessoaRequis as its second column.
        sSQL = "ALTER TABLE WEB_CRL_FORMACAO_ESCOLAR ADD CONSTRAINT "
        sSQL = sSQL & "PK_WCRL_FORM_ESC PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
        ' Number 19 continues at CriaIdiomas.
        Pilha.Push(19)
        GoTo ExcluiRegistros
' Control arrives by Pop 16, by Pop 19 or by GoTo from AlteraFormacao. Unlike the course and
' school-education sections, this one also depends on the CST_IDIOMAS source table being present.
CriaIdiomas:
        'Atualizacao para Tabelas de Idiomas e Experiencia Prof
        If fSeJaExisteTabela("CST_IDIOMAS") = True Then
            ' This check differs from the course table's. When CST_IDIOMAS exists and
            ' WEB_CST_IDIOMAS is already there, the flow does not skip ahead. It falls into
            ' MigraIdiomas, so the Rotina 10 migration and the CST_IDIOMAS delete run again.
            ' Without CST_IDIOMAS, all language steps are skipped.
            If fSeJaExisteTabela("WEB_CST_IDIOMAS") = False Then

                NomeTabela = "Criando WEB_CST_IDIOMAS"
                sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CST_IDIOMAS ("
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "Idioma " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "Nivel " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelEntende " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelLe " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelEscreve " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelFala " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "curDocAnexo " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Constraint PK_WCSTIDIOMAS2 "
                sSQL = sSQL & "Primary Key(CodPessoa, CodPessoaRequis, NroSequencial)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If

                ' Number 20 resumes at MigraIdiomas.
                Pilha.Push(20)
                GoTo ExcluiRegistros
            End If
        Else
            GoTo CriaExperiencia
        End If
' Rotina 10 approvals drive this loop. This label is also reached when WEB_CST_IDIOMAS already
' exists. On a repeated run, the existence check in CopiaIdiomas is what keeps the same key from
' being inserted twice.
MigraIdiomas:

        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 10 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)

        GoTo TestaAprovIdiomas
LeIdiomas:
        ' The inner cursor reads the requested person's CST_IDIOMAS rows whose Status is not 1, in
        ' NroSequencial order.
        sSQL = "SELECT * FROM CST_IDIOMAS "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaIdiomas
CopiaIdiomas:
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CST_IDIOMAS "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value

            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)

            If hRSData.EOF Then

                ' Only ten columns are written, and curDocAnexo is not part of this insert.
                sSQL = "INSERT INTO WEB_CST_IDIOMAS("
                sSQL = sSQL & "CodPessoa,"
                sSQL = sSQL & "CodPessoaRequis,"
                sSQL = sSQL & "NroSequencial,"
                sSQL = sSQL & "Nivel,"
                sSQL = sSQL & "NivelEntende, "
                sSQL = sSQL & "NivelLe, "
                sSQL = sSQL & "NivelEscreve, "
                sSQL = sSQL & "NivelFala, "
                sSQL = sSQL & "Idioma,"
                sSQL = sSQL & "Status"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value & ","
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value & ","
                sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value & ","
                ' hRSPessoas here is the CST_IDIOMAS row, so this Nivel is that row's own text
                ' value. It is not the approval level tested on hRSPessoas1 in CopiaIdiomas.
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Nivel").Value & "", "'", "''") & "',"

                ' NivelEntende, NivelLe, NivelEscreve and NivelFala are written as empty text.
                ' Only Nivel and Idioma are carried over from the CST_IDIOMAS row.
                sSQL = sSQL & "'',"
                sSQL = sSQL & "'',"
                sSQL = sSQL & "'',"
                sSQL = sSQL & "'',"


                ' Idioma comes after the four empty values, matching the column list order: Nivel,
                ' the four Nivel columns, Idioma, Status.
                sSQL = sSQL & "'" & Replace(hRSPessoas.Fields("Idioma").Value & "", "'", "''") & "',"

                ' Status is written unquoted as the last value.
                sSQL = sSQL & hRSPessoas.Fields("Status").Value

                sSQL = sSQL & ")"

                Pilha.Push(21)
                GoTo ExcluiRegistros
            End If
        End If
' This is the same approval insert as in the other sections, with NroReq taken from the current
' CST_IDIOMAS row.
AprovaIdiomas:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 22 resumes at ProximoIdioma.
        Pilha.Push(22)
        GoTo ExcluiRegistros
ProximoIdioma:
        hRSPessoas.MoveNext()
TestaIdiomas:
        If Not hRSPessoas.EOF Then
            GoTo CopiaIdiomas
        End If
        hRSPessoas1.MoveNext()
TestaAprovIdiomas:
        If Not hRSPessoas1.EOF Then
            GoTo LeIdiomas
        End If
        ' This delete runs on every pass through the section, including a rerun where
        ' WEB_CST_IDIOMAS already existed. By then the loop above has read all the NroReq 0 rows.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 10 and NroReq = 0"
        Pilha.Push(23)
        GoTo ExcluiRegistros
ExcluiIdiomas:
        ' CST_IDIOMAS loses its rows whose Status is not 1 whenever this section runs, which is
        ' whenever CST_IDIOMAS exists.
        sSQL = "DELETE FROM CST_IDIOMAS WHERE Status <> 1"
        ' Number 24 continues at CriaExperiencia, which is also the target when CST_IDIOMAS is
        ' absent.
        Pilha.Push(24)
        GoTo ExcluiRegistros
' Control arrives by Pop 24, or by GoTo when CST_IDIOMAS does not exist. This section has no
' source-table guard. Only the presence of WEB_CRL_EXPERIENCIA decides between creating and
' migrating, and skipping ahead.
CriaExperiencia:
        If fSeJaExisteTabela("WEB_CRL_EXPERIENCIA") = False Then
            NomeTabela = "Criando WEB_CRL_EXPERIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CRL_EXPERIENCIA "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "NomeEmpresa " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "NomeCargo " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DataAdmissao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataSaida " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            ' These five columns exist in both experience tables, but only the
            ' professional-history migration copies them.
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_WCRL_EXPERIENCIA "
            sSQL = sSQL & "PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 25 resumes at MigraExperiencia.
            Pilha.Push(25)
            GoTo ExcluiRegistros
        Else
            ' An existing WEB_CRL_EXPERIENCIA sends control straight to CriaOutraExp. On that path
            ' neither the Rotina 6 migration nor the CRL_EXPERIENCIA delete runs.
            GoTo CriaOutraExp
        End If
' Rotina 6 approvals form the outer cursor for the experience copy.
MigraExperiencia:
        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 6 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaAprovExperiencia
LeExperiencia:
        ' The inner cursor reads CRL_EXPERIENCIA with the same Status <> 1 filter that
        ' ExcluiExperiencia uses.
        sSQL = "SELECT * FROM CRL_EXPERIENCIA "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaExperiencia
CopiaExperiencia:
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CRL_EXPERIENCIA "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            If hRSData.EOF Then
                ' Fourteen columns are written: the key, the descriptive text, the two dates,
                ' CodMotivoSaida, Observacao and Status. Observacao1 to Observacao5 are not
                ' listed.
                sSQL = "INSERT INTO WEB_CRL_EXPERIENCIA("
                sSQL = sSQL & "CodPessoa,"
                sSQL = sSQL & "CodPessoaRequis,"
                sSQL = sSQL & "NroSequencial,"
                sSQL = sSQL & "CodArea,"
                sSQL = sSQL & "NomeEmpresa,"
                sSQL = sSQL & "NomeCargo,"
                sSQL = sSQL & "Cidade,"
                sSQL = sSQL & "Estado,"
                sSQL = sSQL & "Pais,"
                sSQL = sSQL & "DataAdmissao,"
                sSQL = sSQL & "DataSaida,"
                sSQL = sSQL & "CodMotivoSaida,"
                sSQL = sSQL & "Observacao,"
                sSQL = sSQL & "Status)"
                sSQL = sSQL & " VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("NroSequencial").Value
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("CodArea").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("NomeEmpresa").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("NomeCargo").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Cidade").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Estado").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Pais").Value & "", "'", "''")
                ' DataAdmissao and DataSaida are declared with fTpDado type 8, not the type 10
                ' text used for the course dates. They therefore go through the date formatter
                ' unquoted, not as quoted strings.
                sSQL = sSQL & "'," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas.Fields("DataAdmissao").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "")
                ' DataSaida goes through the same Format6 and CR_fFormatDataEdit chain as
                ' DataAdmissao, and its result is also placed without quotes.
                sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas.Fields("DataSaida").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "")
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("CodMotivoSaida").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao").Value & "", "'", "''")
                ' The Status value and the closing parenthesis are appended together, which ends
                ' the statement.
                sSQL = sSQL & "'," & hRSPessoas.Fields("Status").Value & ")"
                ' Number 26 resumes at AprovaExperiencia.
                Pilha.Push(26)
                GoTo ExcluiRegistros
            End If
        End If
' The approval insert for Rotina 6 takes NroReq from the current CRL_EXPERIENCIA row.
AprovaExperiencia:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 27 resumes at ProximaExperiencia.
        Pilha.Push(27)
        GoTo ExcluiRegistros
ProximaExperiencia:
        hRSPessoas.MoveNext()
TestaExperiencia:
        If Not hRSPessoas.EOF Then
            GoTo CopiaExperiencia
        End If
        hRSPessoas1.MoveNext()
TestaAprovExperiencia:
        If Not hRSPessoas1.EOF Then
            GoTo LeExperiencia
        End If
        ' The old Rotina 6 rows are deleted after the loop, as in the other sections.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 6 and NroReq = 0"
        Pilha.Push(28)
        GoTo ExcluiRegistros
ExcluiExperiencia:
        sSQL = "DELETE FROM CRL_EXPERIENCIA WHERE Status <> 1"
        ' Number 29 continues at CriaOutraExp.
        Pilha.Push(29)
        GoTo ExcluiRegistros
' Control arrives by Pop 29, or by GoTo when WEB_CRL_EXPERIENCIA existed. Like the experience
' section, this one has no source-table guard.
CriaOutraExp:
        If fSeJaExisteTabela("WEB_CRL_OUTRA_EXPERIENCIA") = False Then
            NomeTabela = "Criando WEB_CRL_OUTRA_EXPERIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CRL_OUTRA_EXPERIENCIA "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao7 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao8 " & fTpDado(10, 250, False, 0)
            ' Status is the last column here, after Descricao1 to Descricao8. The insert below
            ' lists it last as well.
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_WCRL_OUTR_EXP "
            sSQL = sSQL & "PRIMARY KEY(CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 30 resumes at MigraOutraExp.
            Pilha.Push(30)
            GoTo ExcluiRegistros
        Else
            ' An existing WEB_CRL_OUTRA_EXPERIENCIA skips both the Rotina 9 migration and the
            ' source delete.
            GoTo CriaHistProf
        End If
' Rotina 9 approvals drive the copy from CRL_OUTRA_EXPERIENCIA.
MigraOutraExp:
        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 9 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaAprovOutraExp
LeOutraExp:
        sSQL = "SELECT * FROM CRL_OUTRA_EXPERIENCIA "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaOutraExp
CopiaOutraExp:
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CRL_OUTRA_EXPERIENCIA "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            If hRSData.EOF Then
                ' Every column of the CREATE is written here, thirteen in all. The leading spaces
                ' in the names only separate tokens.
                sSQL = "INSERT INTO WEB_CRL_OUTRA_EXPERIENCIA ("
                sSQL = sSQL & " CodPessoa,"
                sSQL = sSQL & " CodPessoaRequis,"
                sSQL = sSQL & " NroSequencial,"
                sSQL = sSQL & " CodArea,"
                sSQL = sSQL & " Descricao1,"
                sSQL = sSQL & " Descricao2,"
                sSQL = sSQL & " Descricao3,"
                sSQL = sSQL & " Descricao4,"
                sSQL = sSQL & " Descricao5,"
                sSQL = sSQL & " Descricao6,"
                sSQL = sSQL & " Descricao7,"
                sSQL = sSQL & " Descricao8,"
                sSQL = sSQL & " Status"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("NroSequencial").Value
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("CodArea").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao1").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao2").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao3").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao4").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao5").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao6").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao7").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao8").Value & "", "'", "''")
                ' Status is written unquoted, after the closing quote of Descricao8.
                sSQL = sSQL & "'," & hRSPessoas.Fields("Status").Value
                sSQL = sSQL & ")"
                ' Number 31 resumes at AprovaOutraExp.
                Pilha.Push(31)
                GoTo ExcluiRegistros
            End If
        End If
' The approval insert for Rotina 9 takes NroReq from the current CRL_OUTRA_EXPERIENCIA row.
AprovaOutraExp:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 32 resumes at ProximaOutraExp.
        Pilha.Push(32)
        GoTo ExcluiRegistros
ProximaOutraExp:
        hRSPessoas.MoveNext()
TestaOutraExp:
        If Not hRSPessoas.EOF Then
            GoTo CopiaOutraExp
        End If
        hRSPessoas1.MoveNext()
TestaAprovOutraExp:
        If Not hRSPessoas1.EOF Then
            GoTo LeOutraExp
        End If
        ' The old Rotina 9 rows are deleted only once the loop has read them all.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 9 and NroReq = 0"
        Pilha.Push(33)
        GoTo ExcluiRegistros
ExcluiOutraExp:
        sSQL = "DELETE FROM CRL_OUTRA_EXPERIENCIA WHERE Status <> 1"
        ' Number 34 continues at CriaHistProf.
        Pilha.Push(34)
        GoTo ExcluiRegistros
' Control arrives by Pop 34, or by GoTo when WEB_CRL_OUTRA_EXPERIENCIA existed.
CriaHistProf:
        ' With no CST_CRL_HIST_PROFISSIONAL, the whole professional-history block is skipped and
        ' the flow goes on to publications. An existing WEB_CST_CRL_HIST_PROFISSIONAL falls into
        ' the migration again, as with languages.
        If fSeJaExisteTabela("CST_CRL_HIST_PROFISSIONAL") = True Then
            If fSeJaExisteTabela("WEB_CST_CRL_HIST_PROFISSIONAL") = False Then

                NomeTabela = "Criando WEB_CST_CRL_HIST_PROFISSIONAL"
                sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CST_CRL_HIST_PROFISSIONAL ("
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
                sSQL = sSQL & "NomeEmpresa " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "NomeCargo " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
                sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
                sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
                sSQL = sSQL & "DataAdmissao " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "DataSaida " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
                sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Constraint PK_WCSTHPROF "
                ' This key lists NroSequencial before CodPessoaRequis, unlike the first four web
                ' tables. The existence lookup below filters on all three columns, so that order
                ' does not affect it.
                sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial, CodPessoaRequis)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                ' Number 35 resumes at MigraHistProf.
                Pilha.Push(35)
                GoTo ExcluiRegistros
            End If
        Else
            GoTo CriaDivulgacoes
        End If
' Control arrives by Pop 35, or by falling out of the If when the web table existed. Rotina 7
' approvals drive this copy.
MigraHistProf:
        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 7 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaAprovHistProf
LeHistProf:
        ' The inner cursor reads CST_CRL_HIST_PROFISSIONAL rows whose Status is not 1, with the
        ' same filter as ExcluiHistProf.
        sSQL = "SELECT * FROM CST_CRL_HIST_PROFISSIONAL "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaHistProf
CopiaHistProf:
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CST_CRL_HIST_PROFISSIONAL "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            If hRSData.EOF Then
                ' This is the only migration that writes all six Observacao columns, nineteen
                ' columns in all. The list on the next lines and the values below follow the same
                ' order.
                sSQL = "INSERT INTO WEB_CST_CRL_HIST_PROFISSIONAL("
                sSQL = sSQL & "CodPessoa,"
                sSQL = sSQL & "CodPessoaRequis,"
                sSQL = sSQL & "NroSequencial,"
                sSQL = sSQL & "CodArea,"
                sSQL = sSQL & "NomeEmpresa,"
                sSQL = sSQL & "NomeCargo,"
                sSQL = sSQL & "Cidade,"
                sSQL = sSQL & "Estado,"
                sSQL = sSQL & "Pais,"
                sSQL = sSQL & "DataAdmissao,"
                sSQL = sSQL & "DataSaida,"
                sSQL = sSQL & "CodMotivoSaida,"
                sSQL = sSQL & "Observacao, Observacao1, Observacao2, Observacao3, Observacao4, Observacao5,"
                sSQL = sSQL & "Status"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("NroSequencial").Value
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("CodArea").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("NomeEmpresa").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("NomeCargo").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Cidade").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Estado").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Pais").Value & "", "'", "''")
                ' The two dates are placed unquoted from CR_fFormatDataEdit, as in the experience
                ' copy. Both columns are declared with type code 8.
                sSQL = sSQL & "'," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas.Fields("DataAdmissao").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "")
                sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas.Fields("DataSaida").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "")
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("CodMotivoSaida").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao1").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao2").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao3").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao4").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Observacao5").Value & "", "'", "''")
                sSQL = sSQL & "'," & hRSPessoas.Fields("Status").Value & ")"
                ' Number 36 resumes at AprovaHistProf.
                Pilha.Push(36)
                GoTo ExcluiRegistros
            End If
        End If
' The approval insert for Rotina 7 takes NroReq from the current professional-history row.
AprovaHistProf:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 37 resumes at ProximoHistProf.
        Pilha.Push(37)
        GoTo ExcluiRegistros
ProximoHistProf:
        hRSPessoas.MoveNext()
TestaHistProf:
        If Not hRSPessoas.EOF Then
            GoTo CopiaHistProf
        End If
        hRSPessoas1.MoveNext()
TestaAprovHistProf:
        If Not hRSPessoas1.EOF Then
            GoTo LeHistProf
        End If
        ' The old Rotina 7 rows are deleted after the loop. This also happens on a rerun where the
        ' web table already existed.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 7 and NroReq = 0"
        Pilha.Push(38)
        GoTo ExcluiRegistros
ExcluiHistProf:
        sSQL = "DELETE FROM CST_CRL_HIST_PROFISSIONAL WHERE Status <> 1"
        ' Number 39 continues at CriaDivulgacoes.
        Pilha.Push(39)
        GoTo ExcluiRegistros
' Control arrives by Pop 39, or by GoTo when CST_CRL_HIST_PROFISSIONAL does not exist.
CriaDivulgacoes:
        ' Publications follow the same rule. They need CST_DIVULGACOES_TEC to exist, and an
        ' existing web table still passes through the Rotina 8 migration and delete.
        If fSeJaExisteTabela("CST_DIVULGACOES_TEC") = True Then
            If fSeJaExisteTabela("WEB_CST_DIVULGACOES_TEC") = False Then

                NomeTabela = "Criando WEB_CST_DIVULGACOES_TEC"
                sSQL = "CREATE " & mTableComplemento & " TABLE WEB_CST_DIVULGACOES_TEC ("
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "Titulo " & fTpDado(10, 70, False, 0)
                ' Status comes right after Titulo in this table, ahead of the Descricao columns,
                ' and the insert below keeps that order.
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "Descricao " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao3 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao4 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao5 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Constraint PK_WCSTDIVULGTEC "
                ' As in the professional-history table, NroSequencial comes before CodPessoaRequis
                ' in this key.
                sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial, CodPessoaRequis)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                ' Number 40 resumes at MigraDivulgacoes.
                Pilha.Push(40)
                GoTo ExcluiRegistros
            End If
        Else
            GoTo AlteraFerias
        End If
' Rotina 8 approvals drive the copy from CST_DIVULGACOES_TEC.
MigraDivulgacoes:
        sSQL = "Select *"
        sSQL = sSQL & " from web_aprovacao_status where Rotina = 8 and NroReq = 0"
        sSQL = sSQL & " order by CodPessoaRequisitado ASC, Nivel ASC"
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaAprovDivulgacoes
LeDivulgacoes:
        sSQL = "SELECT * FROM CST_DIVULGACOES_TEC "
        sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas1.Fields("CodPessoaRequisitado").Value
        sSQL = sSQL & " AND Status <> 1"
        sSQL = sSQL & " ORDER BY NroSequencial ASC"
        Call sFechaRecordset769(hRSPessoas)
        hRSPessoas = mHdlADO.Execute(sSQL, , 0)
        GoTo TestaDivulgacoes
CopiaDivulgacoes:
        If hRSPessoas1.Fields("Nivel").Value = 1 Then
            sSQL = "SELECT * FROM WEB_CST_DIVULGACOES_TEC "
            sSQL = sSQL & " WHERE CodPessoa = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND CodPessoaRequis = " & hRSPessoas.Fields("CodPessoa").Value
            sSQL = sSQL & " AND NroSequencial = " & hRSPessoas.Fields("NroSequencial").Value
            Call sFechaRecordset769(hRSData)
            hRSData = mHdlADO.Execute(sSQL, , 0)
            If hRSData.EOF Then
                ' All eleven columns of the CREATE are written, in the CREATE's own order.
                sSQL = "INSERT INTO WEB_CST_DIVULGACOES_TEC ("
                sSQL = sSQL & "CodPessoa,"
                sSQL = sSQL & "CodPessoaRequis,"
                sSQL = sSQL & "NroSequencial,"
                sSQL = sSQL & "Titulo,"
                sSQL = sSQL & "Status,"
                sSQL = sSQL & "Descricao,Descricao1,Descricao2,Descricao3,Descricao4,Descricao5"
                sSQL = sSQL & ") VALUES ("
                sSQL = sSQL & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("CodPessoa").Value
                sSQL = sSQL & "," & hRSPessoas.Fields("NroSequencial").Value
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("Titulo").Value & "", "'", "''")
                ' Status is unquoted between the quoted Titulo and Descricao values, matching the
                ' column list above.
                sSQL = sSQL & "'," & hRSPessoas.Fields("Status").Value
                sSQL = sSQL & ",'" & Replace(hRSPessoas.Fields("Descricao").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao1").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao2").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao3").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao4").Value & "", "'", "''")
                sSQL = sSQL & "','" & Replace(hRSPessoas.Fields("Descricao5").Value & "", "'", "''")
                ' The closing quote of Descricao5 and the closing parenthesis are appended
                ' together.
                sSQL = sSQL & "')"
                ' Number 41 resumes at AprovaDivulgacoes.
                Pilha.Push(41)
                GoTo ExcluiRegistros
            End If
        End If
AprovaDivulgacoes:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        sSQL = sSQL & hRSPessoas.Fields("NroSequencial").Value
        sSQL = sSQL & ")"
        ' Number 42 resumes at ProximaDivulgacao.
        Pilha.Push(42)
        GoTo ExcluiRegistros
ProximaDivulgacao:
        hRSPessoas.MoveNext()
TestaDivulgacoes:
        If Not hRSPessoas.EOF Then
            GoTo CopiaDivulgacoes
        End If
        hRSPessoas1.MoveNext()
TestaAprovDivulgacoes:
        If Not hRSPessoas1.EOF Then
            GoTo LeDivulgacoes
        End If
        ' The old Rotina 8 rows are deleted once the loop has finished.
        sSQL = "DELETE from web_aprovacao_status where Rotina = 8 and NroReq = 0"
        Pilha.Push(43)
        GoTo ExcluiRegistros
ExcluiDivulgacoes:
        sSQL = "DELETE FROM CST_DIVULGACOES_TEC WHERE Status <> 1"
        ' Number 44 continues at AlteraFerias.
        Pilha.Push(44)
        GoTo ExcluiRegistros
' Control arrives by Pop 44, or by GoTo when CST_DIVULGACOES_TEC does not exist. No table is
' created here. WEB_PROGRAMACAO_FERIAS is only altered, and its pending approvals are renumbered.
AlteraFerias:
        ' prfNroSequencial marks an already converted WEB_PROGRAMACAO_FERIAS. Because of this
        ' check, the old-key drop and the Rotina 11 migration run only once, even though the new
        ' key is named PK_WPROGFER1 and the drop uses PK_WPROGFER.
        If fSeJaExisteColuna("WEB_PROGRAMACAO_FERIAS", "prfNroSequencial") = False Then
            NomeTabela = "Alterando WEB_PROGRAMACAO_FERIAS"
            ' The old key PK_WPROGFER is dropped by name on classes other than Sybase and Oracle.
            sSQL = "ALTER TABLE WEB_PROGRAMACAO_FERIAS DROP CONSTRAINT PK_WPROGFER"
            If mClasseBD = enum_Classe_BD.en_Sybase Or mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = "ALTER TABLE WEB_PROGRAMACAO_FERIAS DROP PRIMARY KEY"
            End If
            ' Number 45 resumes at SequencialFerias. The pushed numbers 45 to 49 fix the order:
            ' drop key, add column, migrate approvals, delete old approvals, add key.
            Pilha.Push(45)
            GoTo ExcluiRegistros
        Else
            ' When prfNroSequencial is present, the flow goes straight to the history tables.
            GoTo HistAprovacao
        End If
SequencialFerias:
        ' As with NroReq, sInc is joined to the table name with no space between them.
        sSQL = "ALTER TABLE WEB_PROGRAMACAO_FERIAS" & sInc & sAP
        ' DEFAULT(1) gives every existing vacation row prfNroSequencial 1 when the column is
        ' added. On Oracle and Sybase it is rewritten by the same Replace pair used for the 0
        ' defaults, with 1 in place of 0.
        sSQL = sSQL & "prfNroSequencial " & fTpDado(3, 0, True, 4) & " DEFAULT(1)"
        ' No comma strip runs before sFP, the same as for NroReq.
        sSQL = sSQL & sFP
        Select Case mClasseBD
            Case enum_Classe_BD.en_Oracle
                ' For a type text "INTEGER NOT NULL DEFAULT(1)", the first Replace gives "INTEGER
                ' DEFAULT 1 DEFAULT(1)". The second gives "INTEGER DEFAULT 1 NOT NULL".
                sSQL = Replace(sSQL, "NOT NULL", "DEFAULT 1")
                sSQL = Replace(sSQL, "DEFAULT(1)", "NOT NULL")
            Case enum_Classe_BD.en_Sybase
                sSQL = Replace(sSQL, "DEFAULT(1)", "DEFAULT 1")
        End Select
        ' Number 46 resumes at MigraFerias, once the new column exists.
        Pilha.Push(46)
        GoTo ExcluiRegistros
MigraFerias:
        ' No source table is copied for vacations. Each pending approval row is only written again
        ' with a NroReq, so there is no inner loop and no ordering.
        sSQL = "Select * from web_aprovacao_status where Rotina = 11 and NroReq = 0"
        ' The whole Rotina 11 set is read into one cursor with no ORDER BY, because each row is
        ' handled on its own.
        hRSPessoas1 = mHdlADO.Execute(sSQL, , 0)
        ' As in the other loops, the first pass skips the MoveNext so the first row is handled. An
        ' empty result goes straight to the delete.
        GoTo TestaAprovFerias
' Control reaches this label from TestaAprovFerias for each remaining approval row. Each row
' produces exactly one insert.
AprovaFerias:
        sSQL = "INSERT INTO WEB_APROVACAO_STATUS ("
        sSQL = sSQL & "Rotina,"
        sSQL = sSQL & "Nivel,"
        sSQL = sSQL & "CodPessoaRequis, "
        sSQL = sSQL & "CodPessoaRequisitado, "
        sSQL = sSQL & "DataEnvio, "
        sSQL = sSQL & "CodPessoaAprov, "
        sSQL = sSQL & "DataAprov, "
        sSQL = sSQL & "Notificacao, "
        sSQL = sSQL & "NroReq"
        sSQL = sSQL & ") VALUES ("
        sSQL = sSQL & hRSPessoas1.Fields("Rotina").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("Nivel").Value & ","
        ' Unlike the other migrations, the original CodPessoaRequis is kept here.
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequis").Value & ","
        sSQL = sSQL & hRSPessoas1.Fields("CodPessoaRequisitado").Value & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataEnvio").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("CodPessoaAprov").Value) & ","
        sSQL = sSQL & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(hRSPessoas1.Fields("DataAprov").Value, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ","
        sSQL = sSQL & oLib.CR_fDesformatVlr(hRSPessoas1.Fields("Notificacao").Value) & ", "
        ' Every migrated vacation approval gets NroReq 1, the same value the new prfNroSequencial
        ' column defaults to. The new row differs from the old NroReq 0 row in that column alone,
        ' so the insert can happen before the old row is deleted.
        sSQL = sSQL & 1
        sSQL = sSQL & ")"
        ' Number 47 resumes at ProximaFerias, which advances the single cursor.
        Pilha.Push(47)
        GoTo ExcluiRegistros
ProximaFerias:
        hRSPessoas1.MoveNext()
TestaAprovFerias:
        If Not hRSPessoas1.EOF Then
            GoTo AprovaFerias
        End If
        ' As with the other migrations, the old rows are removed only after the cursor has been
        ' fully read.
        sSQL = "delete from web_aprovacao_status where Rotina = 11 and NroReq = 0"
        ' Number 48 resumes at PKFerias, so the key is added only after the old NroReq 0 rows are
        ' gone.
        Pilha.Push(48)
        GoTo ExcluiRegistros
PKFerias:
        sSQL = "ALTER TABLE WEB_PROGRAMACAO_FERIAS ADD CONSTRAINT "
        ' The key is added only after prfNroSequencial exists and has its default filled in,
        ' because the key includes that column.
        sSQL = sSQL & "PK_WPROGFER1 PRIMARY KEY (prfCodPessoa, prfInicPerAquisitivo, prfNroPeriodoGozo, prfNroSequencial)"
        ' Number 49 moves on to HistAprovacao, the same label the already-converted path reaches.
        Pilha.Push(49)
        GoTo ExcluiRegistros
HistAprovacao:
        ' The history tables need no migration. Each one is created only if absent, and when it
        ' already exists the flow falls through to the next label, so a partly created set is
        ' completed on a later run. The three history tables for languages, professional history
        ' and publications are created only when their CST source table exists.
        If fSeJaExisteTabela("HIST_WEB_APROVACAO_STATUS") = False Then
            NomeTabela = "Criando HIST_WEB_APROVACAO_STATUS"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_APROVACAO_STATUS ("
            ' A NroSolic column leads every history key in this block. In two tables the column is
            ' named sahNroSolic and sasNroSolic.
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Rotina " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Nivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequisitado " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Notificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            ' NroReq is part of this history key, just as it is part of PK_WAPROVST1 on the live
            ' table.
            sSQL = sSQL & "NroReq " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Constraint PK_HWAPROVST "
            sSQL = sSQL & "Primary Key(NroSolic,Rotina, Nivel, CodPessoaRequis, CodPessoaRequisitado, NroReq)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 50 resumes at HistPessoaDado. That is the label reached by falling out of the
            ' If when HIST_WEB_APROVACAO_STATUS already exists.
            Pilha.Push(50)
            GoTo ExcluiRegistros
        End If
' Each history label below repeats one pattern: an existence check, a CREATE with the Oracle
' tablespace clauses, and a Push of the number that leads to the next label.
HistPessoaDado:
        If fSeJaExisteTabela("HIST_WEB_PESSOA_DADO") = False Then
            NomeTabela = "Criando HIST_WEB_PESSOA_DADO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PESSOA_DADO("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DeficienteFisico " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWEBPESDADO "
            ' This key is just NroSolic and CodPessoa, because this history table has no
            ' CodPessoaRequis column.
            sSQL = sSQL & "Primary Key(NroSolic, CodPessoa)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Pilha.Push(51)
            GoTo ExcluiRegistros
        End If
HistPessoaEndereco:
        ' Like most history tables here, this one ends with DataEnvio, CodPessoaAprov, DataAprov
        ' and Status after its own columns. The approval-status table and the two tables with
        ' prefixed names are laid out differently.
        If fSeJaExisteTabela("HIST_WEB_PESSOA_ENDERECO") = False Then
            NomeTabela = "Criando HIST_WEB_PESSOA_ENDERECO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PESSOA_ENDERECO ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Logradouro " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Numero " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Complemento " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Bairro " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "CEP " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "Telefone " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Ramal " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Fax " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Email " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "TelComercial " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "TelCelular " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Localizacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "TelCelularExtra " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ESEndTpLogradouro " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "ESEndCodMunicipio " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ESExtPaisResidencia " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ESExtTpLogradouro " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "ESExtDescLogradouro " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "ESExtNrLogradouro " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ESExtComplemento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ESExtBairro " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ESExtNomeCidade " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ESExtCodPostal " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWEBPESEND "
            sSQL = sSQL & "Primary Key(NroSolic, CodPessoa, CodPessoaRequis)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 52 resumes at HistPessoaFoto.
            Pilha.Push(52)
            GoTo ExcluiRegistros
        End If
HistPessoaFoto:
        ' The check and the CREATE both use the name HIST_WEB_PESSOA_FOTO1, so a later run finds
        ' the table this one created.
        If fSeJaExisteTabela("HIST_WEB_PESSOA_FOTO1") = False Then
            NomeTabela = "Criando HIST_WEB_PESSOA_FOTO1"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PESSOA_FOTO1 ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            ' Foto is the only column in this function declared with type code 1.
            sSQL = sSQL & "Foto " & fTpDado(1, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWPESSFOTO "
            sSQL = sSQL & "Primary Key(NroSolic, CodPessoa, CodPessoaRequis)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Pilha.Push(53)
            GoTo ExcluiRegistros
        End If
HistProgFerias:
        ' This history key includes prfCodPessoaRequis and has no prfNroSequencial column. The new
        ' key of WEB_PROGRAMACAO_FERIAS is the reverse: it includes prfNroSequencial and no
        ' requester column.
        If fSeJaExisteTabela("HIST_WEB_PROGRAMACAO_FERIAS") = False Then
            NomeTabela = "Criando HIST_WEB_PROGRAMACAO_FERIAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PROGRAMACAO_FERIAS ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "prfCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "prfCodPessoaRequis " & fTpDado(4, 0, True, 0)
            ' prfInicPerAquisitivo is a type-8 column inside the key, and it passes True like the
            ' other key columns.
            sSQL = sSQL & "prfInicPerAquisitivo " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "prfFimPerAquisitivo " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfNroPeriodoGozo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "prfInicUsofruicao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfFimUsofruicao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfDataRetorno " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfAbonoPecuniario " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "prfAdto13Salario " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "prfDataPagamento " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfDiasGozados " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prfDiasAbono " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prfCodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "prfNroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "prfNroMatrExterno " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfNroRegistro " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfDiasSaldo " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prfDiasAntecipacao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prfCompetFerias " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfTrataPAQIncompleto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "prfCalculoCfProgramacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "prfDireitoApurado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prfIdSelecao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "prfStatus " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfDataFimEstabilidade " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "prfAdtoSalario " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfAdtoNroParcelasDesc " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "prfAdtoCompetIniDesc " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWPROGFER "
            sSQL = sSQL & "Primary Key(NroSolic, prfCodPessoa, prfCodPessoaRequis, prfInicPerAquisitivo, prfNroPeriodoGozo)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 54 resumes at HistRescisao.
            Pilha.Push(54)
            GoTo ExcluiRegistros
        End If
HistRescisao:
        ' CodEmpresa, a 3-character type-10 column, is part of this key, so the key mixes numeric
        ' and text columns.
        If fSeJaExisteTabela("HIST_WEB_REM_SOLIC_RESCISAO") = False Then
            NomeTabela = "Criando HIST_WEB_REM_SOLIC_RESCISAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_REM_SOLIC_RESCISAO ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodPessoaRescisao " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodSolicitante " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "ObservacaoSolic1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "TipoAvisoPrevio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodCausaRescisao " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "DataRescisao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataPagamento " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataInicioAviso " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWSOLICRESC "
            sSQL = sSQL & "Primary Key(NroSolic, NroSolicitacao, CodEmpresa)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 55 resumes at HistAltHorario.
            Pilha.Push(55)
            GoTo ExcluiRegistros
        End If
HistAltHorario:
        ' This table and the next use prefixed column names, sah and sas, and their approval
        ' columns carry the prefix too.
        If fSeJaExisteTabela("HIST_WEB_SOLIC_ALT_HORARIO") = False Then
            NomeTabela = "Criando HIST_WEB_SOLIC_ALT_HORARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_SOLIC_ALT_HORARIO ("
            sSQL = sSQL & "sahNroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sahCodPes " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sahCodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sahCodHorario " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "sahDataAlt " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sahObservacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "sahDataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sahCodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "sahDataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sahStatus " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWSAHOR "
            ' The key includes sahCodHorario, an 8-character type-10 column.
            sSQL = sSQL & "Primary Key(sahNroSolic, sahCodPes, sahCodPessoaRequis, sahCodHorario)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 56 resumes at HistAltSalario.
            Pilha.Push(56)
            GoTo ExcluiRegistros
        End If
HistAltSalario:
        If fSeJaExisteTabela("HIST_WEB_SOLIC_ALT_SALARIO") = False Then
            NomeTabela = "Criando HIST_WEB_SOLIC_ALT_SALARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_SOLIC_ALT_SALARIO ("
            sSQL = sSQL & "sasNroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sasCodRequisitante " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sasCodRequisitado " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "sasCodCargo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "sasNroNivel " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "sasSalario " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "sasObservacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "sasObservacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "sasObservacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "sasObservacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "sasDataProgramada " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sasCodMotivo " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "sasDataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sasCodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "sasDataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sasStatus " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWSALTSAL "
            ' The key names requester and requested person directly. This table has no
            ' CodPessoaRequis column.
            sSQL = sSQL & "Primary Key(sasNroSolic, sasCodRequisitante, sasCodRequisitado)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 57 resumes at HistVaga.
            Pilha.Push(57)
            GoTo ExcluiRegistros
        End If
HistVaga:
        If fSeJaExisteTabela("HIST_WEB_CES_QL_VAGA") = False Then
            NomeTabela = "Criando HIST_WEB_CES_QL_VAGA"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CES_QL_VAGA ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroVaga " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpLotacao " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "TipoPessoa " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "CodEmpCargo " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodCargo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CompetenciaCriacao " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataCriacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Descricao1Vaga " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao2Vaga " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao3Vaga " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao4Vaga " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Desabilitada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CompetDesabilitacao " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataDesabilitacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodRequisitante " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Ocupada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWQLVAG "
            ' The key is NroSolic with CodEmpresa and NroVaga.
            sSQL = sSQL & "Primary Key(NroSolic, CodEmpresa, NroVaga)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 58 resumes at HistReqPessoal.
            Pilha.Push(58)
            GoTo ExcluiRegistros
        End If
HistReqPessoal:
        If fSeJaExisteTabela("HIST_WEB_CES_QL_REQ_PESSOAL") = False Then
            NomeTabela = "Criando HIST_WEB_CES_QL_REQ_PESSOAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CES_QL_REQ_PESSOAL ("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroRequisicao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataInclusao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "TipoRequisicao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoSubstituicao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodPessoaSubstituido " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "NroVaga " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "OrigemRequisicao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodRequisitante " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Turno " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoSalario " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Salario " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "CodHorario " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "ObservacaoRequis1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoRequis2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoRequis3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoRequis4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodEmpProcSeletivo " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodProcSeletivo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "CodRequisitado " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HWQLREQP "
            ' The key is NroSolic with CodEmpresa and NroRequisicao.
            sSQL = sSQL & "Primary Key(NroSolic, CodEmpresa, NroRequisicao)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 59 resumes at HistSolicMovimento.
            Pilha.Push(59)
            GoTo ExcluiRegistros
        End If
HistSolicMovimento:
        If fSeJaExisteTabela("HIST_WEB_PES_SOLIC_MOVIMENTO") = False Then
            NomeTabela = "Criando HIST_WEB_PES_SOLIC_MOVIMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PES_SOLIC_MOVIMENTO "
            sSQL = sSQL & "("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodSolicitante " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaMov " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSolicitacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Justificativa1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Justificativa4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ObservacaoSolic1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoSolic4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodEmpresaDestino " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "NroFilialDestino " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodLotacDestino " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "CodHorarioDestino " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "CodGPRSDestino " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_HWSOLICMOV "
            ' This four-column key includes both the requester CodSolicitante and the moved person
            ' CodPessoaMov.
            sSQL = sSQL & "PRIMARY KEY(NroSolic, CodSolicitante, CodPessoaMov, NroSolicitacao)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 60 resumes at HistCurso.
            Pilha.Push(60)
            GoTo ExcluiRegistros
        End If
HistCurso:
        ' This table mirrors WEB_CRL_CURSO, with NroSolic in front of its key and the approval
        ' columns appended. curDocAnexo is not included.
        If fSeJaExisteTabela("HIST_WEB_CRL_CURSO") = False Then
            NomeTabela = "Criando HIST_WEB_CRL_CURSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CRL_CURSO "
            sSQL = sSQL & "("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataInicio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataTermino " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Entidade " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Situacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_HWCRL_CURSO "
            sSQL = sSQL & "PRIMARY KEY(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 61 resumes at HistFormacao.
            Pilha.Push(61)
            GoTo ExcluiRegistros
        End If
HistFormacao:
        ' This table mirrors WEB_CRL_FORMACAO_ESCOLAR without cfeDocAnexo, and adds NroSolic and
        ' the approval columns.
        If fSeJaExisteTabela("HIST_WEB_CRL_FORMACAO_ESCOLAR") = False Then
            NomeTabela = "Criando HIST_WEB_CRL_FORMACAO_ESCOLAR"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CRL_FORMACAO_ESCOLAR "
            sSQL = sSQL & "("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeCurso " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodNivelCurso " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Entidade " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DataInicio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataTermino " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Situacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "GrauInstrucao " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Enfase " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Andamento " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "GrupoCursos " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataInterrupcao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "TipoInstituicao " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "InstitPublicaPrivada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Periodo " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "PeriodoMTN " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "IdBolsa " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PercBolsa " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "IdAjFund " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PercAjFund " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "FaseCurso " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "SitValidade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DtValidada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_HWCRL_FORM_ESC "
            sSQL = sSQL & "PRIMARY KEY(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 62 resumes at HistExperiencia.
            Pilha.Push(62)
            GoTo ExcluiRegistros
        End If
HistExperiencia:
        If fSeJaExisteTabela("HIST_WEB_CRL_EXPERIENCIA") = False Then
            NomeTabela = "Criando HIST_WEB_CRL_EXPERIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CRL_EXPERIENCIA "
            sSQL = sSQL & "("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "NomeEmpresa " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "NomeCargo " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DataAdmissao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataSaida " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_HWCRL_EXPERIENCIA "
            sSQL = sSQL & "PRIMARY KEY(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 63 resumes at HistOutraExp.
            Pilha.Push(63)
            GoTo ExcluiRegistros
        End If
HistOutraExp:
        If fSeJaExisteTabela("HIST_WEB_CRL_OUTRA_EXPERIENCIA") = False Then
            NomeTabela = "Criando HIST_WEB_CRL_OUTRA_EXPERIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CRL_OUTRA_EXPERIENCIA "
            sSQL = sSQL & "("
            sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao7 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao8 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_HWCRL_OUTR_EXP "
            sSQL = sSQL & "PRIMARY KEY(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
            If mClasseBD = enum_Classe_BD.en_Oracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Number 64 resumes at HistDivulgacoes.
            Pilha.Push(64)
            GoTo ExcluiRegistros
        End If
HistDivulgacoes:
        ' This uses the same CST_DIVULGACOES_TEC check as CriaDivulgacoes. This function creates
        ' the web and history publication tables only when that source table exists.
        If fSeJaExisteTabela("CST_DIVULGACOES_TEC") = True Then
            If fSeJaExisteTabela("HIST_WEB_CST_DIVULGACOES_TEC") = False Then

                NomeTabela = "Criando HIST_WEB_CST_DIVULGACOES_TEC"
                sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CST_DIVULGACOES_TEC ("
                sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "Titulo " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "Descricao " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao3 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao4 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Descricao5 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
                sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "Constraint PK_HWCSTDIVULGTEC "
                sSQL = sSQL & "Primary Key(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                ' Number 65 resumes at HistIdiomas.
                Pilha.Push(65)
                GoTo ExcluiRegistros
            End If
        End If
HistIdiomas:
        ' This uses the same CST_IDIOMAS check as CriaIdiomas, so the language history table is
        ' created only alongside that source table.
        If fSeJaExisteTabela("CST_IDIOMAS") = True Then
            If fSeJaExisteTabela("HIST_WEB_CST_IDIOMAS") = False Then

                NomeTabela = "Criando HIST_WEB_CST_IDIOMAS"
                sSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CST_IDIOMAS ("
                sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "Idioma " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "Nivel " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelEntende " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelLe " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelEscreve " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "NivelFala " & fTpDado(10, 8, False, 0)
                sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
                sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "Constraint PK_HWCSTIDIOMAS "
                sSQL = sSQL & "Primary Key(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                ' Number 66 resumes at HistHistProf.
                Pilha.Push(66)
                GoTo ExcluiRegistros
            End If
        End If
HistHistProf:
        ' The history name here is HIST_CST_CRL_HIST_PROFISSIONAL, without WEB. The check and the
        ' CREATE use that same name.
        If fSeJaExisteTabela("CST_CRL_HIST_PROFISSIONAL") = True Then
            If fSeJaExisteTabela("HIST_CST_CRL_HIST_PROFISSIONAL") = False Then

                NomeTabela = "Criando HIST_CST_CRL_HIST_PROFISSIONAL"
                sSQL = "CREATE " & mTableComplemento & " TABLE HIST_CST_CRL_HIST_PROFISSIONAL ("
                sSQL = sSQL & "NroSolic " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "CodPessoaRequis " & fTpDado(4, 0, True, 0)
                sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
                sSQL = sSQL & "CodArea " & fTpDado(10, 3, False, 0)
                sSQL = sSQL & "NomeEmpresa " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "NomeCargo " & fTpDado(10, 70, False, 0)
                sSQL = sSQL & "Cidade " & fTpDado(10, 30, False, 0)
                sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
                sSQL = sSQL & "Pais " & fTpDado(10, 20, False, 0)
                sSQL = sSQL & "DataAdmissao " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "DataSaida " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "CodMotivoSaida " & fTpDado(10, 3, False, 0)
                sSQL = sSQL & "Observacao " & fTpDado(10, 255, False, 0)
                sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
                sSQL = sSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
                sSQL = sSQL & "DataAprov " & fTpDado(8, 0, False, 0)
                sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
                sSQL = sSQL & "Constraint PK_HCSTHPROF "
                ' Here NroSequencial comes last in the key, unlike in the web table's key.
                sSQL = sSQL & "Primary Key(NroSolic, CodPessoa, CodPessoaRequis, NroSequencial)"
                If mClasseBD = enum_Classe_BD.en_Oracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                ' Number 67 ends the chain at SetaVersao. A run that skips this CREATE falls
                ' through to the same label.
                Pilha.Push(67)
                GoTo ExcluiRegistros
            End If
        End If
SetaVersao:
        ' The fixed 100 replaces the running value of StatusIncremento times 100 for this last
        ' message.
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty return value means the chain ran to the end, including any steps the user chose
        ' to continue past after an error.
        fSvcPack769 = ""
Fim:
        Call oProg.CR_Termina()
        Exit Function
' Control arrives here from any failing line while On Error GoTo TrataErro is active, including
' the Err.Raise(3) in ExcluiRegistros.
TrataErro:
        ' NomeTabela is set only by the create and alter steps. A failure inside a migration loop,
        ' an approval insert or a delete therefore reports the name of the table that was last
        ' created or altered, not the table the failing statement touches. The SQL text that
        ' follows in the message shows the actual statement.
        Msg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & NomeTabela & vbCrLf & sSQL
        ' The question is appended directly after the SQL text, so the prompt shows the failing
        ' statement followed by the continue question. Yes resumes, and No abandons the upgrade.
        If VBLibrary.VB6Methods.MsgBox6(Msg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues with the statement after the one that failed. When the failure
            ' is the Execute in ExcluiRegistros, the progress update and the Pop still run. The
            ' chain then moves on to the step after the failed statement, as if that statement had
            ' succeeded.
            Resume Next
        End If
        fSvcPack769 = Msg
        ' If the user declines, the error text becomes the return value and Resume Fim clears the
        ' error state. CR_Termina still runs, and the progress window closes on both the success
        ' path and the abort path.
        Resume Fim
        Resume
        Resume
' Every step ends here. The step sets sSQL, pushes the number of the step that follows it, and
' jumps to this label. This block runs the statement, advances the progress bar and pops that
' number to decide where to go next. Each label therefore behaves like a subroutine with a single
' shared return point. A new step needs a new Push before its GoTo and a matching Case in the
' Select below.
ExcluiRegistros:
        'Atualiza clausula
        Call AtualizaPostgres(sSQL)
        ' Every DDL and DML statement of the upgrade runs through this single Execute. It runs
        ' after AtualizaPostgres has been given sSQL, so any change that call makes to sSQL is
        ' what gets executed.
        mHdlADO.Execute(sSQL)
        'Se for Access então
        If mClasseBD = enum_Classe_BD.en_Access Then
            '   Verifica se é create
            PosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            ' Only statements that start with the same "CREATE " & mTableComplemento & " TABLE"
            ' prefix used throughout this function are matched. A create written any other way
            ' would not be passed to sSetPermiteStrNula.
            If PosIni Then
                '       Verifica nome tabela
                PosFim = InStr(sSQL, "(")
                ' Suppose the CREATE prefix is 20 characters long and the statement reads
                ' "<prefix> WEB_X (" with "(" at position 28. Mid(sSQL, 21, 7) then takes " WEB_X
                ' ", and Trim gives WEB_X. The first "(" is the column-list opener because no
                ' table name here contains one.
                sTabela = Trim(Mid(sSQL, PosIni + Len("CREATE " & mTableComplemento & " TABLE"), PosFim - PosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                ' sSetPermiteStrNula receives the bare table name. It runs only after the CREATE
                ' has executed, because the Execute comes first.
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        ' StatusIncremento is an Integer, so it keeps counting well past 32,767 executed
        ' statements. Large migrations count one statement per copied row and one per approval
        ' row.
        StatusIncremento = StatusIncremento + 1
        ' PosIni only holds the return value here and is not read before the next InStr overwrites
        ' it. During migration loops the progress text still shows the last create or alter name,
        ' because NomeTabela is not changed there.
        PosIni = oProg.CR_SetProgresso(NomeTabela, StatusIncremento * StatusProgresso)
        ' DoEvents after each statement keeps the progress window responsive through long
        ' migration loops.
        VBLibrary.VB6Methods.DoEvents6()
        ' If control arrives here without a pending Push, there is nowhere to return to. Error 3
        ' is raised so that this case goes through TrataErro like any other failure, instead of
        ' reaching the Select with an empty stack.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' The popped number picks the next label. The numbers have to agree with the Push calls
        ' above. Some cases lead to the same label: 8 and 11 both go to CriaFormacao, and 16 and
        ' 19 both go to CriaIdiomas, so the newly-created path and the altered-table path meet at
        ' the next table. There is no Case Else. A number outside 1 to 67 drops out of the Select
        ' and reaches End Function without CR_Termina being called.
        Select Case Pilha.Pop()
            ' Cases 1 to 3 belong to the WEB_APROVACAO_STATUS change and 4 to 11 to the course
            ' table. Each later group belongs to one table section in the order above: 12 to 19,
            ' 20 to 24, 25 to 29, 30 to 34, 35 to 39, 40 to 44, vacations 45 to 49, history tables
            ' 50 to 66.
            Case 1
                GoTo AlteraAprovacaoStatus
            Case 2
                GoTo PKAprovacaoStatus
            Case 3
                GoTo CriaCurso
            Case 4
                GoTo MigraCurso
            ' Cases 5 and 6 form the course loop. Case 5 returns to the approval insert after a
            ' copy, and case 6 returns to the inner MoveNext after an approval. The same pair
            ' exists for each copied table: 13 and 14, 21 and 22, 26 and 27, 31 and 32, 36 and 37,
            ' 41 and 42.
            Case 5
                GoTo AprovaCurso
            Case 6
                GoTo ProximoCurso
            Case 7
                GoTo ExcluiCurso
            Case 8
                GoTo CriaFormacao
            Case 9
                GoTo StatusCurso
            Case 10
                GoTo PKCurso
            Case 11
                GoTo CriaFormacao
            Case 12
                GoTo MigraFormacao
            Case 13
                GoTo AprovaFormacao
            Case 14
                GoTo ProximaFormacao
            Case 15
                GoTo ExcluiFormacao
            Case 16
                GoTo CriaIdiomas
            Case 17
                GoTo RequisFormacao
            Case 18
                GoTo PKFormacao
            Case 19
                GoTo CriaIdiomas
            Case 20
                GoTo MigraIdiomas
            Case 21
                GoTo AprovaIdiomas
            Case 22
                GoTo ProximoIdioma
            Case 23
                GoTo ExcluiIdiomas
            Case 24
                GoTo CriaExperiencia
            Case 25
                GoTo MigraExperiencia
            Case 26
                GoTo AprovaExperiencia
            Case 27
                GoTo ProximaExperiencia
            Case 28
                GoTo ExcluiExperiencia
            Case 29
                GoTo CriaOutraExp
            Case 30
                GoTo MigraOutraExp
            Case 31
                GoTo AprovaOutraExp
            Case 32
                GoTo ProximaOutraExp
            Case 33
                GoTo ExcluiOutraExp
            Case 34
                GoTo CriaHistProf
            Case 35
                GoTo MigraHistProf
            Case 36
                GoTo AprovaHistProf
            Case 37
                GoTo ProximoHistProf
            Case 38
                GoTo ExcluiHistProf
            Case 39
                GoTo CriaDivulgacoes
            Case 40
                GoTo MigraDivulgacoes
            Case 41
                GoTo AprovaDivulgacoes
            Case 42
                GoTo ProximaDivulgacao
            Case 43
                GoTo ExcluiDivulgacoes
            Case 44
                GoTo AlteraFerias
            Case 45
                GoTo SequencialFerias
            Case 46
                GoTo MigraFerias
            ' The vacation loop has a single return, 47, because it has no copy step.
            Case 47
                GoTo ProximaFerias
            Case 48
                GoTo PKFerias
            Case 49
                GoTo HistAprovacao
            ' Cases 50 to 66 each lead to the next history label. A newly created history table
            ' therefore continues exactly where the fall-through from an existing one would.
            Case 50
                GoTo HistPessoaDado
            Case 51
                GoTo HistPessoaEndereco
            Case 52
                GoTo HistPessoaFoto
            Case 53
                GoTo HistProgFerias
            Case 54
                GoTo HistRescisao
            Case 55
                GoTo HistAltHorario
            Case 56
                GoTo HistAltSalario
            Case 57
                GoTo HistVaga
            Case 58
                GoTo HistReqPessoal
            Case 59
                GoTo HistSolicMovimento
            Case 60
                GoTo HistCurso
            Case 61
                GoTo HistFormacao
            Case 62
                GoTo HistExperiencia
            Case 63
                GoTo HistOutraExp
            Case 64
                GoTo HistDivulgacoes
            Case 65
                GoTo HistIdiomas
            Case 66
                GoTo HistHistProf
            ' Case 67 is the only way from ExcluiRegistros to the normal end of the function.
            Case 67
                GoTo SetaVersao
        End Select
    End Function

    ''' <summary>
    ''' The recordset is closed only when one is assigned and open, and AndAlso keeps State from
    ''' being read on Nothing. The variable keeps its reference after Close. Each caller then
    ''' overwrites it with the next Execute result.
    ''' </summary>
    Private Sub sFechaRecordset769(ByRef hRS As ADODB.Recordset)
        If Not hRS Is Nothing AndAlso hRS.State = ADODB.ObjectStateEnum.adStateOpen Then
            hRS.Close()
        End If
    End Sub

End Module
