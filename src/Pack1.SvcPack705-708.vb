' Applies schema changes for versions 7.0.5 through 7.0.8, one function per version. Each function
' returns an empty string when it completes and a message when it stops early or fails. It
' prepares the oProg progress display and asks for tablespaces through SPTablespace when mClasseBD
' is 1 and either tablespace name is empty. It then walks a chain of checks where each pending
' change yields one DROP, CREATE or ALTER. A step builds lsSql, pushes a resume code onto
' ListaProcesso and jumps to PROX_OBJETIVO, which runs the statement, advances progress and pops
' the code to return after that step.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Imports CRLib80

Partial Module Pack1
    Public Function fSvcPack705() As String
        Dim lsSql As String
        ' Holds the resume code of the step whose statement is about to run. Each step pushes one
        ' code before jumping to PROX_OBJETIVO, and PROX_OBJETIVO pops it to choose the label to
        ' continue from, so the stack holds at most one entry at a time.
        Dim ListaProcesso As Stack(Of Integer)
        On Error GoTo TrataErro

        lsSql = ""

        ListaProcesso = New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 705"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim lnPosicao As Short
        Dim lsProcesso As String = ""
        Dim lsMsg As String = ""
        Dim lnPosParentese As Short
        Dim laProcesso As Double
        Dim lnCont As Short
        Dim lsInc As String = ""
        Dim lsTmp As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim lsAlt As String = ""

        ' Each executed statement adds 25, and the "Verificação" call below already shows 25
        ' before anything runs. On a database with neither table only the two CREATEs execute, so
        ' the bar reaches 50 before SEM_ATUALIZACAO sets it to 100.
        laProcesso = 100 / 4
        lnCont = 0

        oProg.CR_SetProgresso("Verificação", laProcesso * 1)
        DoEvents6()

        ' Tablespace names are needed only when mClasseBD is 1. SPTablespace is shown modally and
        ' gfTSStatus tells whether names were supplied; if not, the function returns a message
        ' without touching the schema.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack705 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills lsInc, lsAP and lsFP, which every ALTER wraps around its column list.
        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        ''Procedimentos da Versão 7.0.5

        If fSeJaExisteTabela("CONTABIL_TRAB_DETALHE") Then
            lsProcesso = "Dropando CONTABIL_TRAB_DETALHE"
            lsSql = "DROP TABLE CONTABIL_TRAB_DETALHE"
            ListaProcesso.Push(1)
            GoTo PROX_OBJETIVO
        End If
DW01_7_0_5:
        ' Reached directly when the table was absent, or through resume code 1 after the DROP
        ' above. A successfully dropped table no longer exists, so an existing
        ' CONTABIL_TRAB_DETALHE ends up dropped and recreated with this definition, losing its
        ' rows.
        If Not fSeJaExisteTabela("CONTABIL_TRAB_DETALHE") Then
            lsProcesso = "Criando CONTABIL_TRAB_DETALHE"
            lsSql = "CREATE " + mTableComplemento + " TABLE CONTABIL_TRAB_DETALHE "
            lsSql = lsSql + "("
            ' Nothing is inserted between column definitions, so each fTpDado result has to supply
            ' the separator before the next column or the CONSTRAINT clause. In all three CREATEs
            ' in this file the third argument is True exactly for the primary key columns; keep
            ' that pairing when changing a key.
            lsSql = lsSql + "CodEmpresa " + fTpDado(10, 3, True, 0)
            lsSql = lsSql + "NroFilial " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodCentroCusto " + fTpDado(10, 17, True, 0)
            lsSql = lsSql + "CodLotacao " + fTpDado(10, 17, True, 0)
            lsSql = lsSql + "CodPessoa " + fTpDado(4, 0, True, 0)
            lsSql = lsSql + "CodGrupo " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodSubGrupo " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodContaEstrutMestra " + fTpDado(10, 17, True, 0)
            lsSql = lsSql + "CodContabilExportado " + fTpDado(10, 17, True, 0)
            lsSql = lsSql + "TipoFolha " + fTpDado(10, 4, True, 0)
            lsSql = lsSql + "TipoFolhaSecund " + fTpDado(10, 4, True, 0)
            lsSql = lsSql + "DataCompet " + fTpDado(4, 0, True, 0)
            lsSql = lsSql + "DtInicVigencia " + fTpDado(8, 0, True, 0)
            lsSql = lsSql + "DtFimVigencia " + fTpDado(8, 0, False, 0)
            lsSql = lsSql + "CaracFolha " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodigoRubrica " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "ValorReferencia " + fTpDado(7, 0, False, 0)
            lsSql = lsSql + "ValorMonetario " + fTpDado(7, 0, False, 0)
            lsSql = lsSql + "CodMaoObra " + fTpDado(10, 2, False, 0)
            lsSql = lsSql + "CONSTRAINT PK_CNT_CBL_DET "
            lsSql = lsSql + "PRIMARY KEY(CodEmpresa, NroFilial, CodCentroCusto, CodLotacao, CodPessoa, CodGrupo, CodSubGrupo, CodContaEstrutMestra, CodContabilExportado, TipoFolha, TipoFolhaSecund, DataCompet, DtInicVigencia, CaracFolha, CodigoRubrica)"
            ' With mClasseBD 1 the key's index goes to gsTSINDEX and the table to gsTSDADOS. The
            ' column list is closed after the index clause, giving ...PRIMARY KEY(...) USING INDEX
            ' TABLESPACE <index>) TABLESPACE <data>; otherwise a bare ")" closes it.
            If mClasseBD = 1 Then
                lsSql = lsSql + " USING INDEX TABLESPACE " + gsTSINDEX
                lsSql = lsSql + ") TABLESPACE " + gsTSDADOS
            Else
                lsSql = lsSql + ")"
            End If
            ListaProcesso.Push(2)
            GoTo PROX_OBJETIVO
        End If
