' Two service-pack routines upgrade the database schema in place, each running a fixed list of
' guarded steps that check for a table or column and, when it is missing, build a CREATE or ALTER
' statement. A step leaves by pushing its return number on a local stack and jumping to Finaliza,
' which runs the SQL, advances the progress window, pops the number and jumps back to the matching
' RetornoN label, so Finaliza works like a shared subroutine. Each routine finishes by replacing
' its own DB_VERSAO row and closing the progress window at Termina. Any runtime error goes to
' TrataErro, which asks the user whether to keep going.
Imports VBLibrary

Partial Module Pack2

    Public Function fSvcPack05() As String

        ' Holds the return number of the step waiting on Finaliza; every push is followed at once
        ' by GoTo Finaliza, which pops it, so the stack holds at most one entry at a time.
        Dim loPilha As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim lsSQL As String = ""
        Dim lsMens As String = ""
        Dim lsTable As String = ""
        Dim ldPasso As Double
        Dim liStep As Short
        Dim liPos, liPI As Short
        Dim lsErro As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsAP As String = ""
        Dim lsCmdEnd As String = ""

        ' The window cannot be interrupted by the user, so the pack always runs to the end, to an
        ' error, or to the tablespace abort.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #5"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 19 is the count of Finaliza calls (pushes 1 to 19); adding a step means raising this
        ' divisor and adding a Case below. Each executed step moves the bar by about 5.26, e.g.
        ' after three executions CShort(3 * 5.263) = 16.
        ldPasso = 100 / 19
        liStep = 0
        oProg.CR_SetProgresso("Verificação", CShort(ldPasso * 1))
        ' Lets the progress window repaint before the first database call.
        VB6Methods.DoEvents6()

        ' Both tablespace names are needed for the TABLESPACE clauses built when mClasseBD is 1.
        ' If either is blank, the modal SPTablespace form asks for them, and a false gfTSStatus
        ' aborts before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsMens = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Must run before the first ALTER, since those statements splice lsInc or lsAlt, lsAP
        ' and lsCmdEnd around the column definitions.
        InicializaVariaveis(lsAlt, lsInc, lsAP, lsCmdEnd)

        '============================================================================
        ' Criação de Tabelas
        '============================================================================

        If Not fSeJaExisteTabela("GSE_CARGO") Then
            lsMens = "Criando GSE_CARGO"
            ' Columns are concatenated with nothing between them, so the statement is only valid
            ' if each fTpDado result ends with its own separator before the next column or the
            ' Constraint clause.
            lsSQL = "CREATE " & mTableComplemento & " TABLE GSE_CARGO ("
            lsSQL &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL &= "CodGSE " & fTpDado(10, 20, True, 0)
            lsSQL &= "Denominacao " & fTpDado(10, 70, False, 0)
            lsSQL &= "Constraint PK_GSECARGO "
            lsSQL &= "Primary Key(CodEmpresa, CodGSE)"
            ' When mClasseBD is 1, the ")" closing the column list comes after the index
            ' tablespace clause and before the data tablespace. Otherwise the list is simply
            ' closed.
            If mClasseBD = 1 Then
                lsSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL &= ")"
            End If
            ' If the table already exists, the step is skipped: nothing is pushed, liStep does not
            ' advance, and control falls straight through to Retorno1.
            loPilha.Push(1) : GoTo Finaliza
        End If
Retorno1:
        If Not fSeJaExisteTabela("GSE_CARGO_VINC") Then
            lsMens = "Criando GSE_CARGO_VINC"
            lsSQL = "CREATE " & mTableComplemento & " TABLE GSE_CARGO_VINC ("
            lsSQL &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL &= "CodCargo " & fTpDado(10, 8, True, 0)
            'Não é possível obter um GSE de um cargo ou lotação que já possua vínculo de GSE.
            lsSQL &= "CodGSE " & fTpDado(10, 20, False, 0)
            lsSQL &= "Constraint PK_GSECARGOVINC "
            lsSQL &= "Primary Key(CodEmpresa, CodCargo)"
            If mClasseBD = 1 Then
                lsSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL &= ")"
            End If
            loPilha.Push(2) : GoTo Finaliza
        End If
