' Brings the database schema up to update levels 534, 535, 536, 542 and 543. Each function adds
' one column or creates one or more tables, and only when fSeJaExisteColuna or fSeJaExisteTabela
' reports it missing, so running a pack again skips work already done. Each statement is pushed
' through a shared block labelled TrataSql, entered with GoTo after a return label number is
' pushed on lSeq, and left by popping that number. Errors go to a handler that shows the failing
' SQL and lets the user continue or stop. A function returns "" on success, or a message when
' tablespaces are not given or the user stops after an error.
Option Strict Off
Option Explicit On
Imports VBLibrary
Partial Module Pack1

    ''' <summary>
    ''' Adds column rscGeracaoGRRF to SELECAO_RESCISAO when it is missing. It returns "" when it
    ''' ends normally, or the error text when the user stops after a failure.
    ''' </summary>
    Public Function fSvcPack534() As Object
        ' Holds the label number that TrataSql jumps back to. Each statement pushes exactly one
        ' number before its GoTo TrataSql, and TrataSql pops it again, so the stack is empty
        ' between statements.
        Dim lSeq As New Stack(Of Integer)
        ' Set before any work, so a failure anywhere below, including inside TrataSql, goes to
        ' ErrorHandler.
        On Error GoTo ErrorHandler
        Dim sSql As String
        Dim sProcesso As String
        Dim iInstr As Short
        Dim iInstrAux As Short
        Dim sNomeObjeto As String

        Dim sMsg As String
        Dim iContador As Short
        Dim dPercent As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sFP As String
        Dim sAP As String

        ' Sets up the shared progress window before the first value is sent. The window is closed
        ' again through CR_Termina on every exit path: the tablespace cancel, Finaliza, and the
        ' error path through Resume Finaliza.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 534"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With 'Progresso

        ' With a single possible statement, each step is worth the full 100. The "Verificação"
        ' call below therefore already shows 100 before anything runs.
        dPercent = 100
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Solicitação Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Only for mClasseBD = 1, and only while either tablespace name is still empty. Once
            ' both are set, later packs in the same session skip the prompt.
            sProcesso = "Solicitação Tablespaces"
            ' The first argument 1 opens SPTablespace modally, so execution waits here until the
            ' form closes and then reads gfTSStatus.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' This exit comes before any statement runs, so the schema is untouched. The
                ' progress window is closed here because the code returns directly instead of
                ' passing through Finaliza.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' The four strings are filled before any SQL is built. This pack splices sInc, sAP and sFP
        ' around the new column definition, and sAlt is not read by these packs.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The existence check is what makes rerunning the pack harmless. Without it, a second run
        ' would fail on a duplicate column and drop into ErrorHandler.
        If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscGeracaoGRRF") Then

            sProcesso = "Alterando SELECAO_RESCISAO"
            ' The statement is assembled as ALTER TABLE SELECAO_RESCISAO, then sInc and sAP, then
            ' the column name with its type text from fTpDado, then sFP. TrataSql executes it as
            ' one string.
            sSql = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            sSql = sSql & "rscGeracaoGRRF " & fTpDado(3, 0, False, 2)
            sSql = sSql & sFP
            ' Pushing 1 makes TrataSql come back to label 1, which is also where control lands
            ' when the column already exists.
            lSeq.Push(1)
            GoTo TrataSql

        End If

1:
        ' Reached either directly, when nothing needed changing, or after TrataSql pops 1. The ""
        ' return value means success to the caller.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack534 = ""

Finaliza:
        ' The single normal exit point; the error path reaches it too through Resume Finaliza.
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        ' Includes the error number, description, current step name and the last SQL text. If the
        ' error happens before any statement is built, sSql is still empty and only the step is
        ' shown.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next goes on with the statement after the one that failed. When Execute
            ' failed, the code still parses the name, advances progress and pops lSeq, so later
            ' steps keep running.
            Resume Next
        End If

        ' When the user answers No, the message becomes the return value and the function ends
        ' through Finaliza without running any further statements.
        fSvcPack534 = sMsg
        Resume Finaliza

