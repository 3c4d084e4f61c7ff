' Three schema-upgrade routines each bring the database to one update level and return an empty
' string when they reach the end, or an error text when they stop. Each routine walks a fixed list
' of steps in order. A step whose table or column already exists is skipped. Otherwise the step
' builds a statement in sSQL, pushes its number and jumps to the shared ExecutaSQL block, which
' runs the statement, does the Access-only follow-up for new tables, advances the progress window
' and jumps back by the popped number. Any runtime error lands in ErrOccur, which shows the
' statement and lets the user continue or stop.
Imports VBLibrary

Partial Module Pack1

    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Const BDACCESS As Short = 0
    Private Const BDORACLE As Short = 1

    ''' <summary>
    ''' Creates ORGCLASS and CRL_ORGAO_CLASSE when missing, rewrites the ORGCLASS row of
    ''' CARACTERISTICA_HEADER, and adds mobility columns to PESSOA_FISICA in two guarded batches.
    ''' </summary>
    Function fSvcPack644() As String
        Dim sSQL As String, nPosNome As Short, nPosAux As Short
        Dim sNomeTabela As String, cIdent As String
        Dim iTotal As Short, sTexto As String
        Dim sFP As String
        Dim sAP As String
        Dim sInc As String
        Dim sAlt As String
        Dim dPercent As Double

        ' Each step pushes its own number here before jumping to ExecutaSQL, and Continua pops it
        ' to jump back to the matching FimNroPasso label. Every pushed value needs a Case and a
        ' label, or control drops out of the Select with no return value set.
        Dim iPilhaValor As New Stack(Of Integer)

        ' From here on, every runtime error jumps to ErrOccur, including errors raised inside the
        ' existence checks and inside ExecutaSQL.
        On Error GoTo ErrOccur

        sSQL = ""
        cIdent = ""
        sNomeTabela = ""
        sTexto = ""
        sInc = ""
        sAlt = ""
        sAP = ""
        sFP = ""
        ' The window is set up so it cannot be interrupted and is titled with the update number.
        ' Every exit path, including the tablespace refusal, closes it with CR_Termina.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 644"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With six steps dPercent is about 16.67. The start shows 16.67, and the first executed
        ' statement also shows 16.67, because iTotal becomes 1 there.
        dPercent = 100 / 6
        iTotal = 0

        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Verifica tablespaces...
        If mClasseBD = BDORACLE And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Runs for Oracle only. When either tablespace name is blank, the SPTablespace form is
            ' shown to collect them, because each CREATE below writes gsTSINDEX and gsTSDADOS into
            ' its text.
            cIdent = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' If gfTSStatus is False after the form, the window is closed and the refusal text is
            ' returned before any schema change.
            If Not gfTSStatus Then oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        ' This must run before any ALTER, because those statements are built from sInc,
        ' sAP and sFP, which start empty.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' The shown code adds no comma between columns, so each column separator must come from
        ' the fTpDado result. The Constraint clause ends the list.
        If Not fSeJaExisteTabela("ORGCLASS") Then
            cIdent = "Criando ORGCLASS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ORGCLASS ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_ORGCLASS "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            ' For Oracle, the primary-key index goes to gsTSINDEX and the table to gsTSDADOS. The
            ' closing parenthesis comes after USING INDEX so that clause stays part of the
            ' constraint. Every other class only closes the column list.
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            ' Step 1 is pushed only when the CREATE is needed. When the table exists, control
            ' falls straight to FimNroPasso1 and iTotal does not grow.
            iPilhaValor.Push(1)
            GoTo ExecutaSQL
        End If

FimNroPasso1:
        ' Same pattern as step 1, with a two-column key of CodPessoa plus NroSequencial.
        If Not fSeJaExisteTabela("CRL_ORGAO_CLASSE") Then
            cIdent = "Criando CRL_ORGAO_CLASSE"
            sSQL = "CREATE " & mTableComplemento & " TABLE CRL_ORGAO_CLASSE ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodOrgaoClasse " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "NomeConselho " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "NroRegistro " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "DTEmissao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DTValidade " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Transferencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "EstTransfer " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "DTAtualizacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Aprovacao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_CRLORGCLASSE "
            sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial)"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(2)
            GoTo ExecutaSQL
        End If

