' Applies three numbered database updates (576, 577, 578), each one checking whether a table or
' column already exists and building only the missing DDL as text. mClasseBD = 1 adds tablespace
' clauses, and the tablespaces are asked for first if none are known. Every statement goes through
' the proximo_comando block, which runs it, advances oProg and jumps back to the next step. A code
' popped from a local Stack picks that return point, so each jump there must push exactly one code
' first. Failures reach TrataErro, where the user either continues with the next statement or
' stops and gets the message back. All three share module state: oProg, mHdlADO, mClasseBD,
' mTableComplemento and the tablespace globals.
Imports VBLibrary.VB6Methods

Partial Module Pack1
	''' <summary>
	''' Creates BANCO_HORAS_WD if it is absent. Returns an empty string when it finishes, either
	''' because the table was created or because it already existed. Returns the tablespace message
	''' if the prompt is declined, or the error text if the user stops after a failure.
	''' </summary>
	Function fSvcPack576() As String
		Dim lErro As Long
		Dim sSQL As String
		Dim lPosIni As Short
		Dim lPosFim As Short
		Dim vPrompt As String
		Dim sSelect As String
		Dim sOBS As String
		Dim sMsgInfo As String
		Dim mTabela As String
		
		Dim iCounter As Short
		
		Dim dPercentual As Double
		
		Dim mAP As String
		Dim mInc As String
		Dim mFP As String
		Dim mAlt As String
		
		Dim mTextoColumnNotNull As String
		
		' Each value is a resume code. A step pushes it just before GoTo proximo_comando, and the
		' Select Case at the end pops it to choose the label to continue from, which gives
		' GoSub-like behaviour with plain GoTo.
		Dim oPilha As New Stack(Of Integer)
		
		On Error GoTo TrataErro
		
		sSQL = ""
		
		' The progress window is opened here, so every exit path must end with CR_Termina; the
		' tablespace exit and Fim_Funcao both call it.
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 576"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'100% --- com 4 Decimais
		dPercentual = 10000 / 100
		
		' dPercentual is 10000 / 100 = 100 here, so the Verificação call below already shows 100.
		' The single CREATE then sets 100 * 1 again when it runs.
		iCounter = 0
		
		oProg.CR_SetProgresso("Verificação", dPercentual * 1)
		
		DoEvents6()
		
		' With mClasseBD = 1 both tablespace names are needed, because every CREATE below appends
		' them. If either is empty the user is prompted before any statement is built.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			vPrompt = "Solicitação Tablespaces"
			' Shown modally, so execution waits here. Afterwards only gfTSStatus says whether the
			' names were supplied; if it is False the function ends before touching the database.
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack576 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
        ' Runs before any statement is built so that mAlt, mInc, mAP and mFP are set for the ALTER
        ' statements that splice them in.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)
        
        '''' PM_CLI_BANCO_HORAS_WD
        If Not fSeJaExisteTabela("BANCO_HORAS_WD") Then
            ' Reached only when the table is missing, so running the update again after a success
            ' builds nothing and iCounter stays 0.
            vPrompt = "Criando BANCO_HORAS_WD"
            sSQL = "CREATE " & mTableComplemento & " TABLE BANCO_HORAS_WD "
            sSQL = sSQL & "("
            ' In every CREATE in this module, the third fTpDado argument is True for exactly the
            ' columns that are later listed in the primary key. Keep the two in step when adding
            ' key columns.
            sSQL = sSQL & "crbOrigem " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "crbNroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "crbCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "crbDataCompet " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "crbCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "crbNroFilial " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "crbCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "crbCodCargo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "crbTipoPessoa " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "crbNroMatrExterno " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "crbTotalSub1 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "crbTotalSub2 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "crbTotalSub3 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "crbTotalSub4 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_BANCO_HORAS_WD "
            sSQL = sSQL & "PRIMARY KEY(crbOrigem, crbNroEstacao, crbCodEmpresa, crbDataCompet, crbCodPessoa, crbNroFilial, crbCodLotacao, crbCodCargo) "
            ' For mClasseBD = 1 the key index goes into gsTSINDEX inside the parentheses, and the
            ' closing parenthesis is followed by the data tablespace. Other classes just close the
            ' column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            
            ' Code 1 makes proximo_comando come back to L1 once the CREATE has run.
            oPilha.Push(1)
            GoTo proximo_comando
        End If