NOVA_TABELA_CONTABIL_TRAB_DETALHE_7_0_5:
        If fSeJaExisteTabela("CST_CONTABIL_TRAB_DETALHE") Then
            lsProcesso = "Dropando CST_CONTABIL_TRAB_DETALHE"
            lsSql = "DROP TABLE CST_CONTABIL_TRAB_DETALHE"
            ListaProcesso.Push(3)
            GoTo PROX_OBJETIVO
        End If
DW02_7_0_5:
        ' After a successful drop the table is missing and is created under code 4. The Else
        ' branch runs only if CST_CONTABIL_TRAB_DETALHE still exists here, for example when its
        ' DROP failed and the user chose to continue.
        If Not fSeJaExisteTabela("CST_CONTABIL_TRAB_DETALHE") Then
            lsProcesso = "Criando CST_CONTABIL_TRAB_DETALHE"
            lsSql = "CREATE " + mTableComplemento + " TABLE CST_CONTABIL_TRAB_DETALHE "
            lsSql = lsSql + "("
            lsSql = lsSql + "CodEmpresa " + fTpDado(10, 3, True, 0)
            lsSql = lsSql + "NroFilial " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodCentroCusto " + fTpDado(10, 17, False, 0)
            lsSql = lsSql + "CodLotacao " + fTpDado(10, 17, False, 0)
            lsSql = lsSql + "CodPessoa " + fTpDado(4, 0, True, 0)
            lsSql = lsSql + "CodGrupo " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodSubGrupo " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodContaEstrutMestra " + fTpDado(10, 17, False, 0)
            lsSql = lsSql + "CodContabilExportado " + fTpDado(10, 17, False, 0)
            lsSql = lsSql + "TipoFolha " + fTpDado(10, 4, False, 0)
            lsSql = lsSql + "TipoFolhaSecund " + fTpDado(10, 4, False, 0)
            lsSql = lsSql + "DataCompet " + fTpDado(4, 0, True, 0)
            lsSql = lsSql + "DtInicVigencia " + fTpDado(8, 0, True, 0)
            lsSql = lsSql + "DtFimVigencia " + fTpDado(8, 0, False, 0)
            lsSql = lsSql + "CaracFolha " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "CodigoRubrica " + fTpDado(3, 0, True, 0)
            lsSql = lsSql + "ValorReferencia " + fTpDado(7, 0, False, 0)
            lsSql = lsSql + "ValorMonetario " + fTpDado(7, 0, False, 0)
            lsSql = lsSql + "CodMaoObra " + fTpDado(10, 2, False, 0)
            lsSql = lsSql + "ChaveComposta " + fTpDado(10, 100, True, 0)
            ' Unlike CONTABIL_TRAB_DETALHE, this key leaves out CodCentroCusto, CodLotacao,
            ' CodContaEstrutMestra, CodContabilExportado, TipoFolha and TipoFolhaSecund, which get
            ' False as third argument here, and adds ChaveComposta instead.
            lsSql = lsSql + "CONSTRAINT PK_CNTCBLDETCST "
            lsSql = lsSql + "PRIMARY KEY(CodEmpresa, NroFilial, CodPessoa, CodGrupo, CodSubGrupo, DataCompet, DtInicVigencia, CaracFolha, CodigoRubrica,ChaveComposta)"
            If mClasseBD = 1 Then
                lsSql = lsSql + " USING INDEX TABLESPACE " + gsTSINDEX
                lsSql = lsSql + ") TABLESPACE " + gsTSDADOS
            Else
                lsSql = lsSql + ")"
            End If
            ListaProcesso.Push(4)
        Else
            GoTo SEM_ATUALIZACAO
        End If
        GoTo PROX_OBJETIVO