FimNroPasso2:
        '-Tabela de características
        cIdent = "Atualizando Características..."
        ' Steps 3 and 4 run on every pass. The DELETE removes any earlier ORGCLASS header, so the
        ' INSERT after it cannot add a second one on a rerun.
        sSQL = "DELETE FROM CARACTERISTICA_HEADER " & _
        "WHERE cahCodAssunto='ORGCLASS'"
        iPilhaValor.Push(3)
        GoTo ExecutaSQL
FimNroPasso3:
        ' The INSERT has no column list, so its four values must match the count and order of the
        ' CARACTERISTICA_HEADER columns.
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('ORGCLASS','Órgãos de Classe',1,NULL)"
        iPilhaValor.Push(4)
        GoTo ExecutaSQL
FimNroPasso4:
        ' All five columns go into one ALTER that is guarded only by pfiMobilityJob, so a table
        ' that has that column is treated as having all five. The last column passes 4 instead of
        ' 3 as the fourth fTpDado argument, as the single-column ALTER below does.
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityJob") Then
            cIdent = "Alterando PESSOA_FISICA"
            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiMobilityJob " & fTpDado(10, 100, False, 3)
            sSQL = sSQL & "pfiMobilityPrograma " & fTpDado(10, 100, False, 3)
            sSQL = sSQL & "pfiMobilityHome " & fTpDado(10, 100, False, 3)
            sSQL = sSQL & "pfiMobilityProgr1 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiMobilityProgr2 " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            iPilhaValor.Push(5)
            GoTo ExecutaSQL
        End If

FimNroPasso5:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityEmailHome") Then
            cIdent = "Alterando PESSOA_FISICA"
            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiMobilityEmailHome " & fTpDado(10, 100, False, 4)
            sSQL = sSQL & sFP
            iPilhaValor.Push(6)
            GoTo ExecutaSQL
        End If

FimNroPasso6:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' This is reached only after the last step, so an empty result also follows a run where
        ' the user chose to continue past failed statements.
        fSvcPack644 = ""

FimCarga:
        oProg.CR_Termina()
        Exit Function