' Common continuation point, reached after the CREATE or directly when the table already exists.
L1:
        ''''''''''''''''''''''
        
        fSvcPack576 = ""
		
' Shared exit for success and for an aborted error; it closes the progress window before leaving.
Fim_Funcao:
		oProg.CR_Termina()
		Exit Function
		
' The message shows the error number and description, the step from vPrompt and the failing SQL
' text, so the user can see which statement broke.
TrataErro: 
		sMsgInfo = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vPrompt & vbCrLf & sSQL
		If MsgBox6(sMsgInfo & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resume Next continues with the statement after the one that failed. A failed Execute
			' in proximo_comando therefore still reaches the progress update and the Pop, and the
			' chain of steps goes on.
			Resume Next
		End If
		' On No, the function returns the message instead of an empty string and ends through
		' Fim_Funcao.
		fSvcPack576 = sMsgInfo
		Resume Fim_Funcao
		
' Shared execution block. It runs sSQL through AtualizaPostgres and then mHdlADO, adjusts new
' tables for mClasseBD = 0, counts the statement and returns to the pushed resume point.
proximo_comando: 
		'Para Instrumento ....
		AtualizaPostgres(sSQL)
		
		mHdlADO.Execute(sSQL)
		
		' Only for mClasseBD = 0 and only for CREATE text; ALTER and UPDATE statements give InStr
		' 0 and are skipped. The table name is the text between the CREATE prefix and the first
		' parenthesis.
		If mClasseBD = 0 Then
			lPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
			If lPosIni Then
				lPosFim = InStr(sSQL, "(")
				' Example with mTableComplemento as X: the prefix CREATE X TABLE is 14 characters
				' at position 1, and "(" is at position 31 in "CREATE X TABLE BANCO_HORAS_WD (".
				' Mid then takes 16 characters from position 15, and Trim leaves BANCO_HORAS_WD.
				mTabela = Trim(Mid(sSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(mTabela)
			End If
		End If
		
		iCounter = iCounter + 1
		lErro = oProg.CR_SetProgresso(vPrompt, dPercentual * iCounter)
		
		DoEvents6()
		
        ' Reaching this block without a pushed code raises error 3 into TrataErro instead of
        ' popping an empty stack.
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes with no Case fall through to End Function without resetting the return value.
        Select Case oPilha.Pop
            Case 1 ' Resume da atualização da tabela BANCO_HORAS_WD 
                GoTo L1
        End Select

	End Function
	
    ''' <summary>
    ''' Adds TipoHorario to RGL_HISTORICO_HORARIO. Only when the column was added just now, it
    ''' copies each CPA_PESSOA row's TipoHorario into the history rows of that person. Returns an
    ''' empty string on completion, otherwise the tablespace or error message.
    ''' </summary>
    Function fSvcPack577() As Object
        Dim lErro As Long
        Dim sSQL As String
        Dim lPosIni As Short
        Dim lPosFim As Short
        Dim vPrompt As String
        Dim sSelect As String
        Dim sOBS As String
        Dim sMsgInfo As String
        Dim mTabela As String

        Dim iCounter As Short

        ' Of these recordsets only oTabPessoa is opened, and Fim_Funcao closes it.
        Dim oTabRelDet As ADODB.Recordset
        Dim oTabHorasSemanais As ADODB.Recordset
        Dim oTabBancoHoras As ADODB.Recordset
        Dim oTabPessoaCracha As ADODB.Recordset
        Dim oTabPessoa As ADODB.Recordset

        Dim dPercentual As Double

        Dim mAP As String
        Dim mInc As String
        Dim mFP As String
        Dim mAlt As String

        Dim mTextoColumnNotNull As String

        Dim oPilha As New Stack(Of Integer)

        On Error GoTo TrataErro

        sSQL = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 577"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '100% --- com 4 Decimais
        dPercentual = 10000 / 100

        ' As in the update before, dPercentual is 100 and the one ALTER reaches 100 by itself.
        iCounter = 0

        oProg.CR_SetProgresso("Verificação", dPercentual * 1)

        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vPrompt = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack577 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ''''TabelaHist_RGL59
        If Not fSeJaExisteColuna("RGL_HISTORICO_HORARIO", "TipoHorario") Then
            ' The ALTER is wrapped as table name, then mInc and mAP, the column definition and
            ' mFP, all fragments prepared by InicializaVariaveis.
            vPrompt = "Alterando RGL_HISTORICO_HORARIO"
            sSQL = "ALTER TABLE RGL_HISTORICO_HORARIO" & mInc & mAP
            sSQL = sSQL & "TipoHorario " & fTpDado(3, 0, False, 2)
            sSQL = sSQL & mFP
            oPilha.Push(1)
            GoTo proximo_comando
            'Resume da alteração RGL_HISTORICO_HORARIO
        Else
            ' When the column already exists the copy loop is skipped as well, so existing
            ' TipoHorario values in the history are not overwritten on a rerun.
            GoTo L1
        End If
' Reached only through resume code 1, that is, right after the ALTER has been sent.
L0:
        sSQL = "select * from CPA_PESSOA"
        ' Options 0 is passed as the third Execute argument. The recordset is walked forward once
        ' with MoveNext until EOF.
        oTabPessoa = mHdlADO.Execute(sSQL, , 0)
        Do While Not oTabPessoa.EOF
            ' Prefixing "0" keeps Val from seeing empty text. A value of 3 becomes "03" and gives
            ' 3, and an empty value gives "0" and so 0.
            sSQL = "update RGL_HISTORICO_HORARIO set TipoHorario = " & Val(0 & oTabPessoa.Fields("TipoHorario").Value)
            ' CodPessoa is appended without quotes, so every history row of that person gets the
            ' same value.
            sSQL = sSQL & (" Where codpessoa = " & oTabPessoa.Fields("CodPessoa").Value)
            mHdlADO.Execute(sSQL)
            oTabPessoa.MoveNext()
        Loop
' Also reached directly when the column already existed, so the progress bar is set to 100 in both
' cases.
L1:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack577 = ""
Fim_Funcao:
        ' oTabPessoa is Nothing when L0 was never reached, and the State test avoids closing a
        ' recordset that is not open.
        If Not oTabPessoa Is Nothing Then
            If (oTabPessoa.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then oTabPessoa.Close()
        End If
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsgInfo = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vPrompt & vbCrLf & sSQL
        If MsgBox6(sMsgInfo & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack577 = sMsgInfo
        Resume Fim_Funcao

proximo_comando:
        'Para Instrumento ....
        AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            lPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosIni Then
                lPosFim = InStr(sSQL, "(")
                mTabela = Trim(Mid(sSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        iCounter = iCounter + 1
        lErro = oProg.CR_SetProgresso(vPrompt, dPercentual * iCounter)

        DoEvents6()

        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case oPilha.Pop
            ' Returning to L0 starts the copy loop only after the ALTER has run, or after the user
            ' chose to continue past its failure.
            Case 1 ' Resume da alteração RGL_HISTORICO_HORARIO
                GoTo L0
        End Select

    End Function
    ''' <summary>
    ''' Adds crsDescricao5 to crsDescricao11 to TRN_CURSO and creates eight TRN_AVALEFIC and TRN
    ''' questionnaire tables. Each step runs only when its marker column is missing, and the steps
    ''' run in a fixed chain L0 to L9. Returns an empty string on completion, otherwise the
    ''' tablespace or error message.
    ''' </summary>
    Function fSvcPack578() As String
        Dim lErro As Long
        Dim sSQL As String
        Dim lPosIni As Short
        Dim lPosFim As Short
        Dim vPrompt As String
        Dim sSelect As String
        Dim sOBS As String
        Dim sMsgInfo As String
        Dim mTabela As String

        Dim iCounter As Short

        Dim dPercentual As Double

        Dim mAP As String
        Dim mInc As String
        Dim mFP As String
        Dim mAlt As String

        Dim mTextoColumnNotNull As String

        Dim oPilha As New Stack(Of Integer)

        On Error GoTo TrataErro

        sSQL = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 578"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '100% --- com 4 Decimais
        dPercentual = 100 / 9

        ' Each step adds 100 / 9, about 11.11. The Verificação call already shows that much before
        ' any statement runs.
        iCounter = 0

        oProg.CR_SetProgresso("Verificação", dPercentual * 1)

        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vPrompt = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack578 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'TabelaTRN_CURSO
        If Not fSeJaExisteColuna("TRN_CURSO", "crsDescricao5") Then
            ' All seven columns are added in one ALTER, but only crsDescricao5 is checked. A table
            ' that has crsDescricao5 but lacks a later column is not altered.
            vPrompt = "Alterando TRN_CURSO"
            sSQL = "ALTER TABLE TRN_CURSO" & mInc & mAP
            sSQL = sSQL & "crsDescricao5 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "crsDescricao6 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "crsDescricao7 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "crsDescricao8 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "crsDescricao9 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "crsDescricao10 " & fTpDado(10, 250, False, 3)
            ' Only this last column passes 4 as the fourth fTpDado argument, while the columns
            ' before it pass 3.
            sSQL = sSQL & "crsDescricao11 " & fTpDado(10, 250, False, 4)
            sSQL = sSQL & mFP
            oPilha.Push(1)
            GoTo proximo_comando
            'Resume da alteração_TRN_CURSO
        Else
            GoTo L0
        End If

L0:
        ' Existence is tested through the table's first key column rather than the table itself;
        ' each later CREATE follows the same pattern with its own first column.
        If Not fSeJaExisteColuna("TRN_AVALEFIC_FICHADET", "efdCodFicha") Then
            vPrompt = "Criando TRN_AVALEFIC_FICHADET"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_FICHADET ("
            sSQL = sSQL & "efdCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "efdCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICFD "
            sSQL = sSQL & "Primary Key(efdCodFicha,efdCodQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' The code pushed is one higher than the step number, and the Select Case maps code n
            ' to label L(n-1), so each step hands over to the next label.
            oPilha.Push(2)
            GoTo proximo_comando
        Else
            GoTo L1
        End If
L1:

        ' FICHAHDR is created after FICHADET, and no foreign keys are declared, so the order only
        ' affects progress and the prompt text.
        If Not fSeJaExisteColuna("TRN_AVALEFIC_FICHAHDR", "efhCodFicha") Then
            vPrompt = "Criando TRN_AVALEFIC_FICHAHDR"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_FICHAHDR ("
            sSQL = sSQL & "efhCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "efhDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "efhHabilitado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICFH "
            sSQL = sSQL & "Primary Key(efhCodFicha)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(3)
            GoTo proximo_comando
        Else
            GoTo L2
        End If
L2:
        ' Eight columns form the primary key; the six answer text columns and einColunaResposta
        ' stay outside it.
        If Not fSeJaExisteColuna("TRN_AVALEFIC_INDIV", "einCodEmpresa") Then
            vPrompt = "Criando TRN_AVALEFIC_INDIV"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_INDIV ("
            sSQL = sSQL & "einCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "einCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "einCodEmpCurso " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "einCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "einCodEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "einCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "einNroFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "einCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "einColunaResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICINDV "
            sSQL = sSQL & "Primary Key(einCodEmpresa,einCodPessoa,einCodEmpCurso,einCodCurso,einCodEvento,einCodFicha,einNroFicha,einCodQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(4)
            GoTo proximo_comando
        Else
            GoTo L3
        End If
L3:
        If Not fSeJaExisteColuna("TRN_AVALEFIC_QUESTAO", "eqsCodQuestao") Then
            vPrompt = "Criando TRN_AVALEFIC_QUESTAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_QUESTAO ("
            sSQL = sSQL & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eqsTexto " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "eqsTexto1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICQST "
            sSQL = sSQL & "Primary Key(eqsCodQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(5)
            GoTo proximo_comando
        Else
            GoTo L4
        End If
L4:
        ' This is the widest table, with ten key columns and a mix of count, percentage and text
        ' columns. A failure here still lets the later steps run if the user continues.
        If Not fSeJaExisteColuna("TRN_AVALEFIC_TABIMP", "etiNroEstacao") Then
            vPrompt = "Criando TRN_AVALEFIC_TABIMP"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_TABIMP ("
            sSQL = sSQL & "etiNroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiNroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "etiCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiCompetencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiTipo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiNroQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiCodQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiTituloColuna " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "etiFreqResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiPercentual " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiNroOrdem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICIMPR "
            sSQL = sSQL & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiCodPessoa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(6)
            GoTo proximo_comando
        Else
            GoTo L5
        End If
L5:
        If Not fSeJaExisteColuna("TRN_AVALEFIC_TPQUESTAO", "etqTipoQuestao") Then
            vPrompt = "Criando TRN_AVALEFIC_TPQUESTAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_TPQUESTAO ("
            sSQL = sSQL & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etqDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "etqTipoResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etqNroColunas " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICTPQS "
            sSQL = sSQL & "Primary Key(etqTipoQuestao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(7)
            GoTo proximo_comando
        Else
            GoTo L6
        End If

L6:
        If Not fSeJaExisteColuna("TRN_QUESTAOAVAL_GRUPO", "egrCodGrupo") Then
            vPrompt = "Criando TRN_QUESTAOAVAL_GRUPO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_QUESTAOAVAL_GRUPO ("
            sSQL = sSQL & "egrCodGrupo " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "egrDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICQGR "
            sSQL = sSQL & "Primary Key(egrCodGrupo)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(8)
            GoTo proximo_comando
        Else
            GoTo L7
        End If

L7:
        If Not fSeJaExisteColuna("TRN_TPQUESTAOAVAL_TITCOL", "etcTipoQuestao") Then
            vPrompt = "Criando TRN_TPQUESTAOAVAL_TITCOL"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_TPQUESTAOAVAL_TITCOL ("
            sSQL = sSQL & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etcNroOrdem " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etcTituloColuna " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "Constraint PK_AVALEFICTPQT "
            sSQL = sSQL & "Primary Key(etcTipoQuestao,etcNroOrdem)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Unlike the earlier steps, the jump to proximo_comando comes after the End If. The
            ' Else branch leaves through GoTo L9 first, so the jump is reached only after the
            ' push.
            oPilha.Push(9)
        Else
            GoTo L9
        End If

        GoTo proximo_comando

' Final label, reached after code 9 or when TRN_TPQUESTAOAVAL_TITCOL already has etcTipoQuestao.
L9:
        fSvcPack578 = ""

Fim_Funcao:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsgInfo = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vPrompt & vbCrLf & sSQL
        If MsgBox6(sMsgInfo & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack578 = sMsgInfo
        Resume Fim_Funcao

proximo_comando:
        'Para Instrumento ....
        AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            lPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosIni Then
                lPosFim = InStr(sSQL, "(")
                mTabela = Trim(Mid(sSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        iCounter = iCounter + 1
        ' Progress grows by dPercentual for each statement that was run, and steps that were
        ' skipped add nothing. With dPercentual at 100 / 9, all nine statements reach 100.
        lErro = oProg.CR_SetProgresso(vPrompt, dPercentual * iCounter)

        DoEvents6()

        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 9 leads to L9 and the end of the chain. The other codes resume at the check that
        ' follows the step which pushed them.
        Select Case oPilha.Pop
            Case 1 ' Resume da alteração_TRN_CURSO
                GoTo L0
            Case 2 ' Resume da criação TRN_AVALEFIC_FICHADET
                GoTo L1
            Case 3 ' Resume da criação TRN_AVALEFIC_FICHAHDR
                GoTo L2
            Case 4 ' Resume da criação TRN_AVALEFIC_INDIV
                GoTo L3
            Case 5 ' Resume da criação TRN_AVALEFIC_QUESTAO
                GoTo L4
            Case 6 ' Resume da criação TRN_AVALEFIC_TABIMP
                GoTo L5
            Case 7 ' Resume da criação TRN_AVALEFIC_TPQUESTAO 
                GoTo L6
            Case 8 ' Resume da criação TRN_QUESTAOAVAL_GRUPO
                GoTo L7
            Case 9 ' Resume da criação TRN_TPQUESTAOAVAL_TITCOL
                GoTo L9
        End Select

    End Function


End Module
