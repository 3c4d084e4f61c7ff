' Applies two database schema update packs through the connection in mHdlADO, each as a chain of
' guarded steps. Each schema step first checks the schema with fSeJaExisteTabela or
' fSeJaExisteColuna, so a rerun skips work already done, then builds one statement, pushes its own
' step number on a local stack and jumps to the shared GRAVA block. GRAVA executes the statement,
' advances the progress window in oProg and pops the number to jump to the step that follows.
' fSvcPack24 runs 25 such steps, fills the eSocial dependent types, calls a chain of other packs
' and finally records version '7770SP24' in DB_VERSAO, while fSvcPack732 creates one table when it
' is missing. Both return an empty string on success or an error text, and close the progress
' window on the exits through FIM or SAIDA.
Imports CRLib80.CRRotinas
Imports CRLibFAD80.CRFadRotinas
Imports CRProg80
Imports VBLibrary.VB6Methods
Partial Module Pack2

    ''' <summary>
    ''' Returns "" when every step and every chained pack succeeds, otherwise the first error text
    ''' met. The step order matters: step 23 relies on the drop done in step 22, and the version row
    ''' is written only after all else has passed.
    ''' </summary>
    Public Function fSvcPack24() As String
        Dim lsTabela As String
        Dim lsSQL As String
        Dim lsProcesso As String
        Dim lsProcessoErr As String
        Dim liPos As Short
        Dim liInc As Double
        Dim lsAlt As String = ""
        Dim lsInc As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim liUltimaLeitura As Short
        Const miSvcPack As String = "24"
        ' Works like a GoSub return: a step pushes its number, GRAVA pops it and PROXIMO maps it
        ' to the next label. Each push is followed by exactly one pop, so on the normal path the
        ' stack holds at most one entry.
        Dim PilhaRetorno As New Stack(Of Integer)

        On Error GoTo ERRO

        lsSQL = ""
        lsProcesso = ""

        'Barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #" & miSvcPack
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement adds 10 to the progress bar, and the value is capped at 100. For
        ' example, the fourth statement shows 40, while an eleventh would compute 110 and show
        ' 100.
        liInc = 10
        liUltimaLeitura = 0

        oProg.CR_SetProgresso("Verificação", liInc * 1)
        DoEvents6()


        ' Class 1 statements below append USING INDEX TABLESPACE and TABLESPACE clauses built from
        ' gsTSINDEX and gsTSDADOS. Both must be filled before any step runs, so the dialog is
        ' shown modally when either one is empty.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' If the dialog leaves gfTSStatus False, nothing has been executed yet. The function
            ' returns the message after closing the progress window.
            If gfTSStatus = False Then
                fSvcPack24 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

SVCPACK:
        'Feitas em 1 tabela por vez para verificar onde deu problema
        Call InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)
        ' This check is the other way round: the step runs only when the column already exists, so
        ' it uses lsAlt instead of lsInc. Steps 9, 14, 18, 19 and 25
        ' follow the same pattern.
        If fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacESNrInscricaoRgCat") Then
            lsProcesso = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
            ' Each ALTER is assembled from the table name, then lsAlt or lsInc, then lsAP, then
            ' the column definitions, then lsFP. All four fragments are passed to
            ' InicializaVariaveis before step 1.
            lsSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & lsAlt & lsAP
            lsSQL = lsSQL & "hacESNrInscricaoRgCat " & fTpDado(10, 20, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(1)
            GoTo GRAVA
        End If
PASSO2:
        ' The step runs only when the column is missing, so a database that was already updated
        ' passes through without running the statement.
        If Not (fSeJaExisteColuna("SAU_CONVOCACAO", "scnCodCNES")) Then
            lsProcesso = "Alterando SAU_CONVOCACAO"
            lsSQL = "ALTER TABLE SAU_CONVOCACAO" & lsInc & lsAP
            lsSQL = lsSQL & "scnCodCNES " & fTpDado(10, 10, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(2)
            GoTo GRAVA
        End If
PASSO3:
        If Not (fSeJaExisteColuna("SINDICATO", "sinEstabilDirSindic")) Then
            lsProcesso = "Alterando SINDICATO"
            lsSQL = "ALTER TABLE SINDICATO" & lsInc & lsAP
            lsSQL = lsSQL & "sinEstabilDirSindic " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(3)
            GoTo GRAVA
        End If
PASSO4:
        If Not (fSeJaExisteColuna("RGL_HISTORICO_DISCIPLINAR", "hdcObservacao1")) Then
            lsProcesso = "Alterando RGL_HISTORICO_DISCIPLINAR"
            lsSQL = "ALTER TABLE RGL_HISTORICO_DISCIPLINAR" & lsInc & lsAP
            lsSQL = lsSQL & "hdcObservacao1 " & fTpDado(10, 250, False, 3)
            ' Two columns go into one ALTER between lsAP and lsFP. The first column is typed with
            ' fourth argument 3 and the last with 4, the same as in steps 10, 15 and 24.
            lsSQL = lsSQL & "hdcObservacao2 " & fTpDado(10, 250, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(4)
            GoTo GRAVA
        End If
PASSO5:
        If Not (fSeJaExisteTabela("COTAPNP")) Then
            lsProcesso = "Criando COTAPNP"
            ' The first "(" of a CREATE directly follows the table name. GRAVA depends on this to
            ' read the name back for class 0.
            lsSQL = "CREATE " & mTableComplemento & " TABLE COTAPNP ("
            lsSQL = lsSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            lsSQL = lsSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            lsSQL = lsSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "Constraint PK_COTAPNP "
            lsSQL = lsSQL & "Primary Key(cadCodDetAssunto)"
            ' The tablespace clauses go inside and after the closing parenthesis only for class 1.
            ' Other classes just close the column list.
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            PilhaRetorno.Push(5)
            GoTo GRAVA
        End If
PASSO6:
        If Not (fSeJaExisteColuna("PESSOA_FISICA", "pfiCotaPNP")) Then
            lsProcesso = "Alterando PESSOA_FISICA"
            lsSQL = "ALTER TABLE PESSOA_FISICA" & lsInc & lsAP
            lsSQL = lsSQL & "pfiCotaPNP " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(6)
            GoTo GRAVA
        End If
PASSO7:
        If Not (fSeJaExisteColuna("LOTACAO", "lotCodlotacaoMega")) Then
            lsProcesso = "Alterando LOTACAO"
            lsSQL = "ALTER TABLE LOTACAO" & lsInc & lsAP
            lsSQL = lsSQL & "lotCodlotacaoMega " & fTpDado(10, 17, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(7)
            GoTo GRAVA
        End If
PASSO8:
        If Not (fSeJaExisteColuna("CENTRO_CUSTO", "ccuCodCentroCustoMega")) Then
            lsProcesso = "Alterando CENTRO_CUSTO"
            lsSQL = "ALTER TABLE CENTRO_CUSTO" & lsInc & lsAP
            lsSQL = lsSQL & "ccuCodCentroCustoMega " & fTpDado(10, 17, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(8)
            GoTo GRAVA
        End If
PASSO9:
        If fSeJaExisteColuna("MOVIMENTO", "movReserva") Then
            lsProcesso = "Alterando MOVIMENTO"
            lsSQL = "ALTER TABLE MOVIMENTO" & lsAlt & lsAP
            lsSQL = lsSQL & "movReserva " & fTpDado(10, 100, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(9)
            GoTo GRAVA
        End If
PASSO10:
        If Not (fSeJaExisteColuna("HIST_AFASTAMENTO", "hafCidPendInd")) Then
            lsProcesso = "Alterando HIST_AFASTAMENTO"
            lsSQL = "ALTER TABLE HIST_AFASTAMENTO" & lsInc & lsAP
            lsSQL = lsSQL & "hafCidPendInd " & fTpDado(3, 0, False, 3)
            lsSQL = lsSQL & "hafCidPendData " & fTpDado(8, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(10)
            GoTo GRAVA
        End If
PASSO11:
        If Not (fSeJaExisteColuna("PESSOA_FISICA", "pfiCotaPNE")) Then
            lsProcesso = "Alterando PESSOA_FISICA"
            lsSQL = "ALTER TABLE PESSOA_FISICA" & lsInc & lsAP
            lsSQL = lsSQL & "pfiCotaPNE " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(11)
            GoTo GRAVA
        End If
PASSO12:
        If Not (fSeJaExisteColuna("TIPO_PESSOA", "tppImpCurriculo")) Then
            lsProcesso = "Alterando TIPO_PESSOA"
            lsSQL = "ALTER TABLE TIPO_PESSOA" & lsInc & lsAP
            lsSQL = lsSQL & "tppImpCurriculo " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(12)
            GoTo GRAVA
        End If
PASSO13:
        If Not (fSeJaExisteTabela("NORREGUL")) Then
            lsProcesso = "Criando NORREGUL"
            lsSQL = "CREATE " & mTableComplemento & " TABLE NORREGUL ("
            lsSQL = lsSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            lsSQL = lsSQL & "cadDenominacao " & fTpDado(10, 100, False, 0)
            lsSQL = lsSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            lsSQL = lsSQL & "Constraint PK_NORREGUL "
            lsSQL = lsSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            PilhaRetorno.Push(13)
            GoTo GRAVA
        End If
PASSO14:
        If fSeJaExisteColuna("TREINAM_NR", "tnrDenominacao") Then
            lsProcesso = "Alterando TREINAM_NR"
            lsSQL = "ALTER TABLE TREINAM_NR" & lsAlt & lsAP
            lsSQL = lsSQL & "tnrDenominacao " & fTpDado(10, 100, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(14)
            GoTo GRAVA
        End If
PASSO15:
        If Not (fSeJaExisteColuna("HIST_LOTACAO", "hltEndCobranca")) Then
            lsProcesso = "Alterando HIST_LOTACAO"
            lsSQL = "ALTER TABLE HIST_LOTACAO" & lsInc & lsAP
            lsSQL = lsSQL & "hltEndCobranca " & fTpDado(10, 250, False, 3)
            lsSQL = lsSQL & "hltEndCobranca1 " & fTpDado(10, 250, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(15)
            GoTo GRAVA
        End If
PASSO16:
        If Not (fSeJaExisteColuna("EXAME_MEDICO", "exmHabilitado")) Then
            lsProcesso = "Alterando EXAME_MEDICO"
            lsSQL = "ALTER TABLE EXAME_MEDICO" & lsInc & lsAP
            lsSQL = lsSQL & "exmHabilitado " & fTpDado(3, 0, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(16)
            GoTo GRAVA
        End If
PASSO17:
        If Not (fSeJaExisteColuna("SAU_CAD_RISCO", "srsHabilitado")) Then
            lsProcesso = "Alterando SAU_CAD_RISCO"
            lsSQL = "ALTER TABLE SAU_CAD_RISCO" & lsInc & lsAP
            lsSQL = lsSQL & "srsHabilitado " & fTpDado(3, 0, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(17)
            GoTo GRAVA
        End If
PASSO18:
        If fSeJaExisteColuna("EXAME_MEDICO", "exmDenominacao") Then
            lsProcesso = "Alterando EXAME_MEDICO"
            lsSQL = "ALTER TABLE EXAME_MEDICO" & lsAlt & lsAP
            lsSQL = lsSQL & "exmDenominacao " & fTpDado(10, 100, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(18)
            GoTo GRAVA
        End If
PASSO19:
        If fSeJaExisteColuna("MOVIMENTO", "movIdentProces") Then
            lsProcesso = "Alterando MOVIMENTO"
            lsSQL = "ALTER TABLE MOVIMENTO" & lsAlt & lsAP
            lsSQL = lsSQL & "movIdentProces " & fTpDado(10, 50, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(19)
            GoTo GRAVA
        End If
PASSO20:
        If Not (fSeJaExisteColuna("SAU_CONSULTA", "cslAtestado")) Then
            lsProcesso = "Alterando SAU_CONSULTA"
            lsSQL = "ALTER TABLE SAU_CONSULTA" & lsInc & lsAP
            lsSQL = lsSQL & "cslAtestado " & fTpDado(3, 0, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(20)
            GoTo GRAVA
        End If
PASSO21:
        If Not (fSeJaExisteColuna("HIST_AFASTAMENTO", "hafNroProtocolo")) Then
            lsProcesso = "Alterando HIST_AFASTAMENTO"
            lsSQL = "ALTER TABLE HIST_AFASTAMENTO" & lsInc & lsAP
            lsSQL = lsSQL & "hafNroProtocolo " & fTpDado(10, 50, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(21)
            GoTo GRAVA
        End If
PASSO22:
        ' A PARAMETRO_ESOCIAL_GLOBAL that still has paGloConteudoParam is dropped together with
        ' its rows. Step 23 then finds no table and recreates it with the parGlo columns. A table
        ' without that column is left untouched by both steps.
        If fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL") Then
            If fSeJaExisteColuna("PARAMETRO_ESOCIAL_GLOBAL", "paGloConteudoParam") Then
                lsSQL = "DROP TABLE PARAMETRO_ESOCIAL_GLOBAL"
                PilhaRetorno.Push(22)
                GoTo GRAVA
            End If
        End If
PASSO23:
        ' Runs after step 22, so it creates the table both on databases that never had it and on
        ' those where step 22 just dropped it.
        If Not (fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL")) Then
            lsProcesso = "Criando PARAMETRO_ESOCIAL_GLOBAL"
            lsSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_GLOBAL ("
            lsSQL = lsSQL & "parGloNroSequencial " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "parGloNomeParametro " & fTpDado(10, 70, False, 0)
            lsSQL = lsSQL & "parGloConteudoParam " & fTpDado(10, 250, False, 0)
            lsSQL = lsSQL & "parGloConteudoData " & fTpDado(8, 0, False, 0)
            lsSQL = lsSQL & "parGloConteudoValorInt " & fTpDado(4, 0, False, 0)
            lsSQL = lsSQL & "parGloConteudoValorDbl " & fTpDado(7, 0, False, 0)
            lsSQL = lsSQL & "Constraint PK_PARESGLOBAL "
            lsSQL = lsSQL & "Primary Key(parGloNroSequencial)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            PilhaRetorno.Push(23)
            GoTo GRAVA
        End If
PASSO24:
        If Not (fSeJaExisteColuna("ESTRUT_CAMPO_USUARIO", "ecuObservacao1")) Then
            lsProcesso = "Alterando ESTRUT_CAMPO_USUARIO"
            lsSQL = "ALTER TABLE ESTRUT_CAMPO_USUARIO" & lsInc & lsAP
            lsSQL = lsSQL & "ecuObservacao1 " & fTpDado(10, 250, False, 3)
            lsSQL = lsSQL & "ecuObservacao2 " & fTpDado(10, 250, False, 4)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(24)
            GoTo GRAVA
        End If
PASSO25:
        If fSeJaExisteColuna("MOVIM_LOTE", "mvlDenomLote") Then
            lsProcesso = "Alterando MOVIM_LOTE"
            lsSQL = "ALTER TABLE MOVIM_LOTE" & lsAlt & lsAP
            lsSQL = lsSQL & "mvlDenomLote " & fTpDado(10, 80, False, 2)
            lsSQL = lsSQL & lsFP
            PilhaRetorno.Push(25)
            GoTo GRAVA
        End If
PASSO26:
        lsProcesso = "Atualizando Tipo de Dependente do eSocial"
        ' Shows progress as the count of statements executed so far times 10, capped at 100. It
        ' shows 0 if every guard was skipped.
        liPos = oProg.CR_SetProgresso(lsProcesso, CType(If(liUltimaLeitura * liInc > 100, 100, liUltimaLeitura * liInc), Short))
        ' On failure the text in mMsgErro is returned and no further pack or version row is
        ' applied.
        If Not fAlimentaTipoDependESoclial() Then
            fSvcPack24 = mMsgErro
            GoTo SAIDA
        End If
        ' Each chained pack runs only while all earlier ones returned "". The first non-empty
        ' result stops the chain and becomes this function's result.
        fSvcPack24 = fSvcPack693()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack690()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack716()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack717()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack718()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack722()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack724()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack725()
        If fSvcPack24 = "" Then fSvcPack24 = fSvcPack539()
        ' Any failure in the chain skips the DB_VERSAO update, so the version is not recorded for
        ' a partial run.
        If fSvcPack24 <> "" Then GoTo SAIDA
        lsProcesso = "Alterando DB_VERSAO"
        ' Deleting before the insert at SP24 means a rerun leaves one '7770SP24' row rather than a
        ' duplicate.
        lsSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP24'"
        PilhaRetorno.Push(26)
        GoTo GRAVA
SP24:
        'Faz o insert na tabela DB_VERSAO
        lsSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Stores the version code and today's date. The date is formatted as dd/mm/yyyy and then
        ' passed with mClasseBD to CR_fFormatDataEdit to become the SQL literal.
        lsSQL = lsSQL & "'7770SP24'," & CRRotinas.oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        PilhaRetorno.Push(27)
        GoTo GRAVA

FIM:
        ' Reached only by popping 27 after the version insert, so "" here means the whole pack
        ' succeeded.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack24 = ""
SAIDA:
        oProg.CR_Termina()
        Exit Function

ERRO:
        ' The message carries the error number and description, the current step text and the SQL
        ' being built or run.
        lsProcessoErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lsProcesso & vbCrLf & lsSQL

        ' Yes resumes at the statement after the failing one. If mHdlADO.Execute fails, GRAVA
        ' still counts the step, pops the stack and moves on. No returns the message through
        ' SAIDA, which closes the progress window.
        If MsgBox6(lsProcessoErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack24 = lsProcessoErr
            Resume SAIDA
        End If

GRAVA:
        ' Every statement is first handed to AtualizaPostgres, then run on mHdlADO.
        Call AtualizaPostgres(lsSQL)
        Call mHdlADO.Execute(lsSQL)
        ' Only for class 0, and only after a CREATE. The text from the prefix end up to the first "("
        ' is taken as the table name and passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            liPos = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos <> 0 Then
                Dim liPor1 As Short
                liPor1 = InStr(lsSQL, "(")
                ' For "... TABLE NORREGUL (cadCodDetAssunto ...", Mid starts just after the prefix
                ' and stops before the first "(". That gives " NORREGUL ", which Trim turns into
                ' "NORREGUL".
                lsTabela = Trim(Mid(lsSQL, liPos + Len("CREATE " & mTableComplemento & " TABLE"), liPor1 - liPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsTabela)
            End If
        End If

        liUltimaLeitura = liUltimaLeitura + 1
        ' Uses lsProcesso from the step that just ran, so the window names the table that was
        ' changed.
        liPos = oProg.CR_SetProgresso(lsProcesso, CType(If(liUltimaLeitura * liInc > 100, 100, liUltimaLeitura * liInc), Short))
        DoEvents6()
        GoTo PROXIMO

PROXIMO:
        ' An empty stack means GRAVA was reached without a step number. Err.Raise(3) then hands
        ' control to ERRO.
        If PilhaRetorno.Count = 0 Then
            'Nenhum salto no stack
            Err.Raise(3)
        End If

        ' A popped value n resumes at PASSO n+1, except that 26 leads to the version insert at
        ' SP24 and 27 to FIM.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo PASSO2
            Case 2
                GoTo PASSO3
            Case 3
                GoTo PASSO4
            Case 4
                GoTo PASSO5
            Case 5
                GoTo PASSO6
            Case 6
                GoTo PASSO7
            Case 7
                GoTo PASSO8
            Case 8
                GoTo PASSO9
            Case 9
                GoTo PASSO10
            Case 10
                GoTo PASSO11
            Case 11
                GoTo PASSO12
            Case 12
                GoTo PASSO13
            Case 13
                GoTo PASSO14
            Case 14
                GoTo PASSO15
            Case 15
                GoTo PASSO16
            Case 16
                GoTo PASSO17
            Case 17
                GoTo PASSO18
            Case 18
                GoTo PASSO19
            Case 19
                GoTo PASSO20
            Case 20
                GoTo PASSO21
            Case 21
                GoTo PASSO22
            Case 22
                GoTo PASSO23
            Case 23
                GoTo PASSO24
            Case 24
                GoTo PASSO25
            Case 25
                GoTo PASSO26
            Case 26
                GoTo SP24
            Case 27
                GoTo FIM
        End Select

        Exit Function
    End Function

    ''' <summary>
    ''' Same step-and-return scheme as fSvcPack24, but with one step. It creates WEB_ULTIMO_ACESSO
    ''' when missing, and returns "" or the error text.
    ''' </summary>
    Public Function fSvcPack732() As String
        Dim lsTabela As String
        Dim lsSQL As String
        Dim lsProcesso As String
        Dim lsProcessoErr As String
        Dim liPos As Short
        Dim liInc As Double
        Dim liUltimaLeitura As Short
        Const miSvcPack As String = "732"
        ' Only the value 1 is ever pushed here, so the stack returns to FIM after the single
        ' statement.
        Dim PilhaRetorno As New Stack(Of Integer)
        Dim lsTabWsp As String

        On Error GoTo ERRO

        lsSQL = ""
        lsProcesso = ""

        'Barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização " & miSvcPack
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With one possible statement, a step of 100 brings the bar straight to 100. That is why
        ' the progress call after GRAVA has no cap.
        liInc = 100
        liUltimaLeitura = 0

        oProg.CR_SetProgresso("Verificação", liInc * 1)
        DoEvents6()

        ' Required for the class 1 tablespace clauses in the CREATE below, as in fSvcPack24.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack732 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If


SVCPACK:
        'este deve ser o ultimo registro da sequencia e seguir o padrão abaixo
        lsTabWsp = "WEB_ULTIMO_ACESSO"
        If Not (fSeJaExisteTabela(lsTabWsp)) Then
            lsProcesso = "Criando " & lsTabWsp
            ' Here the name comes from lsTabWsp, which the GRAVA block also uses. No space before
            ' "(" is needed, since the class 0 name extraction trims what lies between the prefix
            ' and "(".
            lsSQL = "CREATE " & mTableComplemento & " TABLE " & lsTabWsp & "("
            lsSQL = lsSQL & "wuaCodPes " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "wuaDtUltAcess " & fTpDado(8, 0, True, 0)
            lsSQL = lsSQL & "wuaHoraUltAcess " & fTpDado(10, 6, True, 0)
            ' The constraint name follows the table name, giving PK_WEB_ULTIMO_ACESSO.
            lsSQL = lsSQL & "Constraint PK_" & lsTabWsp & " "
            lsSQL = lsSQL & "Primary Key(wuaCodPes)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            PilhaRetorno.Push(1)
            GoTo GRAVA
        End If

FIM:
        ' Reached both after the CREATE and by falling through when the table already exists, so
        ' an existing table also yields "".
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack732 = ""
SAIDA:
        oProg.CR_Termina()
        Exit Function

ERRO:
        lsProcessoErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lsProcesso & vbCrLf & lsSQL

        If MsgBox6(lsProcessoErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack732 = lsProcessoErr
            Resume SAIDA
        End If

GRAVA:
        ' AtualizaPostgres gets the plain CREATE, because the description statements are appended
        ' to lsSQL only afterwards.
        Call AtualizaPostgres(lsSQL)
        If mClasseBD = 0 Then

        ElseIf mClasseBD = 2 Then
            ' For class 2, the CREATE is sent in one batch with calls to SQL Server's
            ' sys.sp_addextendedproperty. These attach MS_Description texts to the table and then
            ' to its two date and time columns.
            lsSQL = lsSQL & "; " & _
            "EXEC sys.sp_addextendedproperty " & _
            " @name = N'MS_Description'," & _
            " @value = 'guarda ultimo acesso no portal'," & _
            " @level0type = N'Schema', @level0name = 'dbo'," & _
            " @level1type = N'Table',  @level1name = '" & lsTabWsp & "'," & _
            " @level2type = null," & _
            " @level2name = null "

            ' The level2 arguments point at a single column of the same table, with the schema
            ' fixed as dbo.
            lsSQL = lsSQL & "; " & _
            "EXEC sys.sp_addextendedproperty " & _
            " @name = N'MS_Description'," & _
            " @value = 'data ultimo acesso'," & _
            " @level0type = N'Schema', @level0name = 'dbo'," & _
            " @level1type = N'Table',  @level1name = '" & lsTabWsp & "'," & _
            " @level2type = N'COLUMN', @level2name = 'wuaDtUltAcess'; "

            lsSQL = lsSQL & "; " & _
            "EXEC sys.sp_addextendedproperty " & _
            " @name = N'MS_Description'," & _
            " @value = 'hora ultimo acesso'," & _
            " @level0type = N'Schema', @level0name = 'dbo'," & _
            " @level1type = N'Table',  @level1name = '" & lsTabWsp & "'," & _
            " @level2type = N'COLUMN', @level2name = 'wuaHoraUltAcess' "
        Else
            'outra base...
        End If
        ' Runs the CREATE, plus the description calls for class 2. Class 0 and other classes run
        ' only the CREATE.
        Call mHdlADO.Execute(lsSQL)
        If mClasseBD = 0 Then
            liPos = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos > 0 Then
                Dim liPor1 As Short
                liPor1 = InStr(lsSQL, "(")
                ' Reads back "WEB_ULTIMO_ACESSO" from "... TABLE WEB_ULTIMO_ACESSO(" for class 0
                ' and passes it to sSetPermiteStrNula.
                lsTabela = Trim(Mid(lsSQL, liPos + Len("CREATE " & mTableComplemento & " TABLE"), liPor1 - liPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsTabela)
            End If
        End If

        liUltimaLeitura = liUltimaLeitura + 1
        ' The value is 1 * 100 = 100 after the only statement.
        liPos = oProg.CR_SetProgresso(lsProcesso, liUltimaLeitura * liInc)
        DoEvents6()
        If PilhaRetorno.Count = 0 Then
            'Nenhum salto no stack
            Err.Raise(3)
        End If

        ' Value 1 is the only case, leading to FIM where the result is set to "".
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo FIM
        End Select

        Exit Function
    End Function

End Module