Retorno2:
        If Not fSeJaExisteTabela("GSE_LOTACAO") Then
            lsMens = "Criando GSE_LOTACAO"
            lsSQL = "CREATE " & mTableComplemento & " TABLE GSE_LOTACAO ("
            lsSQL &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL &= "CodGSE " & fTpDado(10, 20, True, 0)
            lsSQL &= "Denominacao " & fTpDado(10, 70, False, 0)
            lsSQL &= "Constraint PK_GSELOTAC "
            lsSQL &= "Primary Key(CodEmpresa, CodGSE)"
            If mClasseBD = 1 Then
                lsSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL &= ")"
            End If
            loPilha.Push(3) : GoTo Finaliza
        End If
Retorno3:
        If Not fSeJaExisteTabela("GSE_LOTACAO_VINC") Then
            lsMens = "Criando GSE_LOTACAO_VINC"
            lsSQL = "CREATE " & mTableComplemento & " TABLE GSE_LOTACAO_VINC ("
            lsSQL &= "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL &= "CodLotacao " & fTpDado(10, 17, True, 0)
            'Não é possível obter um GSE de um cargo ou lotação que já possua vínculo de GSE.
            lsSQL &= "CodGSE " & fTpDado(10, 20, False, 0)
            lsSQL &= "Constraint PK_GSELOTACVINC "
            lsSQL &= "Primary Key(CodEmpresa, CodLotacao)"
            If mClasseBD = 1 Then
                lsSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL &= ")"
            End If
            loPilha.Push(4) : GoTo Finaliza
        End If
Retorno4:
        ' ALTER statements are spliced from lsInc and lsAP. Every single-column add in both
        ' routines passes 4 as the last fTpDado argument, while CREATE columns pass 0.
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao1") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao1 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(5) : GoTo Finaliza
        End If
Retorno5:
        ' Each observation column is its own step with its own existence check, so a run that
        ' stopped partway adds only the columns still missing.
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao2") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao2 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(6) : GoTo Finaliza
        End If
Retorno6:
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao3") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao3 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(7) : GoTo Finaliza
        End If
Retorno7:
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao4") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao4 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(8) : GoTo Finaliza
        End If
Retorno8:
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao5") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao5 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(9) : GoTo Finaliza
        End If
