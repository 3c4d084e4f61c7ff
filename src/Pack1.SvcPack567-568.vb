' Creates missing database tables for two service-pack steps, running one CREATE TABLE statement
' per pass through a loop built from labels. Each block checks whether its table is already there
' and builds the statement from fTpDado column types, adding tablespace clauses when mClasseBD =
' 1. It then pushes its block number on pilhaRetorno and jumps to Continua_Pack. Continua_Pack
' runs sSql through AtualizaPostgres and mHdlADO.Execute, updates the oProg progress window, and
' pops the number to jump to the following check. The functions return an empty string on success,
' or an error text when tablespaces are not supplied or the user stops after an error.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Creates up to eight absent tables in a fixed order; a table already present is skipped and
    ''' adds no progress step. Returns "" when the chain reaches Final_Pack, otherwise a message for
    ''' the caller.
    ''' </summary>
    Function fSvcPack567() As String

        'Resumo das alterações:

        'Criação das tabelas para montagem e gravação das fichas de entrevista gerencial no esocial

        Dim pilhaRetorno As New Stack(Of Integer)
        ' Every runtime error jumps to PackError, including the one raised below for an empty
        ' stack, and sProcesso and sSql there identify the failing step.
        On Error GoTo PackError

        Dim lRet As Short
        Dim lProx As Short

        Dim sSql As String = ""
        Dim sTabela As String = ""

        Dim sMens As String = ""
        Dim sProcesso As String = ""
        Dim iProgresso As Short
        Dim nPasso As Double

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Configured before any check; the tablespace abort, Final_Pack and the error path all
        ' close this window through CR_Termina.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 567"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress grows by nPasso (100 / 8) per executed statement. The check step reports one
        ' share, and the value reaches 100 only when all eight statements run.
        nPasso = 100 / 8
        iProgresso = 0
        Call oProg.CR_SetProgresso("Verificação", nPasso * 1)
        VB6Methods.DoEvents6()

        ' For mClasseBD = 1 both tablespace names are used by every statement below. If either is
        ' empty, the modal SPTablespace form is shown, and a False gfTSStatus afterwards ends the
        ' function before any table is touched.
        If mClasseBD = 1 And _
            (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack567 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If


        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only when fSeJaExisteColuna reports this key column missing is the statement built.
        ' Column texts are appended back to back, so whatever separates one definition from the
        ' next comes from fTpDado.
        If Not fSeJaExisteColuna("CRL_ENTRADM_FICHADET", "efdCodFicha") Then
            sProcesso = "Criando CRL_ENTRADM_FICHADET"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_FICHADET ("
            sSql = sSql & "efdCodFicha " & fTpDado(10, 8, True, 0)
            sSql = sSql & "efdCodQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMFD "
            sSql = sSql & "Primary Key(efdCodFicha,efdCodQuestao)"
            ' With mClasseBD = 1 the index tablespace clause goes inside the parentheses after the
            ' primary key, and the data tablespace after the closing one. Other classes just close
            ' the list.
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' The pushed number names the block that ran, and Continua_Pack pops it to jump to
            ' TRecFichaHDR. Because each push is followed by one pop, the stack holds at most one
            ' entry.
            pilhaRetorno.Push(1)
            GoTo Proxima_Instrucao
        End If

' Reached in one of two ways: straight from the block above when its table exists, or from
' Continua_Pack after case 1. Each following label is entered the same two ways.
TRecFichaHDR:
        If Not fSeJaExisteColuna("CRL_ENTRADM_FICHAHDR", "efhCodFicha") Then
            sProcesso = "Criando CRL_ENTRADM_FICHAHDR"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_FICHAHDR ("
            sSql = sSql & "efhCodFicha " & fTpDado(10, 8, True, 0)
            sSql = sSql & "efhDenominacao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMFH "
            sSql = sSql & "Primary Key(efhCodFicha)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(2)
            GoTo Proxima_Instrucao
        End If

TRecIndiv:
        If Not fSeJaExisteColuna("CRL_ENTRADM_INDIV", "einCodEmpresa") Then
            sProcesso = "Criando CRL_ENTRADM_INDIV"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_INDIV ("
            sSql = sSql & "einCodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "einCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "einCodFicha " & fTpDado(10, 8, True, 0)
            sSql = sSql & "einNroFicha " & fTpDado(3, 0, True, 0)
            sSql = sSql & "einCodQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "einColunaResposta " & fTpDado(3, 0, False, 0)
            sSql = sSql & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMINDV "
            sSql = sSql & "Primary Key(einCodEmpresa,einCodPessoa,einCodFicha,einNroFicha,einCodQuestao)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(3)
            GoTo Proxima_Instrucao
        End If

TRecQuestao:
        If Not fSeJaExisteColuna("CRL_ENTRADM_QUESTAO", "eqsCodQuestao") Then
            sProcesso = "Criando CRL_ENTRADM_QUESTAO"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_QUESTAO ("
            sSql = sSql & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "eqsTexto " & fTpDado(10, 250, False, 0)
            sSql = sSql & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
            sSql = sSql & "eqsTexto1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMQST "
            sSql = sSql & "Primary Key(eqsCodQuestao)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(4)
            GoTo Proxima_Instrucao
        End If

TRecTabImpr:
        If Not fSeJaExisteColuna("CRL_ENTRADM_TABIMP", "etiNroEstacao") Then
            sProcesso = "Criando CRL_ENTRADM_TABIMP"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_TABIMP ("
            sSql = sSql & "etiNroEstacao " & fTpDado(4, 0, True, 0)
            sSql = sSql & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
            sSql = sSql & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etiNroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etiCodLotacao " & fTpDado(10, 17, True, 0)
            sSql = sSql & "etiCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "etiCompetencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "etiTipo " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etiNroQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etiCodQuestao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etiTituloColuna " & fTpDado(10, 80, False, 0)
            sSql = sSql & "etiFreqResposta " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etiPercentual " & fTpDado(7, 0, False, 0)
            sSql = sSql & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "etiNroOrdem " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMIMPR "
            sSql = sSql & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiCodPessoa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(5)
            GoTo Proxima_Instrucao
        End If

TRecTPQuestao:
        If Not fSeJaExisteColuna("CRL_ENTRADM_TPQUESTAO", "etqTipoQuestao") Then
            sProcesso = "Criando CRL_ENTRADM_TPQUESTAO"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_TPQUESTAO ("
            sSql = sSql & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etqDenominacao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "etqTipoResposta " & fTpDado(3, 0, False, 0)
            sSql = sSql & "etqNroColunas " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMTPQS "
            sSql = sSql & "Primary Key(etqTipoQuestao)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(6)
            GoTo Proxima_Instrucao
        End If

TRecGrupoAdm:

        If Not fSeJaExisteColuna("CRL_QUESTAOADM_GRUPO", "egrCodGrupo") Then
            sProcesso = "Criando CRL_QUESTAOADM_GRUPO"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_QUESTAOADM_GRUPO ("
            sSql = sSql & "egrCodGrupo " & fTpDado(10, 3, True, 0)
            sSql = sSql & "egrDenominacao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMQGR "
            sSql = sSql & "Primary Key(egrCodGrupo)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(7)
            GoTo Proxima_Instrucao
        End If

TRecTpQstTitCol:

        ' The last block differs: a missing table pushes 8 and falls through to Proxima_Instrucao,
        ' while a present one goes straight to Final_Pack. Example: if only CRL_ENTRADM_QUESTAO is
        ' missing, the first three checks fall through and block 4 runs. After popping 4, the flow
        ' resumes at TRecTabImpr and ends here.
        If Not fSeJaExisteColuna("CRL_TPQUESTAOADM_TITCOL", "etcTipoQuestao") Then
            sProcesso = "Criando CRL_TPQUESTAOADM_TITCOL"
            sSql = "CREATE " & mTableComplemento & " TABLE CRL_TPQUESTAOADM_TITCOL ("
            sSql = sSql & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etcNroOrdem " & fTpDado(3, 0, True, 0)
            sSql = sSql & "etcTituloColuna " & fTpDado(10, 80, False, 0)
            sSql = sSql & "Constraint PK_ENTRADMTPQT "
            sSql = sSql & "Primary Key(etcTipoQuestao,etcNroOrdem)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(8)
        Else
            GoTo Final_Pack
        End If


' Common hop to the statement runner. The code from Final_Pack on is reached only by jumps to its
' labels.
Proxima_Instrucao:
        GoTo Continua_Pack

Final_Pack:
        fSvcPack567 = ""
' Shared exit. The error handler resumes here after storing its message, so whichever return value
' was set before is kept.
Sair:
        Call oProg.CR_Termina()
        Exit Function

PackError:
        sMens = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        ' Yes resumes at the statement after the one that failed. If that was mHdlADO.Execute, the
        ' name cut, the progress step and the pop still run, so the loop moves on to the next
        ' table. No returns sMens and leaves through Sair.
        If (VB6Methods.MsgBox6(sMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes) Then
            Resume Next
        End If
        fSvcPack567 = sMens
        Resume Sair

Continua_Pack:

        ' The same text is first handed to AtualizaPostgres and then executed on the mHdlADO
        ' connection. An error from either goes to PackError with sSql still holding the
        ' statement.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' Only for mClasseBD = 0 is the new table's name cut out of sSql and passed to
        ' sSetPermiteStrNula. The cut starts right after "CREATE ", mTableComplemento and " TABLE"
        ' and runs up to the first "(", so it follows the length of the text before the table
        ' name, including mTableComplemento.
        If mClasseBD = 0 Then
            lRet = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lRet Then
                lProx = InStr(sSql, "(")
                lRet = lRet + Len("CREATE " & mTableComplemento & " TABLE")
                ' Example: with a 4-character mTableComplemento the prefix is 7 + 4 + 6 = 17
                ' characters. Found at position 1, lRet becomes 18, which is the space before the
                ' name, and Mid takes everything up to the "(" at lProx. Trim then drops the
                ' spaces on both sides, leaving for instance CRL_ENTRADM_FICHADET.
                sTabela = Trim(Mid(sSql, lRet, (lProx - lRet)))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        ' iProgresso counts executed statements only, so tables that already existed leave the bar
        ' short. With three of eight tables created, it stops at 3 * 12.5 = 37.5. lRet is reused
        ' here for the progress call's result.
        iProgresso = iProgresso + 1
        lRet = oProg.CR_SetProgresso(sProcesso, iProgresso * nPasso)
        VB6Methods.DoEvents6()

        ' An empty stack means Continua_Pack was reached without a pushed block number, and that
        ' is turned into an error handled at PackError.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Maps the block just run to the label of the following check; case 8, the last table,
        ' ends at Final_Pack.
        Select Case pilhaRetorno.Pop()

            Case 1 : GoTo TRecFichaHDR

            Case 2 : GoTo TRecIndiv

            Case 3 : GoTo TRecQuestao

            Case 4 : GoTo TRecTabImpr

            Case 5 : GoTo TRecTPQuestao

            Case 6 : GoTo TRecGrupoAdm

            Case 7 : GoTo TRecTpQstTitCol

            Case 8 : GoTo Final_Pack

        End Select


    End Function

    ''' <summary>
    ''' Same loop as fSvcPack567 for four tables. Here presence is checked by table name through
    ''' fSeJaExisteTabela instead of by a key column.
    ''' </summary>
    Function fSvcPack568() As String

        'Resumo das alterações:

        'PPRA de risco por segmento
        'Criação da tabela de valores de custo por exame e item de exibição do exame
        'Criação da tabela de custos por pessoa,exame e exibição do item do exame
        'Criação da tabela de descrição de lotações e locais de suas respectivas lotações

        Dim pilhaRetorno As New Stack(Of Integer)
        On Error GoTo PackError

        Dim lRet As Short
        Dim lProx As Short

        Dim sSql As String = ""
        Dim sTabela As String = ""

        Dim sMens As String = ""
        Dim sProcesso As String = ""
        Dim iProgresso As Short
        Dim nPasso As Double

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 568"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Four statements, so each executed one adds 25. The check step shows 25, and if only the
        ' last two tables are created, the bar ends at 2 * 25 = 50.
        nPasso = 100 / 4
        iProgresso = 0
        Call oProg.CR_SetProgresso("Verificação", nPasso * 1)
        VB6Methods.DoEvents6()

        ' As in fSvcPack567, tablespace names are requested only when mClasseBD = 1 and one of
        ' them is empty.
        If mClasseBD = 1 And _
            (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack568 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("SAU_PPRA") Then
            sProcesso = "Criando SAU_PPRA"
            ' The table name is followed by a space and "(" is appended separately. The name cut
            ' in Continua_Pack therefore ends on that space, and Trim removes it.
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_PPRA "
            sSql = sSql & "("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "AnoCompetencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "TipoDescricao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "NroSegmento " & fTpDado(3, 0, True, 0)
            sSql = sSql & "TextoSegmento " & fTpDado(10, 250, False, 0)
            sSql = sSql & "CONSTRAINT PK_SAU_PPRA "
            sSql = sSql & "PRIMARY KEY(CodEmpresa, NroFilial, AnoCompetencia, TipoDescricao, NroSegmento) "
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Pushing 1 sends Continua_Pack on to TRecCustoExmMed. Numbers 2 and 3 continue the
            ' chain the same way.
            pilhaRetorno.Push(1)
            GoTo Proxima_Instrucao
        End If

TRecCustoExmMed:
        If Not fSeJaExisteTabela("SAU_EXAME_MEDICO_CUSTO") Then
            sProcesso = "Criando SAU_EXAME_MEDICO_CUSTO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_EXAME_MEDICO_CUSTO "
            sSql = sSql & "("
            sSql = sSql & "P_EmpExMed " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodExameMedico " & fTpDado(10, 10, True, 0)
            sSql = sSql & "CodigoItem " & fTpDado(3, 0, True, 0)
            sSql = sSql & "Descricao " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
            sSql = sSql & "CONSTRAINT PK_E_M_CUSTO "
            sSql = sSql & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodigoItem) "
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(2)
            GoTo Proxima_Instrucao
        End If

TRecCustoExmMedPesso:
        If Not fSeJaExisteTabela("SAU_EXAME_MEDICO_CUSTO_PESSOA") Then
            sProcesso = "Criando SAU_EXAME_MEDICO_CUSTO_PESSOA"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_EXAME_MEDICO_CUSTO_PESSOA "
            sSql = sSql & "("
            sSql = sSql & "P_EmpExMed " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodExameMedico " & fTpDado(10, 10, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "DataExame " & fTpDado(8, 0, True, 0)
            sSql = sSql & "CodigoItem " & fTpDado(3, 0, True, 0)
            sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
            sSql = sSql & "CONSTRAINT PK_E_M_C_PESSOA "
            sSql = sSql & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodPessoa, DataExame, CodigoItem) "
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilhaRetorno.Push(3)
            GoTo Proxima_Instrucao
        End If

TRecLotDescri:
        If Not fSeJaExisteTabela("SAU_LOTACAO_LOCAL_DESCRICAO") Then
            sProcesso = "Criando SAU_LOTACAO_LOCAL_DESCRICAO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_LOTACAO_LOCAL_DESCRICAO "
            sSql = sSql & "("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodLotacao " & fTpDado(10, 250, True, 0)
            sSql = sSql & "TipoDescricao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "NroSegmento " & fTpDado(3, 0, True, 0)
            sSql = sSql & "TextoSegmento " & fTpDado(10, 250, False, 0)
            sSql = sSql & "CONSTRAINT PK_LOT_LCL_DESC "
            sSql = sSql & "PRIMARY KEY(CodEmpresa, NroFilial, CodLotacao, TipoDescricao, NroSegmento) "
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Last block: a missing table pushes 4 and falls into Proxima_Instrucao, so Final_Pack
            ' is reached only after the pop.
            pilhaRetorno.Push(4)
        Else
            ' A present last table ends the run without executing anything more, whatever earlier
            ' blocks did.
            GoTo Final_Pack
        End If

Proxima_Instrucao:
        GoTo Continua_Pack

Final_Pack:
        fSvcPack568 = ""
Sair:
        Call oProg.CR_Termina()
        Exit Function

PackError:
        sMens = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        ' Same choice as in fSvcPack567: Yes continues after the failing statement, and No returns
        ' the message through Sair.
        If (VB6Methods.MsgBox6(sMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes) Then
            Resume Next
        End If
        fSvcPack568 = sMens
        Resume Sair

Continua_Pack:

        ' Runs the statement built by the block that jumped here. sProcesso still names that block
        ' for the progress text and for any error message.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' As in fSvcPack567, the cut starts right after "CREATE ", mTableComplemento and " TABLE"
        ' and runs up to the first "(".
        If mClasseBD = 0 Then
            lRet = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lRet Then
                lProx = InStr(sSql, "(")
                lRet = lRet + Len("CREATE " & mTableComplemento & " TABLE")
                sTabela = Trim(Mid(sSql, lRet, (lProx - lRet)))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iProgresso = iProgresso + 1
        lRet = oProg.CR_SetProgresso(sProcesso, iProgresso * nPasso)
        VB6Methods.DoEvents6()

        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped block number picks the following check; 4 ends the run at Final_Pack.
        Select Case pilhaRetorno.Pop()

            Case 1 : GoTo TRecCustoExmMed

            Case 2 : GoTo TRecCustoExmMedPesso

            Case 3 : GoTo TRecLotDescri

            Case 4 : GoTo Final_Pack

        End Select


    End Function

End Module