SEM_ATUALIZACAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack705 = ""
SAI_FUNC:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        ' Combines the error number and description, the current step's lsProcesso and the exact
        ' SQL. The same text becomes the return value if the user declines to continue.
        lsMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        ' Yes resumes at the statement after the one that failed. A failed Execute is then treated
        ' as done: progress advances and the popped code moves on to the next step.
        If MsgBox6(lsMsg + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack705 = lsMsg

        ' Resume SAI_FUNC clears the error state and ends through CR_Termina, returning lsMsg. A
        ' non-empty result from these functions therefore means the update stopped.
        Resume SAI_FUNC
PROX_OBJETIVO:
        ' The statement goes to AtualizaPostgres and then runs on mHdlADO. lsProcesso and lsSql
        ' still describe this step, which is what TrataErro reports if either call fails.
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        ' Only for mClasseBD = 0, and only for CREATE statements. ALTERs skip this. The trimmed
        ' text from the end of the CREATE prefix up to the first "(" is passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            lnPosicao = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lnPosicao <> 0 Then
                lnPosParentese = InStr(lsSql, "(")
                lsTmp = Trim(Mid(lsSql, lnPosicao + Len("CREATE " + mTableComplemento + " TABLE"), lnPosParentese - lnPosicao - Len("CREATE " + mTableComplemento + " TABLE")))

                sSetPermiteStrNula(lsTmp)
            End If
        End If
        lnCont = lnCont + 1
        ' Progress advances by laProcesso (100 / 4) per statement, so four executed statements give
        ' 100. lnPosicao is reused here only to receive the return value.
        lnPosicao = oProg.CR_SetProgresso(lsProcesso, lnCont * laProcesso)

        DoEvents6()
        ' An empty stack means control reached PROX_OBJETIVO without a step pushing a code; it is
        ' reported as error 3 through TrataErro.
        If ListaProcesso.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each code jumps to the label right after the step that pushed it: 1 to the
        ' CONTABIL_TRAB_DETALHE create, 2 to the CST drop check, 3 to the CST create and 4 to the
        ' finish. A new step needs its own code, a label after it and a Case here, plus a matching
        ' divisor for laProcesso.
        Select Case ListaProcesso.Pop()
            Case 1
                GoTo DW01_7_0_5
            Case 2
                GoTo NOVA_TABELA_CONTABIL_TRAB_DETALHE_7_0_5
            Case 3
                GoTo DW02_7_0_5
            Case 4
                GoTo SEM_ATUALIZACAO

        End Select


        Exit Function
    End Function
    Public Function fSvcPack706() As String
        Dim lsSql As String
        Dim ListaProcesso As Stack(Of Integer)
        On Error GoTo TrataErro

        lsSql = ""

        ListaProcesso = New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 706"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim lnPosicao As Short
        Dim lsProcesso As String = ""
        Dim lsMsg As String = ""
        Dim lnPosParentese As Short
        Dim laProcesso As Double
        Dim lnCont As Short
        Dim lsInc As String = ""
        Dim lsTmp As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim lsAlt As String = ""

        ' There are two possible ALTERs, worth 50 each, and the "Verificação" call already shows
        ' 50. SEM_ATUALIZACAO here makes no final call at 100, so when only one column is added
        ' the bar ends at 50.
        laProcesso = 100 / 2
        lnCont = 0

        oProg.CR_SetProgresso("Verificação", laProcesso * 1)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack706 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        ''Procedimentos da Versão 7.0.6
        If Not fSeJaExisteColuna("LOTACAO", "lotCodlotacaoMega") Then
            lsProcesso = "Alterando LOTACAO"
            lsSql = "ALTER TABLE LOTACAO" + lsInc + lsAP
            lsSql = lsSql + "lotCodlotacaoMega " + fTpDado(10, 17, False, 2)
            lsSql = lsSql + lsFP
            ListaProcesso.Push(1)
            GoTo PROX_OBJETIVO
        End If
DW01_7_0_6:
        ' Checked whether or not the LOTACAO step ran, since that step resumes here through code
        ' 1. When ccuCodCentroCustoMega already exists, nothing more runs.
        If Not fSeJaExisteColuna("CENTRO_CUSTO", "ccuCodCentroCustoMega") Then
            lsProcesso = "Alterando CENTRO_CUSTO"
            lsSql = "ALTER TABLE CENTRO_CUSTO" + lsInc + lsAP
            lsSql = lsSql + "ccuCodCentroCustoMega " + fTpDado(10, 17, False, 2)
            lsSql = lsSql + lsFP
            ListaProcesso.Push(2)
        Else
            GoTo SEM_ATUALIZACAO
        End If
        GoTo PROX_OBJETIVO
SEM_ATUALIZACAO:
        fSvcPack706 = ""
SAI_FUNC:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        lsMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        If MsgBox6(lsMsg + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack706 = lsMsg

        Resume SAI_FUNC
PROX_OBJETIVO:
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' Both statements in this function are ALTERs, so InStr finds no CREATE prefix and
            ' sSetPermiteStrNula is not called.
            lnPosicao = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lnPosicao <> 0 Then
                lnPosParentese = InStr(lsSql, "(")
                lsTmp = Trim(Mid(lsSql, lnPosicao + Len("CREATE " + mTableComplemento + " TABLE"), lnPosParentese - lnPosicao - Len("CREATE " + mTableComplemento + " TABLE")))

                sSetPermiteStrNula(lsTmp)
            End If
        End If
        lnCont = lnCont + 1
        lnPosicao = oProg.CR_SetProgresso(lsProcesso, lnCont * laProcesso)

        DoEvents6()
        If ListaProcesso.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case ListaProcesso.Pop()
            Case 1
                GoTo DW01_7_0_6
            Case 2
                GoTo SEM_ATUALIZACAO

        End Select

        Exit Function
    End Function
    Public Function fSvcPack707() As String
        Dim lsSql As String
        Dim ListaProcesso As Stack(Of Integer)
        On Error GoTo TrataErro

        lsSql = ""

        ListaProcesso = New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 707"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim lnPosicao As Short
        Dim lsProcesso As String = ""
        Dim lsMsg As String = ""
        Dim lnPosParentese As Short
        Dim laProcesso As Double
        Dim lnCont As Short
        Dim lsInc As String = ""
        Dim lsTmp As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim lsAlt As String = ""

        ' A single possible statement is worth 100, so the "Verificação" call already shows the
        ' bar full.
        laProcesso = 100
        lnCont = 0

        oProg.CR_SetProgresso("Verificação", laProcesso * 1)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack707 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        ' Only hdcObservacao1 is tested, yet one ALTER adds both columns. When hdcObservacao1
        ' exists, neither column is added, whatever the state of hdcObservacao2.
        If Not fSeJaExisteColuna("RGL_HISTORICO_DISCIPLINAR", "hdcObservacao1") Then
            lsProcesso = "Alterando RGL_HISTORICO_DISCIPLINAR"
            lsSql = "ALTER TABLE RGL_HISTORICO_DISCIPLINAR" + lsInc + lsAP
            lsSql = lsSql + "hdcObservacao1 " + fTpDado(10, 250, False, 3)
            lsSql = lsSql + "hdcObservacao2 " + fTpDado(10, 250, False, 4)
            lsSql = lsSql + lsFP
            ListaProcesso.Push(1)
            GoTo PROX_OBJETIVO
        End If
' Reached directly when hdcObservacao1 already exists, with no statement run.
SEM_ATUALIZACAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack707 = ""
SAI_FUNC:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        lsMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        If MsgBox6(lsMsg + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack707 = lsMsg

        Resume SAI_FUNC
PROX_OBJETIVO:
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            lnPosicao = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lnPosicao <> 0 Then
                lnPosParentese = InStr(lsSql, "(")
                lsTmp = Trim(Mid(lsSql, lnPosicao + Len("CREATE " + mTableComplemento + " TABLE"), lnPosParentese - lnPosicao - Len("CREATE " + mTableComplemento + " TABLE")))

                sSetPermiteStrNula(lsTmp)
            End If
        End If
        lnCont = lnCont + 1
        lnPosicao = oProg.CR_SetProgresso(lsProcesso, lnCont * laProcesso)

        DoEvents6()
        If ListaProcesso.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case ListaProcesso.Pop()
            Case 1
                GoTo SEM_ATUALIZACAO
        End Select
        Exit Function
    End Function
    Public Function fSvcPack708() As String
        Dim lsSql As String
        Dim ListaProcesso As Stack(Of Integer)
        On Error GoTo TrataErro

        lsSql = ""

        ListaProcesso = New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 708"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim lnPosicao As Short
        Dim lsProcesso As String = ""
        Dim lsMsg As String = ""
        Dim lnPosParentese As Short
        Dim laProcesso As Double
        Dim lnCont As Short
        Dim lsInc As String = ""
        Dim lsTmp As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim lsAlt As String = ""

        ' There are three possible statements of 100 / 3 each, so progress steps through about
        ' 33.3, 66.7 and 100 as they run.
        laProcesso = 100 / 3
        lnCont = 0

        oProg.CR_SetProgresso("Verificação", laProcesso * 1)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack708 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        If Not fSeJaExisteTabela("COTAPNP") Then
            lsProcesso = "Criando COTAPNP"
            ' Built only when COTAPNP is missing. The table is never dropped, so an existing one
            ' keeps its definition and rows.
            lsSql = "CREATE " + mTableComplemento + " TABLE COTAPNP ("
            lsSql = lsSql + "cadCodDetAssunto " + fTpDado(10, 10, True, 0)
            lsSql = lsSql + "cadDenominacao " + fTpDado(10, 50, False, 0)
            lsSql = lsSql + "cadReserva " + fTpDado(10, 20, False, 0)
            lsSql = lsSql + "Constraint PK_COTAPNP "
            lsSql = lsSql + "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                lsSql = lsSql + " USING INDEX TABLESPACE " + gsTSINDEX
                lsSql = lsSql + ") TABLESPACE " + gsTSDADOS
            Else
                lsSql = lsSql + ")"
            End If
            ListaProcesso.Push(1)
            GoTo PROX_OBJETIVO
        End If
NOVA_TABELA:
        ' Each PESSOA_FISICA column is checked and added by its own ALTER, so a table that already
        ' has one of them gets only the other. Code 2 resumes at the pfiCotaPNE check.
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiCotaPNP") Then
            lsProcesso = "Alterando PESSOA_FISICA"
            lsSql = "ALTER TABLE PESSOA_FISICA" + lsInc + lsAP
            lsSql = lsSql + "pfiCotaPNP " + fTpDado(3, 0, False, 4)
            lsSql = lsSql + lsFP
            ListaProcesso.Push(2)
            GoTo PROX_OBJETIVO
        End If
DW02_7_0_8:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiCotaPNE") Then
            lsProcesso = "Alterando PESSOA_FISICA"
            lsSql = "ALTER TABLE PESSOA_FISICA" + lsInc + lsAP
            lsSql = lsSql + "pfiCotaPNE " + fTpDado(3, 0, False, 4)
            lsSql = lsSql + lsFP
            ListaProcesso.Push(3)
        Else
            GoTo SEM_ATUALIZACAO
        End If
        GoTo PROX_OBJETIVO
SEM_ATUALIZACAO:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack708 = ""
SAI_FUNC:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        lsMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        If MsgBox6(lsMsg + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack708 = lsMsg

        Resume SAI_FUNC
PROX_OBJETIVO:
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        ' For the COTAPNP statement, let P be the length of "CREATE " + mTableComplemento + "
        ' TABLE", with the prefix at position 1. Mid starts at 1 + P and takes lnPosParentese - 1
        ' - P characters, which is the text " COTAPNP " between TABLE and the first "(". Trim
        ' reduces it to COTAPNP before it goes to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            lnPosicao = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lnPosicao <> 0 Then
                lnPosParentese = InStr(lsSql, "(")
                lsTmp = Trim(Mid(lsSql, lnPosicao + Len("CREATE " + mTableComplemento + " TABLE"), lnPosParentese - lnPosicao - Len("CREATE " + mTableComplemento + " TABLE")))

                sSetPermiteStrNula(lsTmp)
            End If
        End If
        lnCont = lnCont + 1
        lnPosicao = oProg.CR_SetProgresso(lsProcesso, lnCont * laProcesso)

        DoEvents6()
        If ListaProcesso.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 resumes at the first PESSOA_FISICA check, 2 at the second, and 3 finishes.
        Select Case ListaProcesso.Pop()
            Case 1
                GoTo NOVA_TABELA
            Case 2
                GoTo DW02_7_0_8
            Case 3
                GoTo SEM_ATUALIZACAO

        End Select
        Exit Function
    End Function

End Module