Retorno9:
        If Not fSeJaExisteColuna("SAU_LOT_EPC", "lcpObservacao6") Then
            lsMens = "Alterando SAU_LOT_EPC"
            lsSQL = "ALTER TABLE SAU_LOT_EPC" & lsInc & lsAP
            lsSQL &= "lcpObservacao6 " & fTpDado(10, 250, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(10) : GoTo Finaliza
        End If
Retorno10:
        If Not fSeJaExisteColuna("SAU_LOCAL_MEDICAMENTO", "slmDenominacao") Then
            lsMens = "Alterando SAU_LOCAL_MEDICAMENTO"
            lsSQL = "ALTER TABLE SAU_LOCAL_MEDICAMENTO" & lsInc & lsAP
            lsSQL &= "slmDenominacao " & fTpDado(10, 70, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(11) : GoTo Finaliza
        End If
Retorno11:
        ' The primary key spans four columns, so the same medicine can appear once per person,
        ' consultation date and hour.
        If Not fSeJaExisteTabela("SAU_CONSULTA_MEDICAMENTO") Then
            lsMens = "Criando SAU_CONSULTA_MEDICAMENTO"
            lsSQL = "CREATE " & mTableComplemento & " TABLE SAU_CONSULTA_MEDICAMENTO ("
            lsSQL &= "scmCodPessoa " & fTpDado(4, 0, True, 0)
            lsSQL &= "scmDataConsulta " & fTpDado(8, 0, True, 0)
            lsSQL &= "scmHoraConsulta " & fTpDado(10, 4, True, 0)
            lsSQL &= "scmCodMedicamento " & fTpDado(4, 0, True, 0)
            lsSQL &= "scmQuantidade " & fTpDado(7, 0, False, 0)
            lsSQL &= "Constraint PK_CONSMEDICAM "
            lsSQL &= "Primary Key(scmCodPessoa,scmDataConsulta,scmHoraConsulta,scmCodMedicamento)"
            If mClasseBD = 1 Then
                lsSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL &= ")"
            End If
            loPilha.Push(12) : GoTo Finaliza
        End If
Retorno12:
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expReTesteCompl") Then
            lsMens = "Alterando EXAME_MEDICO_PESSOA"
            lsSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & lsInc & lsAP
            lsSQL &= "expReTesteCompl " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(13) : GoTo Finaliza
        End If
Retorno13:
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA_ADM", "expReTesteCompl") Then
            lsMens = "Alterando EXAME_MEDICO_PESSOA_ADM"
            lsSQL = "ALTER TABLE EXAME_MEDICO_PESSOA_ADM" & lsInc & lsAP
            lsSQL &= "expReTesteCompl " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(14) : GoTo Finaliza
        End If
Retorno14:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuNroContrato") Then
            lsMens = "Alterando PESSOA_FUNC"
            lsSQL = "ALTER TABLE PESSOA_FUNC" & lsInc & lsAP
            lsSQL &= "pfuNroContrato " & fTpDado(10, 20, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(15) : GoTo Finaliza
        End If
Retorno15:
        ' Unlike the other steps, this runs when the column already exists and uses lsAlt instead
        ' of lsInc, so it executes on every run of the pack.
        If fSeJaExisteColuna("PESSOA_PESS", "pesNomeReduzido") Then
            lsMens = "Alterando PESSOA_PESS"
            lsSQL = "ALTER TABLE PESSOA_PESS" & lsAlt & lsAP
            lsSQL &= "pesNomeReduzido " & fTpDado(10, 70, False, 2)
            lsSQL &= lsCmdEnd
            loPilha.Push(16) : GoTo Finaliza
        End If
Retorno16:
        If Not fSeJaExisteColuna("SAU_CONSULTA", "cslTipoAtendimento") Then
            lsMens = "Alterando SAU_CONSULTA"
            lsSQL = "ALTER TABLE SAU_CONSULTA" & lsInc & lsAP
            lsSQL &= "cslTipoAtendimento " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            lsSQL &= ""
            loPilha.Push(17) : GoTo Finaliza
        End If
Retorno17:
        lsMens = "Alterando DB_VERSAO"
        ' Runs on every execution, unlike the guarded steps; deleting before the insert leaves
        ' exactly one '7700SP5' row even if the pack is rerun.
        lsSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP5'"
        loPilha.Push(18) : GoTo Finaliza
Retorno18:
        lsSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit with
        ' mClasseBD to get the date literal for the connected database class. The INSERT has no
        ' column list, so it depends on DB_VERSAO's column order.
        lsSQL &= "'7700SP5'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), _
                                                        mClasseBD, "") & ")"
        loPilha.Push(19) : GoTo Finaliza

Retorno19:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string signals success; every failure path returns the error text instead.
        fSvcPack05 = ""
' Reached from the success path and from the No answer in TrataErro, so the progress window is
' closed in both cases.
Termina:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message includes the step label and the exact SQL so the user can see which
        ' statement failed.
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsMens & vbNewLine & lsSQL
        ' Yes resumes at the statement after the failing one. For a failed Execute, that means
        ' Finaliza still updates progress and pops the return number, so the next step runs. No
        ' stores the message as the result and exits through Termina.
        If VB6Methods.MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack05 = lsErro
        Resume Termina

Finaliza:
        AtualizaPostgres(lsSQL)

        ' Every statement funnels through this single Execute, with AtualizaPostgres receiving the
        ' same text just before it.
        mHdlADO.Execute(lsSQL)
        ' For mClasseBD 0 only, CREATE statements get their table name cut out between the "CREATE
        ' ... TABLE" prefix and the first "(". For example, if the prefix is 20 characters
        ' starting at 1 and "(" is at 31, Mid reads 10 characters from 21, " GSE_CARGO", and Trim
        ' leaves GSE_CARGO for sSetPermiteStrNula.
        If mClasseBD = 0 Then
            liPos = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos Then
                liPI = InStr(lsSQL, "(")
                lsTable = Trim(Mid(lsSQL, liPos + Len("CREATE " & mTableComplemento & " TABLE"), _
                    liPI - liPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lsTable)
            End If
        End If
        ' Only executed statements advance the bar, so skipped steps leave it short of 100 until
        ' Retorno19 sets it explicitly.
        liStep = liStep + 1
        liPos = oProg.CR_SetProgresso(lsMens, CShort(liStep * ldPasso))
        VB6Methods.DoEvents6()

        ' An empty stack means Finaliza was entered without a return number. Raising error 3, VB's
        ' Return-without-GoSub number, sends control to TrataErro instead of falling off the end.
        If loPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Each number maps to the label right after the step that pushed it; a new step needs a
        ' matching Case here.
        Select Case loPilha.Pop()
            Case 1 : GoTo Retorno1
            Case 2 : GoTo Retorno2
            Case 3 : GoTo Retorno3
            Case 4 : GoTo Retorno4
            Case 5 : GoTo Retorno5
            Case 6 : GoTo Retorno6
            Case 7 : GoTo Retorno7
            Case 8 : GoTo Retorno8
            Case 9 : GoTo Retorno9
            Case 10 : GoTo Retorno10
            Case 11 : GoTo Retorno11
            Case 12 : GoTo Retorno12
            Case 13 : GoTo Retorno13
            Case 14 : GoTo Retorno14
            Case 15 : GoTo Retorno15
            Case 16 : GoTo Retorno16
            Case 17 : GoTo Retorno17
            Case 18 : GoTo Retorno18
            Case 19 : GoTo Retorno19
        End Select

    End Function

    ''' <summary>
    ''' Same stack-and-Finaliza scheme as fSvcPack05, with eight Finaliza calls: six column
    ''' additions and the two DB_VERSAO statements.
    ''' </summary>
    Public Function fSvcPack06() As String

        Dim loPilha As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim lsSQL As String = ""
        Dim lsMens As String = ""
        Dim lsTable As String = ""
        Dim ldPasso As Double
        Dim liStep As Short
        Dim liPos, liPI As Short
        Dim lsErro As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsAP As String = ""
        Dim lsCmdEnd As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #6"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 8 is the count of pushes here, so each executed step moves the bar by 12.5, e.g. after
        ' three, CShort(37.5) rounds to 38.
        ldPasso = 100 / 8
        liStep = 0
        oProg.CR_SetProgresso("Verificação", CShort(ldPasso * 1))
        VB6Methods.DoEvents6()

        ' Same tablespace check as fSvcPack05, even though every step in this routine is an ALTER
        ' or DB_VERSAO statement.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsMens = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsCmdEnd)

        ' Only ccuHabilitado is checked, so both columns are added together in one statement. The
        ' first column passes 3 as the last fTpDado argument and the last passes 4.
        If Not fSeJaExisteColuna("CENTRO_CUSTO", "ccuHabilitado") Then
            lsMens = "Alterando CENTRO_CUSTO"
            lsSQL = "ALTER TABLE CENTRO_CUSTO" & lsInc & lsAP
            lsSQL &= "ccuCodPatrAfetacao " & fTpDado(10, 17, False, 3)
            lsSQL &= "ccuHabilitado " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(1) : GoTo Finaliza
        End If
Retorno1:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodTime") Then
            lsMens = "Alterando PESSOA_FUNC"
            lsSQL = "ALTER TABLE PESSOA_FUNC" & lsInc & lsAP
            lsSQL &= "pfuCodTime " & fTpDado(10, 17, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(2) : GoTo Finaliza
        End If
Retorno2:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuTipoCCorrente") Then
            lsMens = "Alterando PESSOA_FUNC"
            lsSQL = "ALTER TABLE PESSOA_FUNC" & lsInc & lsAP
            lsSQL &= "pfuTipoCCorrente " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(3) : GoTo Finaliza
        End If
Retorno3:
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihCodTime") Then
            lsMens = "Alterando FICHAFINANC_HEADER"
            lsSQL = "ALTER TABLE FICHAFINANC_HEADER" & lsInc & lsAP
            lsSQL &= "fihCodTime " & fTpDado(10, 17, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(4) : GoTo Finaliza
        End If
Retorno4:
        If Not fSeJaExisteColuna("FICHAFINANC_DETALHE", "finProcMovIntFin") Then
            lsMens = "Alterando FICHAFINANC_DETALHE"
            lsSQL = "ALTER TABLE FICHAFINANC_DETALHE" & lsInc & lsAP
            lsSQL &= "finProcMovIntFin " & fTpDado(3, 0, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(5) : GoTo Finaliza
        End If
Retorno5:
        ' Like the other steps, this is skipped when the column already exists, so rerunning the
        ' pack adds nothing twice.
        If Not fSeJaExisteColuna("SIS_USUARIO", "Email") Then
            lsMens = "Alterando SIS_USUARIO"
            lsSQL = "ALTER TABLE SIS_USUARIO" & lsInc & lsAP
            lsSQL &= "Email " & fTpDado(10, 70, False, 4)
            lsSQL &= lsCmdEnd
            loPilha.Push(6) : GoTo Finaliza
        End If
Retorno6:
        lsMens = "Alterando DB_VERSAO"
        ' Unconditional, and paired with the insert at Retorno7 so a rerun leaves a single
        ' '7700SP6' row.
        lsSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP6'"
        loPilha.Push(7) : GoTo Finaliza

Retorno7:
        lsSQL = "INSERT INTO DB_VERSAO VALUES("
        lsSQL &= "'7700SP6'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), _
                                                        mClasseBD, "") & ")"
        loPilha.Push(8) : GoTo Finaliza

Retorno8:
        ' Forces the bar to 100, since guarded steps that were skipped never advanced it.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack06 = ""
Termina:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsMens & vbNewLine & lsSQL
        ' Same continue-or-stop choice as fSvcPack05. Yes resumes after the failing statement; No
        ' returns the error text through Termina.
        If VB6Methods.MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack06 = lsErro
        Resume Termina

Finaliza:
        AtualizaPostgres(lsSQL)

        mHdlADO.Execute(lsSQL)
        If mClasseBD = 0 Then
            liPos = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos Then
                liPI = InStr(lsSQL, "(")
                ' Extracts the created table name for sSetPermiteStrNula, the same way as
                ' fSvcPack05. No step in this routine issues a CREATE, so this branch never finds
                ' a match here.
                lsTable = Trim(Mid(lsSQL, liPos + Len("CREATE " & mTableComplemento & " TABLE"), liPI - liPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lsTable)
            End If
        End If
        liStep = liStep + 1
        liPos = oProg.CR_SetProgresso(lsMens, CShort(liStep * ldPasso))
        VB6Methods.DoEvents6()

        ' Guards against entering Finaliza without a pushed return number; the raised error is
        ' handled by TrataErro.
        If loPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Cases 1 to 8 mirror the eight pushes above.
        Select Case loPilha.Pop()
            Case 1 : GoTo Retorno1
            Case 2 : GoTo Retorno2
            Case 3 : GoTo Retorno3
            Case 4 : GoTo Retorno4
            Case 5 : GoTo Retorno5
            Case 6 : GoTo Retorno6
            Case 7 : GoTo Retorno7
            Case 8 : GoTo Retorno8
        End Select

    End Function

End Module
