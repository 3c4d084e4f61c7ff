' Two schema updates create missing tables and, for 633, add columns. Each shows progress through
' oProg and, when mClasseBD is 1 and either tablespace global is empty, asks for Oracle
' tablespaces before touching the schema. Each step builds one statement in xSQL, pushes the
' number of the step to resume at on a local stack, and jumps to the shared label 888. That label
' runs the statement, advances the progress bar, pops the number and jumps back. Runtime errors go
' to a prompt that lets the user continue past the failing statement or stop. The function then
' returns the error text; otherwise it returns an empty string.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Creates each of nine AVD_ tables whose key column is not found, then rewrites the
    ''' SIS_CONTROLE_SERVICO row for version '7770' and service 632. Returns an empty string when it
    ''' finishes, the tablespace message if the prompt is refused, or the error text when the user
    ''' declines to continue.
    ''' </summary>
    Public Function fSvcPack632() As String

        ' VB.NET has no GoSub, so this stack serves as the return address for the shared executor
        ' at 888. Every push is consumed by exactly one pop there.
        Dim xPilhaRetorno As New Stack(Of Integer)
        Dim xSQL As String
        ' Holds the result of the first CR_SetProgresso call and decides at TrataControleServico
        ' whether the control row is rewritten.
        Dim xOk As Boolean
        Dim xPos1 As Int16
        Dim xPos2 As Int16
        Dim xTabela As String
        Dim xProcesso As String
        Dim xMSGErro As String
        Dim xInc As String
        Dim xAP As String
        Dim xFP As String
        Dim xAlt As String

        ' Every runtime error lands in Trata_Erro, including the one raised deliberately when the
        ' stack is empty.
        On Error GoTo Trata_Erro
        xSQL = ""
        xTabela = ""
        xProcesso = ""
        xMSGErro = ""
        '
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 632"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        '
        Dim xQtdOperations As Double = 100 / 11 ' progresso
        Dim xOpCount As Short = 0          ' progresso
        '
        xOk = oProg.CR_SetProgresso("Verificação", xQtdOperations * 1)
        ' Lets pending window messages run so the progress window is drawn before the tablespace
        ' form or the DDL.
        VB6Methods.DoEvents6()
        '
        ' solicita tablespaces ORACLE ------------------------------------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            xProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        '
        Call InicializaVariaveis(xAlt, xInc, xAP, xFP)
        '
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_FICHADET", "efdCodFicha") Then
            ' AVD_AVALCLIMA_FICHADET --------------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_FICHADET"
            ' Existence is judged by one key column, so a rerun skips tables already created. The
            ' exact "CREATE " & mTableComplemento & " TABLE" prefix is what 888 searches for to
            ' recover the table name.
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_FICHADET ("
            xSQL = xSQL & "efdCodFicha " & fTpDado(10, 8, True, 0)
            xSQL = xSQL & "efdCodQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
            ' No comma is appended between columns, so the fragment fTpDado returns for the last
            ' column must already separate it from the Constraint clause.
            xSQL = xSQL & "Constraint PK_AVALCLIMFD "
            xSQL = xSQL & "Primary Key(efdCodFicha,efdCodQuestao)"
            ' When mClasseBD is 1, the primary-key index and the table are placed in the
            ' tablespaces gathered above; for other classes only the closing parenthesis is added.
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            ' Code 1 tells 888 to resume at TrataAVD_AVALCLIMA_FICHAHDR; each block pushes the
            ' code of the label that follows it.
            xPilhaRetorno.Push(1)
            GoTo Executa_SQL
        End If


' This label is also reached by plain fall-through when the previous table already exists; no push
' or execution happens then, and xOpCount does not advance.
TrataAVD_AVALCLIMA_FICHAHDR:
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_FICHAHDR", "efhCodFicha") Then
            ' AVD_AVALCLIMA_FICHAHDR ----------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_FICHAHDR"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_FICHAHDR ("
            xSQL = xSQL & "efhCodFicha " & fTpDado(10, 8, True, 0)
            xSQL = xSQL & "efhDenominacao " & fTpDado(10, 70, False, 0)
            xSQL = xSQL & "efhHabilitado " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMFH "
            xSQL = xSQL & "Primary Key(efhCodFicha)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(2)
            GoTo Executa_SQL
        End If


TrataAVD_AVALCLIMA_INDIV:
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_INDIV", "einCodEmpresa") Then
            ' AVD_AVALCLIMA_INDIV --------------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_INDIV"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_INDIV ("
            xSQL = xSQL & "einCodEmpresa " & fTpDado(10, 3, True, 0)
            xSQL = xSQL & "einPesquisa " & fTpDado(10, 50, True, 0)
            xSQL = xSQL & "einCodAvalClima " & fTpDado(10, 10, True, 0)
            xSQL = xSQL & "einCodFicha " & fTpDado(10, 8, True, 0)
            xSQL = xSQL & "einNroFicha " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "einCodQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "einColunaResposta " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "einNroFilial " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "einCodLotacao " & fTpDado(10, 17, False, 0)
            xSQL = xSQL & "einCodCargo " & fTpDado(10, 8, False, 0)
            xSQL = xSQL & "einTipoPessoa " & fTpDado(10, 2, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMINDI "
            ' The six-column key is unique per company, survey, evaluation, form, form number and
            ' question.
            xSQL = xSQL & "Primary Key(einCodEmpresa,einPesquisa,einCodAvalClima,einCodFicha,einNroFicha,einCodQuestao)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(3)
            GoTo Executa_SQL
        End If


TrataAVD_AVALCLIMA_QUESTAO:
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_QUESTAO", "eqsCodQuestao") Then
            ' AVD_AVALCLIMA_QUESTAO ----------------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_QUESTAO"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_QUESTAO ("
            xSQL = xSQL & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "eqsTexto " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
            xSQL = xSQL & "eqsTexto1 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMQST "
            xSQL = xSQL & "Primary Key(eqsCodQuestao)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(4)
            GoTo Executa_SQL
        End If


TrataAVD_AVALCLIMA_TABIMP:
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_TABIMP", "etiNroEstacao") Then
            ' AVD_AVALCLIMA_TABIMP --------------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_TABIMP"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_TABIMP ("
            xSQL = xSQL & "etiNroEstacao " & fTpDado(4, 0, True, 0)
            xSQL = xSQL & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
            xSQL = xSQL & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
            xSQL = xSQL & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etiNroFilial " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etiCodLotacao " & fTpDado(10, 17, True, 0)
            xSQL = xSQL & "etiPesquisa " & fTpDado(10, 50, True, 0)
            xSQL = xSQL & "etiCompetencia " & fTpDado(4, 0, True, 0)
            xSQL = xSQL & "etiTipo " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etiNroQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etiCodQuestao " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etiTituloColuna " & fTpDado(10, 80, False, 0)
            xSQL = xSQL & "etiFreqResposta " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etiPercentual " & fTpDado(7, 0, False, 0)
            xSQL = xSQL & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
            xSQL = xSQL & "etiNroOrdem " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMIMPR "
            ' Ten-column key; every column it names is declared with True as fTpDado's third
            ' argument, like all key columns in this file.
            xSQL = xSQL & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiPesquisa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(5)
            GoTo Executa_SQL
        End If


TrataAVD_AVALCLIMA_TPQUESTAO:
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_TPQUESTAO", "etqTipoQuestao") Then
            ' AVD_AVALCLIMA_TPQUESTAO ---------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_TPQUESTAO"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_TPQUESTAO ("
            xSQL = xSQL & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etqDenominacao " & fTpDado(10, 70, False, 0)
            xSQL = xSQL & "etqTipoResposta " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "etqNroColunas " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMTPQS "
            xSQL = xSQL & "Primary Key(etqTipoQuestao)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(6)
            GoTo Executa_SQL
        End If


TrataAVD_QUESTAOAVAL_GRUPO:
        If Not fSeJaExisteColuna("AVD_QUESTAOAVAL_GRUPO", "egrCodGrupo") Then
            ' AVD_QUESTAOAVAL_GRUPO --------------------------------------------------------
            xProcesso = "Criando AVD_QUESTAOAVAL_GRUPO"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_QUESTAOAVAL_GRUPO ("
            xSQL = xSQL & "egrCodGrupo " & fTpDado(10, 3, True, 0)
            xSQL = xSQL & "egrDenominacao " & fTpDado(10, 70, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMQGR "
            xSQL = xSQL & "Primary Key(egrCodGrupo)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(7)
            GoTo Executa_SQL
        End If


TrataAVD_TPQUESTAOAVAL_TITCOL:
        If Not fSeJaExisteColuna("AVD_TPQUESTAOAVAL_TITCOL", "etcTipoQuestao") Then
            ' AVD_TPQUESTAOAVAL_TITCOL --------------------------------------------------------------------
            xProcesso = "Criando AVD_TPQUESTAOAVAL_TITCOL"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_TPQUESTAOAVAL_TITCOL ("
            xSQL = xSQL & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etcNroOrdem " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & "etcTituloColuna " & fTpDado(10, 80, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMTPQT "
            xSQL = xSQL & "Primary Key(etcTipoQuestao,etcNroOrdem)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(8)
            GoTo Executa_SQL
        End If


TrataAVD_AVALCLIMA_CONTROLE:
        ' This table's columns carry no prefix, so the existence check looks for CodEmpresa.
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_CONTROLE", "CodEmpresa") Then
            ' AVD_AVALCLIMA_CONTROLE ----------------------------------------------------------------------------------------
            xProcesso = "Criando AVD_AVALCLIMA_CONTROLE"
            xSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_CONTROLE ("
            xSQL = xSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            xSQL = xSQL & "CodPesquisa " & fTpDado(10, 10, True, 0)
            xSQL = xSQL & "DenPesquisa " & fTpDado(10, 70, False, 0)
            xSQL = xSQL & "CodFicha " & fTpDado(10, 8, True, 0)
            xSQL = xSQL & "Situacao " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            xSQL = xSQL & "DataRegistro " & fTpDado(8, 0, False, 0)
            xSQL = xSQL & "Constraint PK_AVALCLIMCT "
            xSQL = xSQL & "Primary Key(CodEmpresa,CodPesquisa,CodFicha)"
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(9)
            GoTo Executa_SQL
        End If


TrataControleServico:
        ' The DELETE and INSERT run only when xOk is true; otherwise the function goes straight to
        ' Fim_SQL and returns an empty string without touching SIS_CONTROLE_SERVICO.
        If xOk Then
            ' Removes rows matching Versao '7770' and NroServico 632 before the INSERT below
            ' writes '7770', 632 and today's date.
            xSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 632"
            xPilhaRetorno.Push(10)
            GoTo Executa_SQL
        Else
            GoTo Fim_SQL
        End If

TrataInsereControle:
        ' No column list is given, so the three values bind by the column order of
        ' SIS_CONTROLE_SERVICO.
        xSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        xSQL = xSQL & " VALUES "
        xSQL = xSQL & "("
        xSQL = xSQL & "'7770'"
        xSQL = xSQL & ",632"
        ' Today is formatted as "dd/mm/yyyy" and passed with mClasseBD to CR_fFormatDataEdit. Its
        ' result is spliced into the SQL with no quoting added here.
        xSQL = xSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        xSQL = xSQL & ")"
        ' After pushing 11, execution falls directly into Executa_SQL; the pop of 11 then leads to
        ' Fim_SQL.
        xPilhaRetorno.Push(11)

Executa_SQL:
        ' Indirection to 888, which sits after the error handler so that no normal fall-through
        ' from Fim_SQL or Sair can enter the executor.
        GoTo 888

Fim_SQL:
        fSvcPack632 = ""

Sair:
        ' Shared exit for success, the final-step return and a declined error; the progress window
        ' is closed in every case.
        oProg.CR_Termina()

        Exit Function

Trata_Erro:
        '
        xMSGErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & xProcesso & vbCrLf & xSQL
        ' Yes resumes at the statement after the failing one. If mHdlADO.Execute fails, execution
        ' continues at the mClasseBD = 0 check, so progress and the pop still move on to the next
        ' block.
        If VB6Methods.MsgBox6(xMSGErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        '
        fSvcPack632 = xMSGErro

        ' Resume clears the error state before leaving through Sair with the error text as the
        ' result.
        Resume Sair

888:
        ' Every statement, DDL or DML, passes through AtualizaPostgres immediately before mHdlADO
        ' runs it.
        Call AtualizaPostgres(xSQL)

        mHdlADO.Execute(xSQL)

        ' The table name is recovered only for mClasseBD = 0 and only from CREATE statements; the
        ' DELETE and INSERT yield InStr = 0 and skip this.
        If mClasseBD = 0 Then
            xPos1 = InStr(xSQL, "CREATE " & mTableComplemento & " TABLE")
            If xPos1 Then
                xPos2 = InStr(xSQL, "(")
                ' With the prefix of length L starting at xPos1 = 1, the name starts at 1 + L and
                ' spans xPos2 - 1 - L characters, stopping before the first "(". Trim drops the
                ' surrounding spaces and leaves e.g. AVD_AVALCLIMA_FICHADET.
                xTabela = Trim(Mid(xSQL, xPos1 + Len("CREATE " & mTableComplemento & " TABLE"), xPos2 - xPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(xTabela)
            End If
        End If

        ' Counts only statements actually executed, which is what the progress formula multiplies.
        xOpCount = xOpCount + 1
        ' The progress value grows by xQtdOperations (100 / 11) per executed statement, so it stays
        ' within 100.
        xPos1 = oProg.CR_SetProgresso(xProcesso, xOpCount * xQtdOperations)
        VB6Methods.DoEvents6()

        ' Every jump into 888 is preceded by a push, so an empty stack means an unmatched jump;
        ' the raise sends it to Trata_Erro instead of popping.
        If xPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes 1–8 resume at the next table, 9 at the control-row check, 10 at the INSERT and 11
        ' at Fim_SQL.
        Select Case xPilhaRetorno.Pop()
            Case 1
                GoTo TrataAVD_AVALCLIMA_FICHAHDR
            Case 2
                GoTo TrataAVD_AVALCLIMA_INDIV
            Case 3
                GoTo TrataAVD_AVALCLIMA_QUESTAO
            Case 4
                GoTo TrataAVD_AVALCLIMA_TABIMP
            Case 5
                GoTo TrataAVD_AVALCLIMA_TPQUESTAO
            Case 6
                GoTo TrataAVD_QUESTAOAVAL_GRUPO
            Case 7
                GoTo TrataAVD_TPQUESTAOAVAL_TITCOL
            Case 8
                GoTo TrataAVD_AVALCLIMA_CONTROLE
            Case 9
                GoTo TrataControleServico
            Case 10
                GoTo TrataInsereControle
            Case 11
                GoTo Fim_SQL
        End Select

    End Function

    ''' <summary>
    ''' Creates DIMENSOES when the table is missing and adds six columns to TIPO_PLANO when
    ''' tplDim1Relvnt is missing. It writes no control row and returns an empty string or the error
    ''' text, as 632 does.
    ''' </summary>
    Public Function fSvcPack633() As String
        Dim xPilhaRetorno As New Stack(Of Integer)
        Dim xSQL As String
        Dim xPos1 As Int16
        Dim xPos2 As Int16
        Dim xProcesso As String
        Dim xTabela As String
        Dim xMSGErro As String
        Dim xInc As String
        Dim xAP As String
        Dim xFP As String
        Dim xAlt As String

        On Error GoTo Trata_Erro
        xSQL = ""
        xProcesso = ""
        xTabela = ""
        xMSGErro = ""
        '
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 633"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        '
        Dim xQtdOperations As Double = 100 / 2 ' progresso
        Dim xOpCount As Short = 0          ' progresso
        '
        oProg.CR_SetProgresso("Verificação", xQtdOperations * 1)
        VB6Methods.DoEvents6()
        '
        ' solicita tablespaces ORACLE ------------------------------------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            xProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        '
        Call InicializaVariaveis(xAlt, xInc, xAP, xFP)
        '
        If Not fSeJaExisteTabela("DIMENSOES") Then
            ' DIMENSOES ---------------------------------------------------------------------------
            xProcesso = "Criando DIMENSOES"
            ' Existence here is checked for the table itself through fSeJaExisteTabela rather than
            ' through a key column.
            xSQL = "CREATE " & mTableComplemento & " TABLE DIMENSOES ("
            xSQL = xSQL & " CodDimensao " & fTpDado(3, 0, True, 0)
            xSQL = xSQL & " NomeDimensao " & fTpDado(10, 15, False, 0)
            xSQL = xSQL & " Habilitado " & fTpDado(10, 1, False, 0)
            xSQL = xSQL & " Descrição " & fTpDado(10, 50, False, 0)
            xSQL = xSQL & " CONSTRAINT PK_DIMENS "
            xSQL = xSQL & " PRIMARY KEY(CodDimensao) "
            If mClasseBD = 1 Then
                xSQL = xSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                xSQL = xSQL & ") TABLESPACE " & gsTSDADOS
            Else
                xSQL = xSQL & ")"
            End If
            xPilhaRetorno.Push(1)
            GoTo Executa_SQL
        End If


TrataTIPO_PLANO:
        ' All six columns are added in one statement, so finding only the first, tplDim1Relvnt, is
        ' taken to mean the alteration was already applied.
        If Not fSeJaExisteColuna("TIPO_PLANO", "tplDim1Relvnt") Then
            ' TIPO_PLANO ----------------------------------------------------------------------------------------
            xProcesso = "Alterando TIPO_PLANO"
            ' xInc, xAP and xFP come from InicializaVariaveis and wrap the added
            ' columns. The fTpDado fragments between them carry their own separators.
            xSQL = "ALTER TABLE TIPO_PLANO" & xInc & xAP
            xSQL = xSQL & "tplDim1Relvnt " & fTpDado(10, 1, False, 3)
            xSQL = xSQL & "tplDim2Relvnt " & fTpDado(10, 1, False, 3)
            xSQL = xSQL & "tplDim3Relvnt " & fTpDado(10, 1, False, 3)
            xSQL = xSQL & "tplDim4Relvnt " & fTpDado(10, 1, False, 3)
            xSQL = xSQL & "tplDim5Relvnt " & fTpDado(10, 1, False, 3)
            xSQL = xSQL & "tplPrjRelvnt " & fTpDado(10, 1, False, 4)
            xSQL = xSQL & xFP
        End If
        '
        xPilhaRetorno.Push(2)
        '
Executa_SQL:
        ' Reached by GoTo after the DIMENSOES block and by fall-through after the TIPO_PLANO
        ' block; forwards to the executor at 888.
        GoTo 888
        '
TrataFim_de_Processamento:
        ' Final step, reached by popping code 2: forces the bar to 100 and sets the empty success
        ' value before the shared exit.
        oProg.CR_SetProgresso("Setando Versão", 100)  ' FIM DE PROCESSSAMENTO
        fSvcPack633 = ""
Sair:
        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        ' Same handler as in 632: Yes continues after the failing statement, No returns the
        ' message through Sair.
        xMSGErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & xProcesso & vbCrLf & xSQL
        If VB6Methods.MsgBox6(xMSGErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack633 = xMSGErro
        Resume Sair
        '
888:
        ' As in 632, each statement passes through AtualizaPostgres before mHdlADO executes it.
        Call AtualizaPostgres(xSQL)

        mHdlADO.Execute(xSQL)

        If mClasseBD = 0 Then
            ' The ALTER TABLE statement has no CREATE prefix, so sSetPermiteStrNula can be called
            ' here only for DIMENSOES.
            xPos1 = InStr(xSQL, "CREATE " & mTableComplemento & " TABLE")
            If xPos1 Then
                xPos2 = InStr(xSQL, "(")
                xTabela = Trim(Mid(xSQL, xPos1 + Len("CREATE " & mTableComplemento & " TABLE"), xPos2 - xPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(xTabela)
            End If
        End If
        '
        xOpCount = xOpCount + 1
        xPos1 = oProg.CR_SetProgresso(xProcesso, xOpCount * xQtdOperations)
        VB6Methods.DoEvents6()
        '
        If xPilhaRetorno.Count = 0 Then
            ' Guards the pop the same way as in 632, routing an unmatched jump to Trata_Erro.
            Err.Raise(3)
        End If
        ' Code 1 resumes at the TIPO_PLANO check; code 2 finishes the update.
        Select Case xPilhaRetorno.Pop()
            Case 1
                GoTo TrataTIPO_PLANO
            Case 2
                GoTo TrataFim_de_Processamento
        End Select
        ' Reached only if the popped code matches neither case; this function pushes only 1 and 2.
        Exit Function
    End Function

End Module
