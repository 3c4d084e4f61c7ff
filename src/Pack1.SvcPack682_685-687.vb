' Runs four schema updates (682, 685, 686, 687) against the database behind mHdlADO, each adding
' tables or columns only where existence checks find them missing, while driving the oProg
' progress window. Every function takes the same path: set up the window, ask for tablespaces
' through SPTablespace when mClasseBD is 1 and a name is blank, fill the ALTER fragments with
' InicializaVariaveis, then walk numbered steps. A step that needs work builds its statement in
' lCREATE, pushes its resume number on m_proxstep and jumps to a shared block that executes it,
' advances progress and pops the number to jump back. Errors go to TrataErro, which shows the
' failing statement and lets the user continue or stop, returning the message instead of an empty
' string.
Imports VBLibrary.VB6Methods

Partial Module Pack1

        ' Database class (mClasseBD) 1: Oracle.
        Private Enum eClasseBDType
            ''' <summary>
            ''' Equals the literal 1 that the tablespace prompt compares mClasseBD against, so the
            ''' prompt and the TABLESPACE clauses below apply to the same class.
            ''' </summary>
            eSGBD_ORACLE = 1
        End Enum

        ' fTpDado type codes: 3 small integer, 4 long integer, 8 date, 10 VARCHAR(pTam).
        Private Enum enumTipoDado
            ''' <summary>
            ''' TinyInt and SmallInt share code 3, so fTpDado receives the same value for both; the
            ''' CPA columns in fSvcPack687 and tppDVAtivo in fSvcPack686 get the same type.
            ''' </summary>
            tdNumericoTinyInt = 3
            tdNumericoSmallInt = 3
            tdNumericoLongInteger = 4
            tdDatahora = 8
            tdCaracterQtd = 10
        End Enum

        ''' <summary>
        ''' Adds pfuCodPessoaSubstituto to PESSOA_FUNC when fSeJaExisteColuna reports it absent,
        ''' returning an empty string on success or the error text if the user stops after a
        ''' failure.
        ''' </summary>
        Function fSvcPack682() As String
        ' Holds the step number to jump back to after the shared execute block; every GoTo Voltar
        ' is preceded by exactly one Push, so each pop matches one executed statement.
        Dim m_proxstep As New Stack(Of Integer)
        On Error GoTo TrataErro
        Const NUMSTEPS = 1

        Dim lProcesso As String = ""

        Dim lCREATE As String = ""
        Dim lcTabela As String = ""
        Dim lciOffset As Short
        Dim lciFim As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim xStep As Double
        Dim lciCont As Short

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 682"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        xStep = 100 / NUMSTEPS
        lciCont = 0

        ' With NUMSTEPS 1, xStep is 100, so this first report already shows a full bar before any
        ' statement runs.
        oProg.CR_SetProgresso("Verificação", 1 * xStep)
        DoEvents6()
        ' When either tablespace name is blank the modal SPTablespace form is shown; if gfTSStatus
        ' is still False afterwards the function closes the progress window itself and returns
        ' without touching the schema.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack682 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' The fragments are filled by reference; sInc and sAP go between the table name and the
        ' first column, and sFP closes each ALTER.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' When the column already exists the ALTER is skipped, so a rerun goes straight to Prox1
        ' and still returns success.
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodPessoaSubstituto") Then
            lProcesso = "Alterando PESSOA_FUNC"
            lCREATE = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            ' A single-column ALTER passes 4 as the last fTpDado argument, the value fSvcPack686
            ' gives the final column of each ALTER.
            lCREATE = lCREATE & "pfuCodPessoaSubstituto " & fTpDado(enumTipoDado.tdNumericoLongInteger, 0, False, 4)
            lCREATE = lCREATE & sFP
            ' The resume point must be pushed before the jump, because the block at Voltar pops it
            ' to decide where to return.
            m_proxstep.Push(1)
            GoTo Voltar
        End If
Prox1:
 
        ' Reached either directly or through the pop at the end of Voltar; an empty return value
        ' signals success to the caller.
        fSvcPack682 = ""
FimFuncao:

        oProg.CR_Termina()
        Exit Function

TrataErro:
        Dim fMensagem As String
        ' lCREATE still holds the last statement built, so the message shows it even when the
        ' failure came from an existence check rather than from Execute.
        fMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lCREATE

        ' Yes resumes at the statement after the failing one, so a failed Execute still falls
        ' through to the progress update and the pop and the update carries on with the next step;
        ' No stores the message as the result and jumps to FimFuncao to close the window.
        If MsgBox6(fMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack682 = fMensagem
        Resume FimFuncao:

Voltar:
        ' Each statement goes to AtualizaPostgres before mHdlADO executes it.
        AtualizaPostgres(lCREATE)


        mHdlADO.Execute(lCREATE)
        ' Here lCREATE is only ever an ALTER, so this branch finds no table name.
        If mClasseBD = 0 Then
            lciOffset = InStr(lCREATE, "CREATE " & mTableComplemento & " TABLE")
            If lciOffset <> 0 Then
                lciFim = InStr(lCREATE, "(")
                lcTabela = Trim(Mid(lCREATE, lciOffset + Len("CREATE " & mTableComplemento & " TABLE"), lciFim - lciOffset - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lcTabela)
            End If
        End If

        lciCont = lciCont + 1
        ' lciCont counts executed statements, so with xStep 100 the single ALTER reports 100.
        lciOffset = oProg.CR_SetProgresso(lProcesso, lciCont * xStep)

        DoEvents6()

        ' An empty stack means no resume point was pushed; error 3 is raised into TrataErro
        ' instead of falling out of the function.
        If m_proxstep.Count = 0 Then 'Prox
            Err.Raise(3)
        Else
            Select Case m_proxstep.Pop()
                Case 1 : GoTo Prox1
            End Select
        End If

    End Function

    ''' <summary>
    ''' Rebuilds TIPO_CONTRIB and TIPO_SALREAL on every run: each is dropped if present, and the
    ''' following existence check then finds it missing and creates it, so any rows they held are
    ''' lost. If a DROP fails and the user continues, the check still sees the table and its CREATE
    ''' is skipped.
    ''' </summary>
    Function fSvcPack685() As String
        Dim m_proxstep As New Stack(Of Integer)
        On Error GoTo TrataErro
        ' At most four statements (two drops, two creates), so xStep is 25 and a full rebuild
        ' reports 25, 50, 75 and 100.
        Const NUMSTEPS = 4

        Dim lProcesso As String = ""

        Dim lCREATE As String = ""
        Dim lcTabela As String = ""
        Dim lciOffset As Short
        Dim lciFim As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim xStep As Double
        Dim lciCont As Short

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 685"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' xStep is the progress share per executed statement, 100 / NUMSTEPS. NUMSTEPS is the number
        ' of statements this update can run, and lciCont * xStep is the value reported after each one.
        xStep = 100 / NUMSTEPS
        lciCont = 0

        oProg.CR_SetProgresso("Verificação", 1 * xStep)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack685 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If fSeJaExisteTabela("TIPO_CONTRIB") Then   'REMOVER TABELAS QUE JA EXISTIAM
            lProcesso = "Removendo TIPO_CONTRIB"
            lCREATE = "DROP TABLE TIPO_CONTRIB"
            m_proxstep.Push(1)
            GoTo Voltar
        End If
Prox1:
        If Not fSeJaExisteTabela("TIPO_CONTRIB") Then
            lProcesso = "Criando TIPO_CONTRIB"
            lCREATE = "CREATE " & mTableComplemento & " TABLE TIPO_CONTRIB ("
            ' The three key columns pass True to fTpDado, matching the primary key RVINCCTB;
            ' ctbCodRubrica passes False.
            lCREATE = lCREATE & "ctbCodEmpresa " & fTpDado(enumTipoDado.tdCaracterQtd, 3, True, 0)
            lCREATE = lCREATE & "ctbCodPlano " & fTpDado(enumTipoDado.tdCaracterQtd, 4, True, 0)
            lCREATE = lCREATE & "ctbCodContrib " & fTpDado(enumTipoDado.tdCaracterQtd, 2, True, 0)
            lCREATE = lCREATE & "ctbCodRubrica " & fTpDado(enumTipoDado.tdCaracterQtd, 20, False, 0)
            lCREATE = lCREATE & "Constraint RVINCCTB " & _
                        "Primary Key(ctbCodEmpresa, ctbCodPlano, ctbCodContrib)"
            ' For Oracle the closing parenthesis follows USING INDEX TABLESPACE, placing the key
            ' index in gsTSINDEX and the table in gsTSDADOS; both were filled at the prompt or the
            ' function already returned.
            If (mClasseBD = eClasseBDType.eSGBD_ORACLE) Then
                lCREATE = lCREATE & " USING INDEX TABLESPACE " & gsTSINDEX
                lCREATE = lCREATE & ") TABLESPACE " & gsTSDADOS
            Else
                lCREATE = lCREATE & ")"
            End If

            m_proxstep.Push(2)
            GoTo Voltar
        End If
Prox2:
        If fSeJaExisteTabela("TIPO_SALREAL") Then   'REMOVER TABELAS QUE JA EXISTIAM
            lProcesso = "Removendo TIPO_SALREAL"
            lCREATE = "DROP TABLE TIPO_SALREAL"
            m_proxstep.Push(3)
            GoTo Voltar
        End If
Prox3:
        If Not fSeJaExisteTabela("TIPO_SALREAL") Then
            lProcesso = "Criando TIPO_SALREAL"
            lCREATE = "CREATE " & mTableComplemento & " TABLE TIPO_SALREAL ("
            lCREATE = lCREATE & "srlCodEmpresa " & fTpDado(enumTipoDado.tdCaracterQtd, 3, True, 0)
            lCREATE = lCREATE & "srlCodPlano " & fTpDado(enumTipoDado.tdCaracterQtd, 4, True, 0)
            lCREATE = lCREATE & "srlCodRubrica " & fTpDado(enumTipoDado.tdCaracterQtd, 20, False, 0)
            ' This key has two columns, the two that pass True above.
            lCREATE = lCREATE & "Constraint RVINCSRL " & _
                        "Primary Key(srlCodEmpresa, srlCodPlano)"
            If (mClasseBD = eClasseBDType.eSGBD_ORACLE) Then
                lCREATE = lCREATE & " USING INDEX TABLESPACE " & gsTSINDEX
                lCREATE = lCREATE & ") TABLESPACE " & gsTSDADOS
            Else
                lCREATE = lCREATE & ")"
            End If

            ' The last step pushes 4 and falls through into Voltar instead of jumping; when the
            ' table exists it goes straight to Prox4 without executing anything.
            m_proxstep.Push(4)
        Else
            GoTo Prox4
        End If
Voltar:
        ' Voltar only forwards to the shared block at Prox after the error handler, and it must
        ' sit right after the last step to catch that fall-through.
        GoTo Prox

Prox4:
        ' Forces 100 whatever count of statements ran; if only the two creates ran, the last
        ' report before this was 50.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack685 = ""
FimFuncao:

        oProg.CR_Termina()
        Exit Function

TrataErro:
        Dim fMensagem As String
        fMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lCREATE

        If MsgBox6(fMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack685 = fMensagem
        Resume FimFuncao:

Prox:
        AtualizaPostgres(lCREATE)


        mHdlADO.Execute(lCREATE)
        ' Only CREATE TABLE statements match here, because ALTER, DROP, DELETE and INSERT make
        ' InStr return 0. The name is cut from the end of the CREATE prefix up to the first "(".
        If mClasseBD = 0 Then
            lciOffset = InStr(lCREATE, "CREATE " & mTableComplemento & " TABLE")
            If lciOffset <> 0 Then
                lciFim = InStr(lCREATE, "(")
                lcTabela = Trim(Mid(lCREATE, lciOffset + Len("CREATE " & mTableComplemento & " TABLE"), lciFim - lciOffset - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lcTabela)
            End If
        End If

        ' lciCont grows by one per executed statement and never passes NUMSTEPS here, so lciCont *
        ' xStep stays within 100.
        lciCont = lciCont + 1
        lciOffset = oProg.CR_SetProgresso(lProcesso, lciCont * xStep)

        DoEvents6()

        If m_proxstep.Count = 0 Then 'Prox
            Err.Raise(3)
        Else
            ' Step 4 leads to the end label, so the pop after the last CREATE finishes the update.
            Select Case m_proxstep.Pop()
                Case 1 : GoTo Prox1
                Case 2 : GoTo Prox2
                Case 3 : GoTo Prox3
                Case 4 : GoTo Prox4
            End Select
        End If

    End Function

    ''' <summary>
    ''' Creates TPDOCUM, resets its CARACTERISTICA_HEADER row, adds four document columns to three
    ''' history tables and a flag column to TIPO_PESSOA. Table and column steps are skipped when
    ''' their checks find them present, and RGL_HISTORICO_HORARIO is altered only if the table
    ''' itself exists.
    ''' </summary>
    Function fSvcPack686() As String
        Dim m_proxstep As New Stack(Of Integer)
        On Error GoTo TrataErro
        ' At most eight statements, so xStep is 12.5: Verificação shows 12.5 and each executed
        ' statement adds 12.5, reaching 100 only when all eight run.
        Const NUMSTEPS = 8

        Dim lProcesso As String = ""

        Dim lCREATE As String = ""
        Dim lcTabela As String = ""
        Dim lciOffset As Short
        Dim lciFim As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim xStep As Double
        Dim lciCont As Short

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 686"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        xStep = 100 / NUMSTEPS
        lciCont = 0

        oProg.CR_SetProgresso("Verificação", 1 * xStep)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack686 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("TPDOCUM") Then
            lProcesso = "Criando TPDOCUM"
            lCREATE = "CREATE " & mTableComplemento & " TABLE TPDOCUM ("
            ' Only cadCodDetAssunto passes True, the single column of PK_TPDOCUM.
            lCREATE = lCREATE & "cadCodDetAssunto " & fTpDado(enumTipoDado.tdCaracterQtd, 10, True, 0)
            lCREATE = lCREATE & "cadDenominacao " & fTpDado(enumTipoDado.tdCaracterQtd, 70, False, 0)
            lCREATE = lCREATE & "cadReserva " & fTpDado(enumTipoDado.tdCaracterQtd, 20, False, 0)
            lCREATE = lCREATE & "Constraint PK_TPDOCUM " & _
                        "Primary Key(cadCodDetAssunto)"
            If (mClasseBD = eClasseBDType.eSGBD_ORACLE) Then
                lCREATE = lCREATE & " USING INDEX TABLESPACE " & gsTSINDEX
                lCREATE = lCREATE & ") TABLESPACE " & gsTSDADOS
            Else
                lCREATE = lCREATE & ")"
            End If

            m_proxstep.Push(1)
            GoTo Voltar
        End If
' The DELETE before the INSERT keeps a single TPDOCUM header row across reruns. Both statements
' run on every call, whatever the earlier checks found. lProcesso is not changed for the INSERT,
' so both report the same label.
Prox1:
        lProcesso = "Atualizando Características..."
        ' Runs even when TPDOCUM already existed, so it counts toward lciCont on every call.
        lCREATE = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPDOCUM'"
        m_proxstep.Push(2)
        GoTo Voltar
Prox2:
        ' No column list is given, so the four values must match the count and order of the
        ' columns of CARACTERISTICA_HEADER.
        lCREATE = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPDOCUM','Tipos de Documento',1,NULL)"
        m_proxstep.Push(3)
        GoTo Voltar
Prox3:
        ' Only hltNroDocumento is tested; if it exists the other three columns are not checked and
        ' the whole ALTER is skipped.
        If Not fSeJaExisteColuna("HIST_LOTACAO", "hltNroDocumento") Then
            lProcesso = "Alterando HIST_LOTACAO"
            lCREATE = "ALTER TABLE HIST_LOTACAO" & sInc & sAP
            ' Within each ALTER the earlier columns pass 3 and the last passes 4 as the final
            ' fTpDado argument.
            lCREATE = lCREATE & "hltNroDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 40, False, 3)
            lCREATE = lCREATE & "hltTipoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 3, False, 3)
            lCREATE = lCREATE & "hltDataDocumento " & fTpDado(enumTipoDado.tdDatahora, 0, False, 3)
            lCREATE = lCREATE & "hltObservacaoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 250, False, 4)
            lCREATE = lCREATE & sFP
            m_proxstep.Push(4)
            GoTo Voltar
        End If
Prox4:
        ' Same four-column pattern as HIST_LOTACAO, with the hmv prefix, tested only by its first
        ' column.
        If Not fSeJaExisteColuna("HIST_MOVIMENTACAO", "hmvNroDocumento") Then
            lProcesso = "Alterando HIST_MOVIMENTACAO"
            lCREATE = "ALTER TABLE HIST_MOVIMENTACAO" & sInc & sAP
            lCREATE = lCREATE & "hmvNroDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 40, False, 3)
            lCREATE = lCREATE & "hmvTipoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 3, False, 3)
            lCREATE = lCREATE & "hmvDataDocumento " & fTpDado(enumTipoDado.tdDatahora, 0, False, 3)
            lCREATE = lCREATE & "hmvObservacaoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 250, False, 4)
            lCREATE = lCREATE & sFP
            m_proxstep.Push(5)
            GoTo Voltar
        End If
Prox5:
        ' These columns carry no table prefix, the same names used for RGL_HISTORICO_HORARIO
        ' below.
        If Not fSeJaExisteColuna("RGL_HISTORICO_SALARIAL", "NroDocumento") Then
            lProcesso = "Alterando RGL_HISTORICO_SALARIAL"
            lCREATE = "ALTER TABLE RGL_HISTORICO_SALARIAL" & sInc & sAP
            lCREATE = lCREATE & "NroDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 40, False, 3)
            lCREATE = lCREATE & "TipoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 3, False, 3)
            lCREATE = lCREATE & "DataDocumento " & fTpDado(enumTipoDado.tdDatahora, 0, False, 3)
            lCREATE = lCREATE & "ObservacaoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 250, False, 4)
            lCREATE = lCREATE & sFP
            m_proxstep.Push(6)
            GoTo Voltar
        End If
Prox6:
        ' Unlike the other history tables this one is tested for existence first, so a database
        ' without it goes straight to Prox7.
        If fSeJaExisteTabela("RGL_HISTORICO_HORARIO") Then
            If Not fSeJaExisteColuna("RGL_HISTORICO_HORARIO", "NroDocumento") Then
                lProcesso = "Alterando RGL_HISTORICO_HORARIO"
                lCREATE = "ALTER TABLE RGL_HISTORICO_HORARIO" & sInc & sAP
                lCREATE = lCREATE & "NroDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 40, False, 3)
                lCREATE = lCREATE & "TipoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 3, False, 3)
                lCREATE = lCREATE & "DataDocumento " & fTpDado(enumTipoDado.tdDatahora, 0, False, 3)
                lCREATE = lCREATE & "ObservacaoDocumento " & fTpDado(enumTipoDado.tdCaracterQtd, 250, False, 4)
                lCREATE = lCREATE & sFP
                m_proxstep.Push(7)
                GoTo Voltar
            End If
        End If
Prox7:
        If Not fSeJaExisteColuna("TIPO_PESSOA", "tppDVAtivo") Then
            lProcesso = "Alterando TIPO_PESSOA"
            lCREATE = "ALTER TABLE TIPO_PESSOA" & sInc & sAP
            lCREATE = lCREATE & "tppDVAtivo " & fTpDado(enumTipoDado.tdNumericoSmallInt, 0, False, 4)
            lCREATE = lCREATE & sFP
            ' As in fSvcPack685, the last step pushes and falls into Voltar, or jumps to Prox8
            ' when the column exists.
            m_proxstep.Push(8)
        Else
            GoTo Prox8
        End If
Voltar:
        GoTo Prox

Prox8:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack686 = ""
FimFuncao:

        oProg.CR_Termina()
        Exit Function

TrataErro:
        Dim fMensagem As String
        fMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lCREATE

        If MsgBox6(fMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack686 = fMensagem
        Resume FimFuncao:

Prox:
        AtualizaPostgres(lCREATE)


        mHdlADO.Execute(lCREATE)
        If mClasseBD = 0 Then
            ' Worked example for TPDOCUM: the statement begins with the prefix, so lciOffset is 1,
            ' and Mid takes the lciFim - 1 - prefix length characters between the prefix and the
            ' first "(", which are " TPDOCUM "; Trim leaves TPDOCUM.
            lciOffset = InStr(lCREATE, "CREATE " & mTableComplemento & " TABLE")
            If lciOffset <> 0 Then
                lciFim = InStr(lCREATE, "(")
                lcTabela = Trim(Mid(lCREATE, lciOffset + Len("CREATE " & mTableComplemento & " TABLE"), lciFim - lciOffset - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lcTabela)
            End If
        End If

        lciCont = lciCont + 1
        ' Eight executed statements at 12.5 each report 100; fewer leave the bar short until Prox8
        ' forces 100.
        lciOffset = oProg.CR_SetProgresso(lProcesso, lciCont * xStep)

        DoEvents6()

        If m_proxstep.Count = 0 Then 'Prox
            Err.Raise(3)
        Else
            Select Case m_proxstep.Pop()
                Case 1 : GoTo Prox1
                Case 2 : GoTo Prox2
                Case 3 : GoTo Prox3
                Case 4 : GoTo Prox4
                Case 5 : GoTo Prox5
                Case 6 : GoTo Prox6
                Case 7 : GoTo Prox7
                Case 8 : GoTo Prox8
            End Select
        End If

    End Function

    ''' <summary>
    ''' Creates CPA_HORARIO_NUCLEO and CPA_OCORRENCIA_DSR when missing; a table that already exists
    ''' is left as it is, without checking its columns.
    ''' </summary>
    Function fSvcPack687() As String
        Dim m_proxstep As New Stack(Of Integer)
        On Error GoTo TrataErro
        ' At most two statements, so xStep is 50.
        Const NUMSTEPS = 2

        Dim lProcesso As String = ""

        Dim lCREATE As String = ""
        Dim lcTabela As String = ""
        Dim lciOffset As Short
        Dim lciFim As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim xStep As Double
        Dim lciCont As Short

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 687"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        xStep = 100 / NUMSTEPS
        lciCont = 0

        oProg.CR_SetProgresso("Verificação", 1 * xStep)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack687 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("CPA_HORARIO_NUCLEO") Then
            lProcesso = "Criando CPA_HORARIO_NUCLEO"
            lCREATE = "CREATE " & mTableComplemento & " TABLE CPA_HORARIO_NUCLEO ("
            lCREATE = lCREATE & "CodEmpHorario " & fTpDado(enumTipoDado.tdCaracterQtd, 3, True, 0)
            lCREATE = lCREATE & "CodHorario " & fTpDado(enumTipoDado.tdCaracterQtd, 8, True, 0)
            ' All eight time columns use tdNumericoTinyInt, code 3, pass False and give 0 as the
            ' last argument like every CREATE column.
            lCREATE = lCREATE & "EntInicio " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "EntFim " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "IntInicio " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "IntFim " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "IntMin " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "IntMax " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "SaidaInicio " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "SaidaFim " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "Constraint PK_HORAR_NUCLEO " & _
                        "Primary Key(CodEmpHorario,CodHorario)"
            If (mClasseBD = eClasseBDType.eSGBD_ORACLE) Then
                lCREATE = lCREATE & " USING INDEX TABLESPACE " & gsTSINDEX
                lCREATE = lCREATE & ") TABLESPACE " & gsTSDADOS
            Else
                lCREATE = lCREATE & ")"
            End If

            m_proxstep.Push(1)
            GoTo Voltar
        End If
Prox1:
        If Not fSeJaExisteTabela("CPA_OCORRENCIA_DSR") Then
            lProcesso = "Criando CPA_OCORRENCIA_DSR"
            lCREATE = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA_DSR ("
            lCREATE = lCREATE & "Sindicato " & fTpDado(enumTipoDado.tdCaracterQtd, 3, True, 0)
            ' The four key columns, CodigoOcor among them, pass True to match
            ' PK_CPA_OCORRENCIA_DSR; only Quantidade passes False.
            lCREATE = lCREATE & "CodigoOcor " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, True, 0)
            lCREATE = lCREATE & "SindicatoOcor " & fTpDado(enumTipoDado.tdCaracterQtd, 3, True, 0)
            lCREATE = lCREATE & "TpPessoaOcor " & fTpDado(enumTipoDado.tdCaracterQtd, 2, True, 0)
            lCREATE = lCREATE & "Quantidade " & fTpDado(enumTipoDado.tdNumericoTinyInt, 0, False, 0)
            lCREATE = lCREATE & "Constraint PK_CPA_OCORRENCIA_DSR " & _
                        "Primary Key(Sindicato,CodigoOcor,SindicatoOcor,TpPessoaOcor)"
            If (mClasseBD = eClasseBDType.eSGBD_ORACLE) Then
                lCREATE = lCREATE & " USING INDEX TABLESPACE " & gsTSINDEX
                lCREATE = lCREATE & ") TABLESPACE " & gsTSDADOS
            Else
                lCREATE = lCREATE & ")"
            End If

            ' The last CREATE pushes 2 and falls into Voltar; otherwise control skips to Prox2.
            m_proxstep.Push(2)
        Else
            GoTo Prox2
        End If
Voltar:
        GoTo Prox

Prox2:
        ' Reached directly when CPA_OCORRENCIA_DSR exists, so a rerun with both tables present
        ' executes nothing and still reports 100.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack687 = ""
FimFuncao:

        oProg.CR_Termina()
        Exit Function

TrataErro:
        Dim fMensagem As String
        fMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lCREATE

        If MsgBox6(fMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack687 = fMensagem
        Resume FimFuncao:

Prox:
        AtualizaPostgres(lCREATE)


        mHdlADO.Execute(lCREATE)
        If mClasseBD = 0 Then
            ' For mClasseBD 0, each CPA table created here is passed to sSetPermiteStrNula by
            ' name.
            lciOffset = InStr(lCREATE, "CREATE " & mTableComplemento & " TABLE")
            If lciOffset <> 0 Then
                lciFim = InStr(lCREATE, "(")
                lcTabela = Trim(Mid(lCREATE, lciOffset + Len("CREATE " & mTableComplemento & " TABLE"), lciFim - lciOffset - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lcTabela)
            End If
        End If

        lciCont = lciCont + 1
        lciOffset = oProg.CR_SetProgresso(lProcesso, lciCont * xStep)

        DoEvents6()

        If m_proxstep.Count = 0 Then 'Prox
            Err.Raise(3)
        Else
            ' Step 2 ends the update, so both CREATEs have run or been skipped before the version
            ' step.
            Select Case m_proxstep.Pop()
                Case 1 : GoTo Prox1
                Case 2 : GoTo Prox2
            End Select
        End If

    End Function
End Module