ErrOccur:
        ' sSQL and cIdent hold whatever the latest step left there. If the failure comes before a
        ' new statement is built, such as inside an existence check, the message shows the
        ' previous step's text.
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & cIdent & vbNewLine & _
                sSQL
        ' Yes resumes after the failing statement. When Execute fails, the rest of ExecutaSQL still
        ' runs, so the step is counted, its number is popped and the update moves on without it.
        If VB6Methods.MsgBox6(sTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        ' On No, the message becomes the return value and Resume FimCarga closes the window, so a
        ' stopped run returns that text.
        fSvcPack644 = sTexto
        Resume FimCarga

ExecutaSQL:

        ' Each statement, including the DELETE and INSERT, goes to AtualizaPostgres first and then
        ' runs on mHdlADO.
        AtualizaPostgres(sSQL)
        Call mHdlADO.Execute(sSQL)

        ' Access only: after a CREATE, the new table's name is taken back out of sSQL and passed
        ' to sSetPermiteStrNula. ALTER, DELETE and INSERT texts lack the CREATE prefix, so InStr
        ' returns 0 and they skip this.
        If mClasseBD = BDACCESS Then
            nPosNome = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If nPosNome <> 0 Then
                ' The first "(" opens the column list, because these table names contain none. For
                ' example, a prefix 14 characters long found at position 1, with "(" at 25, gives
                ' Mid(sSQL, 15, 10): the name with one space on each side.
                nPosAux = InStr(sSQL, "(")
                ' The name starts right after "CREATE " & mTableComplemento & " TABLE", whose
                ' length is taken with Len, and runs up to the first "("; Trim then cleans it.
                sNomeTabela = Trim(Mid(sSQL, nPosNome + Len("CREATE " & mTableComplemento & " TABLE"), nPosAux - nPosNome - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

Continua:
        ' iTotal counts executed statements, not steps. Skipped steps leave the bar lower until
        ' the final 100 at the end.
        iTotal += 1
        ' The progress value grows by dPercent (100 / 6) per executed step, so the sixth statement
        ' reports 100. nPosNome is reused only to hold the return value.
        nPosNome = oProg.CR_SetProgresso(cIdent, iTotal * dPercent)
        ' Pending window events are processed here so the progress update is drawn between
        ' statements.
        VB6Methods.DoEvents6()

        ' Reaching Continua with nothing pushed means ExecutaSQL was entered without a step.
        ' Raising error 3 sends that case to ErrOccur instead of falling through.
        If iPilhaValor.Count = 0 Then Err.Raise(3)
        ' The stack holds at most one value here, because each step's number is popped before the
        ' next step pushes. This is also true after Resume Next, since ExecutaSQL always reaches
        ' this pop.
        Select Case iPilhaValor.Pop()
            Case 1
                GoTo FimNroPasso1
            Case 2
                GoTo FimNroPasso2
            Case 3
                GoTo FimNroPasso3
            Case 4
                GoTo FimNroPasso4
            Case 5
                GoTo FimNroPasso5
            Case 6
                GoTo FimNroPasso6
        End Select

    End Function

    ''' <summary>
    ''' Adds the pfuCodContratoGPS column to PESSOA_FUNC and creates CONTRATO_GPS when missing,
    ''' using the same step stack, ExecutaSQL block and error prompt as fSvcPack644 with two steps.
    ''' </summary>
    Function fSvcPack649() As String
        Dim sSQL As String, nPosNome As Short, nPosAux As Short
        Dim sNomeTabela As String, cIdent As String
        Dim iTotal As Short, sTexto As String
        Dim sFP As String
        Dim sAP As String
        Dim sInc As String
        Dim sAlt As String
        Dim dPercent As Double

        Dim iPilhaValor As New Stack(Of Integer)

        On Error GoTo ErrOccur

        sSQL = ""
        cIdent = ""
        sNomeTabela = ""
        sTexto = ""
        sInc = ""
        sAlt = ""
        sAP = ""
        sFP = ""
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 649"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two steps give dPercent 50. The start shows 50, the first executed statement shows 50
        ' and the second shows 100. If only one statement runs, the bar stays at 50 until the
        ' final call sets 100.
        dPercent = 100 / 2
        iTotal = 0

        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Verifica tablespaces...
        If mClasseBD = BDORACLE And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            cIdent = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' The column is built with the same first two fTpDado arguments as cttCodContrato in step
        ' 2.
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodContratoGPS") Then
            cIdent = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuCodContratoGPS " & fTpDado(10, 17, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL & ""
            iPilhaValor.Push(1)
            GoTo ExecutaSQL
        End If

FimNroPasso1:
        ' The key pairs cttCodEmpresa with cttCodContrato, so the same contract code may appear
        ' under different companies.
        If Not fSeJaExisteTabela("CONTRATO_GPS") Then
            cIdent = "Criando CONTRATO_GPS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CONTRATO_GPS ("
            sSQL = sSQL & "cttCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "cttCodContrato " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "cttDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "cttHabilitado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "cttCodEmpGPS " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "cttCodGPSVinc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_CONTRGPS "
            sSQL = sSQL & "Primary Key(cttCodEmpresa, cttCodContrato)"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(2)
            GoTo ExecutaSQL
        End If

FimNroPasso2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack649 = ""

FimCarga:
        oProg.CR_Termina()
        Exit Function

ErrOccur:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & cIdent & vbNewLine & _
                sSQL
        ' Yes resumes after the failing statement, just as in fSvcPack644. No falls through to
        ' return the message.
        If VB6Methods.MsgBox6(sTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack649 = sTexto
        Resume FimCarga

ExecutaSQL:

        AtualizaPostgres(sSQL)
        Call mHdlADO.Execute(sSQL)

        If mClasseBD = BDACCESS Then
            nPosNome = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If nPosNome <> 0 Then
                nPosAux = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, nPosNome + Len("CREATE " & mTableComplemento & " TABLE"), nPosAux - nPosNome - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

Continua:
        iTotal += 1
        nPosNome = oProg.CR_SetProgresso(cIdent, iTotal * dPercent)
        VB6Methods.DoEvents6()

        ' Only numbers 1 and 2 are pushed in this routine, and each has a Case below.
        If iPilhaValor.Count = 0 Then Err.Raise(3)
        Select Case iPilhaValor.Pop()
            Case 1
                GoTo FimNroPasso1
            Case 2
                GoTo FimNroPasso2
        End Select

    End Function

    ''' <summary>
    ''' Creates the four CST_*_HORAS tables when missing, one guarded CREATE per step, with the same
    ''' control flow as the other two routines.
    ''' </summary>
    Function fSvcPack650() As String
        Dim sSQL As String, nPosNome As Short, nPosAux As Short
        Dim sNomeTabela As String, cIdent As String
        Dim iTotal As Short, sTexto As String
        Dim sFP As String
        Dim sAP As String
        Dim sInc As String
        Dim sAlt As String
        Dim dPercent As Double

        Dim iPilhaValor As New Stack(Of Integer)

        On Error GoTo ErrOccur

        sSQL = ""
        cIdent = ""
        sNomeTabela = ""
        sTexto = ""
        sInc = ""
        sAlt = ""
        sAP = ""
        sFP = ""
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 650"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Four steps give dPercent 25, so executed CREATEs show 25, 50, 75 and 100, and the
        ' closing call sets 100 again.
        dPercent = 100 / 4
        iTotal = 0

        oProg.CR_SetProgresso("Verificação", dPercent * 1)
        VB6Methods.DoEvents6()

        'Verifica tablespaces...
        If mClasseBD = BDORACLE And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            cIdent = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        If Not fSeJaExisteTabela("CST_IMPORTADOR_HORAS") Then
            cIdent = "Criando CST_IMPORTADOR_HORAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_IMPORTADOR_HORAS ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataOcorrencia " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "CodOcorrencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "ValorOcorrencia " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "DataDigitacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Tratado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_IMHORAS "
            ' The four-column key lets one CodPessoa hold several rows for the same Competencia,
            ' as long as the date or occurrence code differs.
            sSQL = sSQL & "Primary Key(CodPessoa, Competencia, DataOcorrencia, CodOcorrencia)"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(1)
            GoTo ExecutaSQL
        End If

FimNroPasso1:
        If Not fSeJaExisteTabela("CST_PARAMETROS_HORAS") Then
            cIdent = "Criando CST_PARAMETROS_HORAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_PARAMETROS_HORAS ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroSindicato " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeParametro " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "ConteudoParam " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_PAHORAS "
            ' The key combines company, NroSindicato and NroSequencial, so each company and
            ' NroSindicato pair can hold a numbered list of parameters.
            sSQL = sSQL & "Primary Key(CodEmpresa, NroSindicato, NroSequencial)"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(2)
            GoTo ExecutaSQL
        End If

FimNroPasso2:
        If Not fSeJaExisteTabela("CST_INICIO_HORAS") Then
            cIdent = "Criando CST_INICIO_HORAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_INICIO_HORAS ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataApuracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "CodOcorrencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "QuantidadeApurada " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "SaldoAtual " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "MotivoLancamento " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_INIHORA "
            ' Unlike CST_APURA_HORAS, this key has no Competencia, so one row per person, date and
            ' occurrence code is allowed.
            sSQL = sSQL & "Primary Key(CodPessoa, DataApuracao, CodOcorrencia )"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(3)
            GoTo ExecutaSQL
        End If

FimNroPasso3:
        If Not fSeJaExisteTabela("CST_APURA_HORAS") Then
            cIdent = "Criando CST_APURA_HORAS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_APURA_HORAS ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataApuracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "Rubrica " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "QuantidadeApurada " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_APUHORA "
            sSQL = sSQL & "Primary Key(CodPessoa, Competencia, DataApuracao, Rubrica)"
            Select Case mClasseBD
                Case BDORACLE
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                    sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
                Case Else
                    sSQL = sSQL & ")"
            End Select
            iPilhaValor.Push(4)
            GoTo ExecutaSQL
        End If

FimNroPasso4:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack650 = ""

FimCarga:
        oProg.CR_Termina()
        Exit Function

ErrOccur:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & cIdent & vbNewLine & _
                sSQL
        If VB6Methods.MsgBox6(sTexto & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack650 = sTexto
        Resume FimCarga

ExecutaSQL:

        AtualizaPostgres(sSQL)
        Call mHdlADO.Execute(sSQL)

        If mClasseBD = BDACCESS Then
            nPosNome = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If nPosNome <> 0 Then
                nPosAux = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, nPosNome + Len("CREATE " & mTableComplemento & " TABLE"), nPosAux - nPosNome - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

Continua:
        iTotal += 1
        nPosNome = oProg.CR_SetProgresso(cIdent, iTotal * dPercent)
        VB6Methods.DoEvents6()

        ' Steps 1 to 4 are the only numbers pushed here. A new step needs its own push, label and
        ' Case.
        If iPilhaValor.Count = 0 Then Err.Raise(3)
        Select Case iPilhaValor.Pop()
            Case 1
                GoTo FimNroPasso1
            Case 2
                GoTo FimNroPasso2
            Case 3
                GoTo FimNroPasso3
            Case 4
                GoTo FimNroPasso4
        End Select

    End Function

End Module