TrataSql:
        ' AtualizaPostgres gets the statement before Execute runs. It is therefore reached even
        ' when Execute itself then raises an error.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' This runs only for mClasseBD = 0 and only for CREATE TABLE statements. The table name is
        ' cut from after the prefix up to the first "(" and passed to sSetPermiteStrNula. It relies
        ' on each CREATE statement starting with this text and having "(" right after the table
        ' name.
        If mClasseBD = 0 Then
            iInstr = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iInstr Then
                iInstrAux = InStr(sSql, "(")
                iInstr = iInstr + Len("CREATE " & mTableComplemento & " TABLE")
                ' Worked case: if the prefix starts at position 1 and has length L, iInstr becomes
                ' L + 1, the space before the name. Mid$ takes everything up to just before the
                ' first "(", and Trim strips the spaces around the table name.
                sNomeObjeto = Trim(Mid$(sSql, iInstr, iInstrAux - iInstr))
                Call sSetPermiteStrNula(sNomeObjeto)
            End If
        End If

        ' Counts executed statements, not checked ones. Each statement adds dPercent to the value
        ' sent; pack 543, which can run six statements, uses 100 / 6 so it also ends at 100.
        iContador = iContador + 1

        ' The value sent is iContador times dPercent. Here one statement gives 1 × 100 = 100; the
        ' function's own return value is stored separately, so iInstr is only reused to receive
        ' this call's result.
        iInstr = oProg.CR_SetProgresso(sProcesso, iContador * dPercent)
        VB6Methods.DoEvents6()

        ' An empty stack means TrataSql was entered without a pushed label. Error 3 is raised and
        ' handled by ErrorHandler like any failed statement.
        If lSeq.Count = 0 Then Err.Raise(3)
        ' Sends control back to the label matching the pushed number, so the code resumes right
        ' after the statement that was just executed.
        Select Case lSeq.Pop
            Case 1
                GoTo 1
        End Select
        ' Reached only when the popped number matches no Case.
        Return fSvcPack534

    End Function
    ''' <summary>
    ''' Creates table EML_AVISO with a two-column primary key when it does not exist yet. It uses
    ''' the same progress, error handling and TrataSql flow as pack 534.
    ''' </summary>
    Public Function fSvcPack535() As Object
        Dim lSeq As New Stack(Of Integer)
        On Error GoTo ErrorHandler
        Dim sSql As String
        Dim sProcesso As String
        Dim iInstr As Short
        Dim iInstrAux As Short
        Dim sNomeObjeto As String

        Dim sMsg As String
        Dim iContador As Short
        Dim dPercent As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sFP As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 535"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With 'Progresso

        dPercent = 100
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Solicitação Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("EML_AVISO") Then

            sProcesso = "Criando EML_AVISO"
            ' Each fTpDado result is followed directly by the next column name or by "Constraint".
            ' The statement therefore relies on fTpDado returning its own separator after each
            ' column type.
            sSql = "CREATE " & mTableComplemento & " TABLE EML_AVISO ("
            sSql = sSql & "emlCodPessoa " & fTpDado(4, 0, True, 0) ' não permite nulo
            sSql = sSql & "emlCodAviso " & fTpDado(3, 0, True, 0) ' não permite nulo
            sSql = sSql & "emlDataEnvio " & fTpDado(8, 0, False, 0)


            sSql = sSql & "Constraint PK_EML_AVISO "
            sSql = sSql & "Primary Key(emlCodPessoa, emlCodAviso)"

            ' For mClasseBD = 1 the primary key index and the table get the tablespaces collected
            ' earlier. For any other value, only the closing parenthesis is added.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Label 1 is both the return point after execution and the fall-through point when the
            ' table already exists.
            lSeq.Push(1)
            GoTo TrataSql

        End If

1:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack535 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack535 = sMsg
        Resume Finaliza

