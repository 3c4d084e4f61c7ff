' Three database update routines (613, 614 and 615) that add columns or create tables only when a
' catalog check finds them missing, and in 615 also record the service in SIS_CONTROLE_SERVICO.
' Each function builds one SQL statement at a time in mSQL, pushes a step number onto iStep and
' jumps to its setverssao block. That block executes the statement, advances the oProg progress
' bar and pops the number to choose the label where building resumes. Any failure lands in
' Erro_mlinhaAdic, which asks the user whether to continue. Each function returns an empty string
' on success or a message otherwise, and relies on module-level state such as mClasseBD, mHdlADO,
' mTableComplemento and the tablespace globals.
Option Strict Off
Option Explicit On
Imports VBLibrary
Partial Module Pack1

    ''' <summary>
    ''' Adds Desabilitado and Descricao to Descricao9 to SIS_PERFIL and creates
    ''' SIS_PERFIL_VINCULOS_TMP and SIS_PERFIL_INDICE, skipping each step whose column or table
    ''' already exists. It returns "" when it reaches FIM, "Tablespaces não informadas!" if the
    ''' tablespace prompt ends with gfTSStatus False, or the error text if the user stops after a
    ''' failure.
    ''' </summary>
    Public Function fSvcPack613() As String
        ' Carries the number of the step just queued from the builder to setverssao. Every push is
        ' followed by one pop there, so in normal flow it holds at most one value.
        Dim iStep As Stack(Of Integer)
        ' Reused, first for the InStr position of the CREATE prefix and then for the return value
        ' of CR_SetProgresso.
        Dim I As Short
        Dim mPosParentese As Short
        Dim mTable As String
        Dim mSQL As String
        Dim mProcesso As String
        Dim mMSG As String
        Dim J As Short
        Dim mTaxa As Double
        Dim mAlt As String
        Dim mInc As String
        Dim mAP As String
        Dim mFP As String

        iStep = New Stack(Of Integer)

        ' Any runtime error, including a failed Execute, jumps to Erro_mlinhaAdic, where Resume
        ' Next continues with the statement after the failing one.
        On Error GoTo Erro_mlinhaAdic

        mSQL = ""
        mProcesso = ""
        mTable = ""
        mMSG = ""
        mInc = ""
        mAlt = ""
        mAP = ""
        mFP = ""

        'Inicializa BARRA DE PROGRESSO --------------------------------------------------------------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 613"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed statement adds mTaxa to the progress value. In 613, running all three
        ' steps reports about 33, 67 and 100.
        mTaxa = 100 / 3
        J = 0
        ' Shows the first slice before any statement runs. CShort rounds 33.33 to 33 here.
        oProg.CR_SetProgresso("Verificação", CShort(mTaxa * 1))
        VB6Methods.DoEvents6()

        ' On mClasseBD = 1 the CREATE statements below need both tablespace names. When either
        ' name is empty, SPTablespace is shown with style 1, and a False gfTSStatus afterwards
        ' aborts the update before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack613 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' The ALTER statements below are built as table name & mInc & mAP, then the column list,
        ' then mFP, so this call with the four fragments has to come before them.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Only Desabilitado is checked. If it exists, none of the ten columns in this ALTER are
        ' attempted; if it is missing, all ten are added in one statement.
        If fSeJaExisteColuna("SIS_PERFIL", "Desabilitado") = 0 Then
            mProcesso = "Alterando SIS_PERFIL"

            mSQL = "ALTER TABLE SIS_PERFIL" & mInc & mAP
            mSQL = mSQL & "Desabilitado " & fTpDado(3, 0, False, 3)
            mSQL = mSQL & "Descricao " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao1 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao2 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao3 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao4 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao5 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao6 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao7 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao8 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "Descricao9 " & fTpDado(10, 250, False, 4)
            mSQL = mSQL & mFP
            mSQL = mSQL

            ' Queues the label to resume at once setverssao has run this statement; 1 leads to
            ' PRIMEIRO_PROCESSO.
            iStep.Push(1)
            GoTo EXECUTA
        End If
' Reached either after step 1 executes or directly when the SIS_PERFIL column already existed.
PRIMEIRO_PROCESSO:
        If fSeJaExisteTabela("SIS_PERFIL_VINCULOS_TMP") = 0 Then
            mProcesso = "Criando SIS_PERFIL_VINCULOS_TMP"

            mSQL = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_VINCULOS_TMP ("
            mSQL = mSQL & "pflNroEstacao " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "pflTipoItem " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "pflDescricaoItem " & fTpDado(10, 70, True, 0)
            mSQL = mSQL & "pflNroItem " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "pflCod_01 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_02 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_03 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_04 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_05 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_06 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_07 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_08 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_09 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_10 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_11 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_12 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_13 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_14 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_15 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_16 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_17 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_18 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_19 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflCod_20 " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "pflDesc_01 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_02 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_03 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_04 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_05 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_06 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_07 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_08 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_09 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_10 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_11 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_12 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_13 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_14 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_15 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_16 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_17 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_18 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_19 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflDesc_20 " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "pflVinc_01 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_02 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_03 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_04 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_05 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_06 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_07 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_08 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_09 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_10 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_11 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_12 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_13 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_14 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_15 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_16 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_17 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_18 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_19 " & fTpDado(3, 1, False, 0)
            mSQL = mSQL & "pflVinc_20 " & fTpDado(3, 1, False, 0)
            ' The key spans station number, item type and item description, so rows are unique per
            ' that triple.
            mSQL = mSQL & "Constraint PK_SVINCPFL "
            mSQL = mSQL & "Primary Key(pflNroEstacao, pflTipoItem, pflDescricaoItem)"

            ' For mClasseBD = 1, the index tablespace goes inside the column parenthesis, right
            ' after the key clause, and the data tablespace follows the closing parenthesis. Other
            ' database classes just close the column list.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            iStep.Push(2)
            GoTo EXECUTA
        End If
SEGUNDO_PROCESSO:
        If fSeJaExisteTabela("SIS_PERFIL_INDICE") = 0 Then
            mProcesso = "Criando SIS_PERFIL_INDICE"

            mSQL = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_INDICE ("
            mSQL = mSQL & "pflIndCodigo " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "pflIndDescricao1 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao2 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao3 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao4 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao5 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao6 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao7 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao8 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao9 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "pflIndDescricao10 " & fTpDado(10, 250, False, 0)
            mSQL = mSQL & "Constraint PK_SPFLINDI "
            mSQL = mSQL & "Primary Key(pflIndCodigo)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            ' This is the last step, so there is no GoTo: control falls through EXECUTA into
            ' setverssao. If the table already exists, the function jumps straight to FIM.
            iStep.Push(3)
        Else
            GoTo FIM
        End If
EXECUTA:
        ' Sends the statement just built to setverssao. FIM is reached only by a GoTo, so the code
        ' above never falls into it.
        GoTo setverssao
FIM:
        ' Sets the bar to 100 however many steps actually ran, then falls through to Erro_Cadastro
        ' so the success path also calls CR_Termina.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack613 = ""
Erro_Cadastro:
        oProg.CR_Termina()
        Exit Function
        '-------------------------------------------------------------------------------------------------------
Erro_mlinhaAdic:
        ' Combines the error number and text, the step name and the SQL being run, so the user can
        ' see which statement failed.
        mMSG = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mSQL

        ' Yes resumes after the failing statement, so a failed Execute still updates progress and
        ' pops the step. No stores the message as the return value and resumes at Erro_Cadastro,
        ' which ends the progress display and exits.
        If VB6Methods.MsgBox6(mMSG & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack613 = mMSG
            Resume Erro_Cadastro
        End If
        '---------------------------------------------------------------------------------------------------------
setverssao:
        ' AtualizaPostgres is given the statement before it is sent over mHdlADO.
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        ' For mClasseBD = 0, each newly created table is passed to sSetPermiteStrNula. ALTER
        ' statements make InStr return 0 and are skipped.
        If mClasseBD = 0 Then
            I = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")

            If I Then
                mPosParentese = InStr(mSQL, "(")
                ' The name is the text from just past the CREATE ... TABLE prefix up to the first
                ' "(", trimmed. For the SIS_PERFIL_INDICE statement the slice is "
                ' SIS_PERFIL_INDICE ", and Trim leaves SIS_PERFIL_INDICE.
                mTable = Trim(Mid(mSQL, I + Len("CREATE " & mTableComplemento & " TABLE"), mPosParentese - I - Len("CREATE " & mTableComplemento & " TABLE")))

                sSetPermiteStrNula(mTable)
            End If
        End If

        ' J counts executed statements, so J * mTaxa is the running share of 100.
        J = J + 1
        I = oProg.CR_SetProgresso(mProcesso, J * mTaxa)
        VB6Methods.DoEvents6()

        ' An empty stack means setverssao was entered with no queued step. Raising error 3 routes
        ' that case into Erro_mlinhaAdic instead of calling Pop on an empty Stack, which would
        ' throw.
        If iStep.Count = 0 Then
            Err.Raise(3)
        End If


        ' The popped number picks where building resumes: 1 and 2 return to the next existence
        ' check, and 3 ends at FIM.
        Select Case iStep.Pop()
            Case 1
                GoTo PRIMEIRO_PROCESSO
            Case 2
                GoTo SEGUNDO_PROCESSO
            Case 3
                GoTo FIM
        End Select
        ' Reached only when the popped value matches no case.
        Exit Function
    End Function

    ''' <summary>
    ''' Creates UNIDADE_NEGOCIO and UNIDADE_NEGOCIO_X_LOTACAO, each only if absent, using the same
    ''' build, execute and resume cycle and the same return values as fSvcPack613.
    ''' </summary>
    Public Function fSvcPack614() As String
        Dim iStep As Stack(Of Integer)
        Dim I As Short
        Dim mPosParentese As Short
        Dim mTable As String
        Dim mSQL As String
        Dim mProcesso As String
        Dim mMSG As String
        Dim J As Short
        Dim mTaxa As Double
        Dim mAlt As String
        Dim mInc As String
        Dim mAP As String
        Dim mFP As String

        iStep = New Stack(Of Integer)

        On Error GoTo Erro_mlinhaAdic

        mSQL = ""
        mProcesso = ""
        mTable = ""
        mMSG = ""
        mInc = ""
        mAlt = ""
        mAP = ""
        mFP = ""

        'Inicializa BARRA DE PROGRESSO --------------------------------------------------------------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 614"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Two statements give steps of 50: the bar shows 50 after the first and 100 after the
        ' second, and the initial Verificação value is also 50.
        mTaxa = 100 / 2
        J = 0
        oProg.CR_SetProgresso("Verificação", CShort(mTaxa * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack614 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' If UNIDADE_NEGOCIO already exists, control falls through to PRIMEIRO_PROCESSO without
        ' executing anything for it.
        If fSeJaExisteTabela("UNIDADE_NEGOCIO") = 0 Then
            mProcesso = "Criando UNIDADE_NEGOCIO"

            mSQL = "CREATE " & mTableComplemento & " TABLE UNIDADE_NEGOCIO ("
            mSQL = mSQL & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "CodUnidade " & fTpDado(10, 17, True, 0)
            mSQL = mSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "Constraint PK_UNID_NEGO "
            mSQL = mSQL & "Primary Key(CodEmpresaLotacao, CodUnidade)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            iStep.Push(1)
            GoTo EXECUTA
        End If
PRIMEIRO_PROCESSO:
        If fSeJaExisteTabela("UNIDADE_NEGOCIO_X_LOTACAO") = 0 Then
            mProcesso = "Criando UNIDADE_NEGOCIO_X_LOTACAO"

            mSQL = "CREATE " & mTableComplemento & " TABLE UNIDADE_NEGOCIO_X_LOTACAO ("
            mSQL = mSQL & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            ' These two columns hold a company and unit pair like the key of UNIDADE_NEGOCIO, but
            ' no foreign key is declared here, so the database does not enforce that link.
            mSQL = mSQL & "CodEmpresaLotacaoUnidade " & fTpDado(10, 3, False, 0)
            mSQL = mSQL & "CodUnidade " & fTpDado(10, 17, False, 0)
            mSQL = mSQL & "Constraint PK_UNI_NEG_LOT "
            mSQL = mSQL & "Primary Key(CodEmpresaLotacao,CodLotacao)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            ' Step 2 falls through EXECUTA to setverssao and then on to FIM. If this table already
            ' exists, FIM is reached directly and the bar still jumps to 100.
            iStep.Push(2)
        Else
            GoTo FIM
        End If
EXECUTA:
        GoTo setverssao
FIM:
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack614 = ""
Erro_Cadastro:
        oProg.CR_Termina()
        Exit Function
        '-------------------------------------------------------------------------------------------------------
Erro_mlinhaAdic:
        mMSG = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mSQL

        If VB6Methods.MsgBox6(mMSG & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack614 = mMSG
            Resume Erro_Cadastro
        End If
        '---------------------------------------------------------------------------------------------------------
setverssao:
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        ' Uses the same name extraction as fSvcPack613, yielding UNIDADE_NEGOCIO or
        ' UNIDADE_NEGOCIO_X_LOTACAO for sSetPermiteStrNula.
        If mClasseBD = 0 Then
            I = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")

            If I Then
                mPosParentese = InStr(mSQL, "(")
                mTable = Trim(Mid(mSQL, I + Len("CREATE " & mTableComplemento & " TABLE"), mPosParentese - I - Len("CREATE " & mTableComplemento & " TABLE")))

                sSetPermiteStrNula(mTable)
            End If
        End If

        J = J + 1
        I = oProg.CR_SetProgresso(mProcesso, J * mTaxa)
        VB6Methods.DoEvents6()

        If iStep.Count = 0 Then
            Err.Raise(3)
        End If


        ' Only two steps exist here: 1 resumes at the second table check, and 2 ends the update.
        Select Case iStep.Pop()
            Case 1
                GoTo PRIMEIRO_PROCESSO
            Case 2
                GoTo FIM
        End Select
        Exit Function
    End Function

    ''' <summary>
    ''' Adds prfDataFimEstabilidade to PROGRAMACAO_FERIAS. Only when that column was missing does it
    ''' then record the service in SIS_CONTROLE_SERVICO by deleting and reinserting its row.
    ''' </summary>
    Public Function fSvcPack615() As String
        Dim iStep As Stack(Of Integer)
        Dim I As Short
        Dim mPosParentese As Short
        Dim mTable As String
        Dim mSQL As String
        Dim mProcesso As String
        Dim mMSG As String
        Dim J As Short
        Dim mTaxa As Double
        Dim mAlt As String
        Dim mInc As String
        Dim mAP As String
        Dim mFP As String

        iStep = New Stack(Of Integer)

        On Error GoTo Erro_mlinhaAdic

        mSQL = ""
        mProcesso = ""
        mTable = ""
        mMSG = ""
        mInc = ""
        mAlt = ""
        mAP = ""
        mFP = ""

        'Inicializa BARRA DE PROGRESSO --------------------------------------------------------------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 615"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Three statements run when the column is missing: the ALTER, the DELETE and the INSERT,
        ' reported at about 33, 67 and 100.
        mTaxa = 100 / 3
        J = 0
        oProg.CR_SetProgresso("Verificação", CShort(mTaxa * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack615 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' When the column already exists, the function goes straight to FIM, so the
        ' SIS_CONTROLE_SERVICO row is neither removed nor rewritten.
        If fSeJaExisteColuna("PROGRAMACAO_FERIAS", "prfDataFimEstabilidade") = 0 Then
            mProcesso = "Alterando PROGRAMACAO_FERIAS"

            mSQL = "ALTER TABLE PROGRAMACAO_FERIAS" & mInc & mAP
            mSQL = mSQL & "prfDataFimEstabilidade " & fTpDado(8, 0, False, 4)
            mSQL = mSQL & mFP

            iStep.Push(1)
            GoTo EXECUTA
        Else
            GoTo FIM
        End If
PRIMEIRO_PROCESSO:
        ' Removing any existing row for this Versao and NroServico first keeps the INSERT below
        ' from adding a second row for the same pair.
        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 615"

        iStep.Push(2)
        GoTo EXECUTA

SEGUNDO_PROCESSO:
        ' The INSERT has no column list, so its values are matched by position to the table's
        ' columns: version, service number, then the date.
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & ",615"
        ' Today's date is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit,
        ' whose result is placed in the statement as the date value.
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"

        ' Step 3 falls straight into EXECUTA; after it runs, the pop sends control to FIM.
        iStep.Push(3)
EXECUTA:
        GoTo setverssao
FIM:
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack615 = ""
Erro_Cadastro:
        oProg.CR_Termina()
        Exit Function
        '-------------------------------------------------------------------------------------------------------
Erro_mlinhaAdic:
        mMSG = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mSQL

        If VB6Methods.MsgBox6(mMSG & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack615 = mMSG
            Resume Erro_Cadastro
        End If
        '---------------------------------------------------------------------------------------------------------
setverssao:
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        ' None of the statements in this function is a CREATE TABLE, so InStr returns 0 and
        ' sSetPermiteStrNula is not called here.
        If mClasseBD = 0 Then
            I = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")

            If I Then
                mPosParentese = InStr(mSQL, "(")
                mTable = Trim(Mid(mSQL, I + Len("CREATE " & mTableComplemento & " TABLE"), mPosParentese - I - Len("CREATE " & mTableComplemento & " TABLE")))

                sSetPermiteStrNula(mTable)
            End If
        End If

        J = J + 1
        I = oProg.CR_SetProgresso(mProcesso, J * mTaxa)
        VB6Methods.DoEvents6()

        If iStep.Count = 0 Then
            Err.Raise(3)
        End If


        ' 1 resumes at the DELETE, 2 at the INSERT and 3 ends at FIM, so the three statements run
        ' in that order.
        Select Case iStep.Pop()
            Case 1
                GoTo PRIMEIRO_PROCESSO
            Case 2
                GoTo SEGUNDO_PROCESSO
            Case 3
                GoTo FIM
        End Select
        Exit Function
    End Function
End Module