TrataSql:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' The name found here is EML_AVISO, because "CREATE", mTableComplemento and "TABLE" come
        ' first and the first "(" directly follows the table name.
        If mClasseBD = 0 Then
            iInstr = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iInstr Then
                iInstrAux = InStr(sSql, "(")
                iInstr = iInstr + Len("CREATE " & mTableComplemento & " TABLE")
                sNomeObjeto = Trim(Mid$(sSql, iInstr, iInstrAux - iInstr))
                Call sSetPermiteStrNula(sNomeObjeto)
            End If
        End If

        iContador = iContador + 1

        iInstr = oProg.CR_SetProgresso(sProcesso, iContador * dPercent)
        VB6Methods.DoEvents6()

        If lSeq.Count = 0 Then Err.Raise(3)
        Select Case lSeq.Pop
            Case 1
                GoTo 1
        End Select
        Return fSvcPack535

    End Function
    ''' <summary>
    ''' Creates CPA_INICIO_CICLO, keyed on CodEmpHorario, CodHorario and CompetAnt, when it does not
    ''' exist. The flow, return values and error handling match the other packs.
    ''' </summary>
    Public Function fSvcPack536() As Object
        Dim lSeq As New Stack(Of Integer)
        On Error GoTo ErrorHandler
        Dim sSql As String
        Dim sProcesso As String
        Dim iInstr As Short
        Dim iInstrAux As Short
        Dim sNomeObjeto As String

        Dim sMsg As String
        Dim iContador As Short
        Dim dPercent As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sFP As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 536"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With 'Progresso

        dPercent = 100
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Solicitação Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)


        If Not fSeJaExisteTabela("CPA_INICIO_CICLO") Then

            sProcesso = "Criando CPA_INICIO_CICLO"
            ' Ciclo is the only column outside the primary key. Like the key columns, it is passed
            ' True as the third fTpDado argument, as the trailing comments mark.
            sSql = "CREATE " & mTableComplemento & " TABLE CPA_INICIO_CICLO ("
            sSql = sSql & "CodEmpHorario " & fTpDado(10, 3, True, 0) ' não permite nulo
            sSql = sSql & "CodHorario " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "CompetAnt " & fTpDado(4, 0, True, 0) ' não permite nulo
            sSql = sSql & "Ciclo " & fTpDado(3, 0, True, 0) ' não permite nulo

            sSql = sSql & "Constraint PK_INICICLO "
            sSql = sSql & "Primary Key(CodEmpHorario,CodHorario,CompetAnt)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Only one statement can run, so pushing 1 and returning to label 1 is the pack's
            ' whole sequence.
            lSeq.Push(1)
            GoTo TrataSql

        End If

1:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack536 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' After Yes on a failed CREATE, control still reaches the progress update and the pop.
            ' The pack then ends with "" even though the table was not created.
            Resume Next
        End If

        fSvcPack536 = sMsg
        Resume Finaliza

TrataSql:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            iInstr = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iInstr Then
                iInstrAux = InStr(sSql, "(")
                iInstr = iInstr + Len("CREATE " & mTableComplemento & " TABLE")
                sNomeObjeto = Trim(Mid$(sSql, iInstr, iInstrAux - iInstr))
                Call sSetPermiteStrNula(sNomeObjeto)
            End If
        End If

        iContador = iContador + 1

        iInstr = oProg.CR_SetProgresso(sProcesso, iContador * dPercent)
        VB6Methods.DoEvents6()

        If lSeq.Count = 0 Then Err.Raise(3)
        Select Case lSeq.Pop
            Case 1
                GoTo 1
        End Select
        Return fSvcPack536

    End Function
    ''' <summary>
    ''' Creates CPA_REL_AUS, keyed on NroEstacao and CodPessoa, when it does not exist. The control
    ''' flow is the same single-step pattern as packs 534 to 536.
    ''' </summary>
    Public Function fSvcPack542() As Object
        Dim lSeq As New Stack(Of Integer)
        On Error GoTo ErrorHandler
        Dim sSql As String
        Dim sProcesso As String
        Dim iInstr As Short
        Dim iInstrAux As Short
        Dim sNomeObjeto As String

        Dim sMsg As String
        Dim iContador As Short
        Dim dPercent As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sFP As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 542"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With 'Progresso

        dPercent = 100
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Solicitação Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)


        If Not fSeJaExisteTabela("CPA_REL_AUS") Then

            sProcesso = "Criando CPA_REL_AUS"
            ' InicJor is outside the primary key but is still passed True, so all three columns
            ' are marked not null by the trailing comments.
            sSql = "CREATE " & mTableComplemento & " TABLE CPA_REL_AUS ("
            sSql = sSql & "NroEstacao " & fTpDado(4, 0, True, 0) ' não permite nulo
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0) ' não permite nulo
            sSql = sSql & "InicJor " & fTpDado(4, 0, True, 0) ' não permite nulo

            sSql = sSql & "Constraint PK_RELAUS "
            sSql = sSql & "Primary Key(NroEstacao,CodPessoa)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            lSeq.Push(1)
            GoTo TrataSql

        End If

1:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack542 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        ' The same message shown to the user is returned, so the caller receives the step name and
        ' the SQL that failed.
        fSvcPack542 = sMsg
        Resume Finaliza

TrataSql:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            iInstr = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iInstr Then
                iInstrAux = InStr(sSql, "(")
                iInstr = iInstr + Len("CREATE " & mTableComplemento & " TABLE")
                sNomeObjeto = Trim(Mid$(sSql, iInstr, iInstrAux - iInstr))
                Call sSetPermiteStrNula(sNomeObjeto)
            End If
        End If

        iContador = iContador + 1

        iInstr = oProg.CR_SetProgresso(sProcesso, iContador * dPercent)
        VB6Methods.DoEvents6()

        If lSeq.Count = 0 Then Err.Raise(3)
        Select Case lSeq.Pop
            Case 1
                GoTo 1
        End Select
        Return fSvcPack542

    End Function
    ''' <summary>
    ''' Creates up to six tables: CST_PESSOA_CPM and five tables that share the
    ''' cadCodDetAssunto/cadDenominacao layout. Each is checked and created on its own. Labels 1 to
    ''' 6 chain them in order, so an existing table is skipped and the next check still runs.
    ''' </summary>
    Public Function fSvcPack543() As Object
        Dim lSeq As New Stack(Of Integer)
        On Error GoTo ErrorHandler
        Dim sSql As String
        Dim sProcesso As String
        Dim iInstr As Short
        Dim iInstrAux As Short
        Dim sNomeObjeto As String

        Dim sMsg As String
        Dim iContador As Short
        Dim dPercent As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sFP As String
        Dim sAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 543"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With 'Progresso

        ' Six possible statements split the bar: 100 / 6 ≈ 16.67 per executed statement. The first
        ' "Verificação" call shows one step's worth before anything runs.
        dPercent = 100 / 6
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Solicitação Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '-----------
        If Not fSeJaExisteTabela("CST_PESSOA_CPM") Then

            ' Besides CodPessoa, which is the key, the five columns here are passed False to
            ' fTpDado, matching the "permite nulo" comments.
            sProcesso = "Criando CST_PESSOA_CPM"
            sSql = "CREATE " & mTableComplemento & " TABLE CST_PESSOA_CPM ("
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0) ' não permite nulo
            sSql = sSql & "LocalTrab " & fTpDado(10, 10, False, 0) ' permite nulo
            sSql = sSql & "Depto " & fTpDado(10, 10, False, 0) ' permite nulo
            sSql = sSql & "ClassifDepto01 " & fTpDado(10, 10, False, 0) ' permite nulo
            sSql = sSql & "ClassifDepto02 " & fTpDado(10, 10, False, 0) ' permite nulo
            sSql = sSql & "ClassifCargo " & fTpDado(10, 10, False, 0) ' permite nulo

            sSql = sSql & "Constraint PK_PESCPM "
            ' The trailing space after the key is harmless. With mClasseBD = 1 it only doubles the
            ' space before USING, and otherwise it comes before ")".
            sSql = sSql & "Primary Key(CodPessoa) "

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' The pushed numbers rise with the order of the tables: 1 here, then 2 to 6. Each
            ' returns to the label just before the next table's check.
            lSeq.Push(1)
            GoTo TrataSql

        End If

1:
        '------------
        If Not fSeJaExisteTabela("CPMDEPTO") Then

            ' CPMDEPTO has a third column, Responsavel, that the four tables built after it do not
            ' have.
            sProcesso = "Criando CPMDEPTO"
            sSql = "CREATE " & mTableComplemento & " TABLE CPMDEPTO ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0) ' permite nulo
            sSql = sSql & "Responsavel " & fTpDado(10, 10, False, 0) ' permite nulo
            sSql = sSql & "Constraint PK_CPMDEPTO "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' After this statement runs, TrataSql pops 2 and continues at label 2, the check for
            ' CPMLTRAB.
            lSeq.Push(2)
            GoTo TrataSql

        End If

2:
        '------------
        If Not fSeJaExisteTabela("CPMLTRAB") Then

            sProcesso = "Criando CPMLTRAB"
            sSql = "CREATE " & mTableComplemento & " TABLE CPMLTRAB ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0) ' permite nulo
            sSql = sSql & "Constraint PK_CPMLTRAB "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Returning to label 3 continues with CPMCLDP1. Skipping this table by the existence
            ' check lands on the same label.
            lSeq.Push(3)
            GoTo TrataSql

        End If

3:
        '-----------
        If Not fSeJaExisteTabela("CPMCLDP1") Then

            sProcesso = "Criando CPMCLDP1"
            sSql = "CREATE " & mTableComplemento & " TABLE CPMCLDP1 ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0) ' permite nulo
            sSql = sSql & "Constraint PK_CPMCLDP1 "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Label 4 leads to CPMCLDP2; the order of statements is fixed by these labels alone.
            lSeq.Push(4)
            GoTo TrataSql

        End If

4:
        '-----------
        If Not fSeJaExisteTabela("CPMCLDP2") Then

            sProcesso = "Criando CPMCLDP2"
            sSql = "CREATE " & mTableComplemento & " TABLE CPMCLDP2 ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0) ' permite nulo
            sSql = sSql & "Constraint PK_CPMCLDP2 "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Label 5 leads to the last table, CPMCLCRG.
            lSeq.Push(5)
            GoTo TrataSql

        End If

5:
        '-----------
        If Not fSeJaExisteTabela("CPMCLCRG") Then

            sProcesso = "Criando CPMCLCRG"
            sSql = "CREATE " & mTableComplemento & " TABLE CPMCLCRG ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0) ' não permite nulo
            sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0) ' permite nulo
            sSql = sSql & "Constraint PK_CPMCLCRG "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Label 6 ends the chain and goes on to the final progress call and the "" result.
            lSeq.Push(6)
            GoTo TrataSql

        End If


6:
        ' Sends 100 no matter how many statements ran. With all six executed, the values sent
        ' above already reach 100.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack543 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

ErrorHandler:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' After Yes, a failed table still counts toward progress and pops its label, so the
            ' remaining tables are still checked and created.
            Resume Next
        End If

        fSvcPack543 = sMsg
        Resume Finaliza

TrataSql:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            iInstr = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iInstr Then
                iInstrAux = InStr(sSql, "(")
                iInstr = iInstr + Len("CREATE " & mTableComplemento & " TABLE")
                sNomeObjeto = Trim(Mid$(sSql, iInstr, iInstrAux - iInstr))
                Call sSetPermiteStrNula(sNomeObjeto)
            End If
        End If

        iContador = iContador + 1

        ' For example, with only the CPMLTRAB and CPMCLCRG statements run, the bar shows 16.67 and
        ' then 33.33, before the final jump to 100.
        iInstr = oProg.CR_SetProgresso(sProcesso, iContador * dPercent)
        VB6Methods.DoEvents6()

        ' Every number pushed in this function, 1 to 6, has a matching Case below.
        If lSeq.Count = 0 Then Err.Raise(3)
        Select Case lSeq.Pop
            Case 1
                GoTo 1
            Case 2
                GoTo 2
            Case 3
                GoTo 3
            Case 4
                GoTo 4
            Case 5
                GoTo 5
            Case 6
                GoTo 6
        End Select
        Return fSvcPack543

    End Function

End Module
