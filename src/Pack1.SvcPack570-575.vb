' Database upgrade steps 570 through 575, each a function that returns an empty string on success
' or an error text. Each one sets up the shared progress window oProg. When mClasseBD is 1 and
' gsTSDADOS or gsTSINDEX is blank, it asks for tablespaces through the modal SPTablespace form,
' then calls InicializaVariaveis. Only 570 and 571 change the schema, and each of their steps
' first checks the catalog with fSeJaExisteTabela or fSeJaExisteColuna, so a rerun skips objects
' already there. A step builds its DDL in wSQL, pushes its own number on a local stack and jumps
' to the shared proximo_passo block, which runs the SQL, advances progress and pops the number to
' jump back to the label after that step.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module Pack1
	
	''' <summary>
	''' Adds two tables and two RES_PROC_SELETIVO columns, each only when missing. Returns "" on
	''' success, the tablespace message when gfTSStatus stays False after the form, or the error
	''' text when the user stops after a failure.
	''' </summary>
	Function fSvcPack570() As String
		
		' Return stack for the GoTo-based subroutine: a step pushes the label number to come back
		' to, and proximo_passo pops it. Each step pushes once and each pass through proximo_passo
		' pops once, so the stack never holds more than one entry.
		Dim pilha567 As Stack(Of Integer) = New Stack(Of Integer)
		
		' Every runtime error below, including a failed Execute, lands in Trata_Erro.
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wInicio As Short
		Dim wFim As Short
		Dim wProcesso As String
		Dim wSQL As String
		Dim wTabTemp As String
		Dim mContador As Short
		Dim mPercentual As Double
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 570"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' Four steps share the bar at 100 / 4 = 25 each, so running all four reports 25, 50, 75
		' and 100. Skipped steps are not counted, so if CES_QL_VAGA already exists the last value
		' shown is 75.
		mPercentual = 100 / 4
		mContador = 0
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", (mPercentual * 1))
		DoEvents6()
		
		' Only mClasseBD 1 uses TABLESPACE clauses. The form is shown modally and gfTSStatus
		' reports whether tablespaces were supplied; if they were not, the update stops before any
		' DDL.
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack570 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		' mInc, mAP and mFP frame the ALTER TABLE column lists below: table name, then mInc & mAP,
		' then the column definitions, then mFP.
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		'Projeto questões laboral - Pendência 216 - Criar tabela de requisição de vagas
		If Not fSeJaExisteTabela("CES_QL_VAGA") Then
			wProcesso = "Criando CES_QL_VAGA"
			wSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_VAGA ("
			' The third argument is True only for CodEmpresa and NroVaga, the primary-key columns;
			' the fourth argument is 0 for every column of a new table.
			wSQL = wSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			wSQL = wSQL & "NroVaga " & fTpDado(4, 0, True, 0)
			wSQL = wSQL & "CodEmpLotacao " & fTpDado(10, 3, False, 0)
			wSQL = wSQL & "CodLotacao " & fTpDado(10, 17, False, 0)
			wSQL = wSQL & "TipoPessoa " & fTpDado(10, 2, False, 0)
			wSQL = wSQL & "CodEmpCargo " & fTpDado(10, 3, False, 0)
			wSQL = wSQL & "CodCargo " & fTpDado(10, 8, False, 0)
			wSQL = wSQL & "NroFilial " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "CompetenciaCriacao " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "DataCriacao " & fTpDado(8, 0, False, 0)
			wSQL = wSQL & "Descricao1Vaga " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Descricao2Vaga " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Descricao3Vaga " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Descricao4Vaga " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Desabilitada " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "CompetDesabilitacao " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "DataDesabilitacao " & fTpDado(8, 0, False, 0)
			wSQL = wSQL & "Situacao " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "DataAprovacao " & fTpDado(8, 0, False, 0)
			wSQL = wSQL & "CodAprovador " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "Ocupada " & fTpDado(3, 0, False, 0)
			' The constraint text follows the last column directly, so each fTpDado fragment must
			' supply its own separator for the statement to be valid.
			wSQL = wSQL & "Constraint PK_QLVAGA "
			wSQL = wSQL & "Primary Key(CodEmpresa, NroVaga)"
			' For mClasseBD 1 the key index and the table go to the tablespaces gathered above;
			' otherwise the statement just closes the column list.
			If mClasseBD = 1 Then
				wSQL = wSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				wSQL = wSQL & ") TABLESPACE " & gsTSDADOS
			Else
				wSQL = wSQL & ")"
			End If
			' Return point 1 means execution continues at Proximo_Passo_1 after proximo_passo has
			' run this SQL.
			pilha567.Push(1)
			GoTo proximo_passo
		End If
		
' Reached either after step 1 ran or straight through when CES_QL_VAGA already exists.
Proximo_Passo_1: 
		'Projeto questões laboral - Pendência 216 - Criar tabela de requisição de pessoal
		If Not fSeJaExisteTabela("CES_QL_REQUISICAO_PESSOAL") Then
			wProcesso = "Criando CES_QL_REQUISICAO_PESSOAL"
			wSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_REQUISICAO_PESSOAL ("
			' As in CES_QL_VAGA, only CodEmpresa and NroRequisicao pass True as the third
			' argument, matching the primary key below.
			wSQL = wSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			wSQL = wSQL & "NroRequisicao " & fTpDado(4, 0, True, 0)
			wSQL = wSQL & "DataInclusao " & fTpDado(8, 0, False, 0)
			wSQL = wSQL & "TipoRequisicao " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "TipoSubstituicao " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "CodPessoaSubstituido " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "Justificativa1 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Justificativa2 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Justificativa3 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "Justificativa4 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "NroVaga " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "OrigemRequisicao " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "CodRequisitante " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "Turno " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "TipoSalario " & fTpDado(10, 1, False, 0)
			wSQL = wSQL & "Salario " & fTpDado(7, 0, False, 0)
			wSQL = wSQL & "CodHorario " & fTpDado(10, 8, False, 0)
			wSQL = wSQL & "ObservacaoRequis1 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoRequis2 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoRequis3 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoRequis4 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "CodAprovador " & fTpDado(4, 0, False, 0)
			wSQL = wSQL & "DataAprovacao " & fTpDado(8, 0, False, 0)
			wSQL = wSQL & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
			wSQL = wSQL & "CodEmpProcSeletivo " & fTpDado(10, 3, False, 0)
			wSQL = wSQL & "CodProcSeletivo " & fTpDado(10, 8, False, 0)
			wSQL = wSQL & "Situacao " & fTpDado(3, 0, False, 0)
			wSQL = wSQL & "Constraint PK_QLREQPESS "
			wSQL = wSQL & "Primary Key(CodEmpresa, NroRequisicao)"
			If mClasseBD = 1 Then
				wSQL = wSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				wSQL = wSQL & ") TABLESPACE " & gsTSDADOS
			Else
				wSQL = wSQL & ")"
			End If
			pilha567.Push(2)
			GoTo proximo_passo
		End If
		
Proximo_Passo_2: 
		'Projeto questões laboral - Pendência 216 - Inserir coluna pslVincRequisVaga na tabela RES_PROC_SELETIVO
		If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslVincRequisVaga") Then
			wProcesso = "Alterando RES_PROC_SELETIVO"
			' Adds one column to an existing table; here the fourth fTpDado argument is 2, where
			' the columns inside CREATE TABLE use 0.
			wSQL = "ALTER TABLE RES_PROC_SELETIVO" & mInc & mAP
			wSQL = wSQL & "pslVincRequisVaga " & fTpDado(3, 0, False, 2)
			wSQL = wSQL & mFP
			pilha567.Push(3)
			GoTo proximo_passo
		End If
		
Proximo_Passo_3: 
		'Projeto questões laboral - Pendência 216
		If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslCodPessoaConsResp") Then
			wProcesso = "Alterando RES_PROC_SELETIVO"
			wSQL = "ALTER TABLE RES_PROC_SELETIVO" & mInc & mAP
			wSQL = wSQL & "pslCodPessoaConsResp " & fTpDado(4, 0, False, 2)
			wSQL = wSQL & mFP
			pilha567.Push(4)
			GoTo proximo_passo
		End If
' Reached once every step has either run or been skipped.
Proximo_Passo_4: 
		
		fSvcPack570 = ""
		
' Both the normal end and the error handler's Resume target close the progress window here.
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		' The message holds the error number, the description, the current step name and the SQL
		' text, so the user can see which statement failed.
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso & vbNewLine & wSQL
		' Yes resumes at the statement after the failing one. After a failed Execute that is the
		' mClasseBD check in proximo_passo, so the step is still counted and the stack still
		' returns to the next label. No returns the message and leaves through SAIDA.
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack570 = wMsgErro
		Resume SAIDA
		
' Shared body for every step: runs wSQL, updates progress, then jumps back to the label popped
' from pilha567.
proximo_passo: 
		AtualizaPostgres(wSQL)
		mHdlADO.Execute(wSQL)
		
		' For mClasseBD 0, the name of a newly created table is cut out of the SQL and passed to
		' sSetPermiteStrNula. ALTER statements lack the CREATE prefix, so InStr returns 0 and they
		' skip this.
		If mClasseBD = 0 Then
			
			wInicio = InStr(wSQL, "CREATE " & mTableComplemento & " TABLE")
			If wInicio Then
				wFim = InStr(wSQL, "(")
				' With the prefix found at position 1 and wFim at the first "(", Mid takes
				' everything between the prefix and that parenthesis. For "CREATE … TABLE
				' CES_QL_VAGA (", Trim then leaves "CES_QL_VAGA".
				wTabTemp = Trim(Mid(wSQL, wInicio + Len("CREATE " & mTableComplemento & " TABLE"), wFim - wInicio - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(wTabTemp)
			End If
		End If
		
		mContador = mContador + 1
		
		' wInicio is reused only to take CR_SetProgresso's return value; the third executed step,
		' for example, reports 3 * 25 = 75.
		wInicio = oProg.CR_SetProgresso(wProcesso, mContador * mPercentual)
		
		DoEvents6()
		
		' An empty stack means proximo_passo was entered without a return point. Error 3 is the
		' runtime's "Return without GoSub" error, and it is handled by Trata_Erro.
		If pilha567.Count = 0 Then
			Err.Raise(3)
		End If
		
		' Pop leaves the stack empty, so the next step starts clean.
		Select Case pilha567.Pop()
			Case 1
				GoTo Proximo_Passo_1
			Case 2
				GoTo Proximo_Passo_2
			Case 3
				GoTo Proximo_Passo_3
			Case 4
				GoTo Proximo_Passo_4
		End Select
		
	End Function
	
	''' <summary>
	''' Adds seven description columns to TRN_CURSO in a single ALTER statement, using the same
	''' return-stack scheme as fSvcPack570 with one return point.
	''' </summary>
	Function fSvcPack571() As String
		
		Dim pilha568 As Stack(Of Integer) = New Stack(Of Integer)
		
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wInicio As Short
		Dim wFim As Short
		Dim wProcesso As String
		Dim wSQL As String
		Dim wTabTemp As String
		Dim mContador As Short
		Dim mPercentual As Double
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 571"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' A single step takes the whole bar: the check already shows 100, and the step sets 1 *
		' 100.
		mPercentual = 100
		mContador = 0
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", (mPercentual * 1))
		DoEvents6()
		
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack571 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		'Projeto questões laboral - Deve se inserir as 7 novas descrições ao cadastro de curso.
		If Not fSeJaExisteColuna("TRN_CURSO", "crsDescricao5") Then
			wProcesso = "Alterando TRN_CURSO"
			wSQL = "ALTER TABLE TRN_CURSO" & mInc & mAP
			wSQL = wSQL & "crsDescricao5 " & fTpDado(10, 250, False, 3)
			wSQL = wSQL & "crsDescricao6 " & fTpDado(10, 250, False, 3)
			wSQL = wSQL & "crsDescricao7 " & fTpDado(10, 250, False, 3)
			wSQL = wSQL & "crsDescricao8 " & fTpDado(10, 250, False, 3)
			wSQL = wSQL & "crsDescricao9 " & fTpDado(10, 250, False, 3)
			wSQL = wSQL & "crsDescricao10 " & fTpDado(10, 250, False, 3)
			' The last column gets 4 as its fourth argument while the others get 3; keep that
			' pattern when adding a column to this list.
			wSQL = wSQL & "crsDescricao11 " & fTpDado(10, 250, False, 4)
			wSQL = wSQL & mFP
			pilha568.Push(1)
			GoTo proximo_passo
		End If
		
Proximo_Passo_1: 
		
		fSvcPack571 = ""
		
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso & vbNewLine & wSQL
		' Yes resumes after the failing statement as in fSvcPack570; No returns the message
		' through SAIDA.
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack571 = wMsgErro
		Resume SAIDA
		
proximo_passo: 
		AtualizaPostgres(wSQL)
		mHdlADO.Execute(wSQL)
		
		' Only CREATE statements reach sSetPermiteStrNula, so this step's ALTER never matches.
		If mClasseBD = 0 Then
			wInicio = InStr(wSQL, "CREATE " & mTableComplemento & " TABLE")
			If wInicio Then
				wFim = InStr(wSQL, "(")
				wTabTemp = Trim(Mid(wSQL, wInicio + Len("CREATE " & mTableComplemento & " TABLE"), wFim - wInicio - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(wTabTemp)
			End If
		End If
		
		mContador = mContador + 1
		wInicio = oProg.CR_SetProgresso(wProcesso, mContador * mPercentual)
		
		DoEvents6()
		
		If pilha568.Count = 0 Then
			Err.Raise(3)
		End If
		
		' The only return point is 1, which leads straight to the success result.
		Select Case pilha568.Pop()
			Case 1
				GoTo Proximo_Passo_1
		End Select
		
	End Function
	
	''' <summary>
	''' Makes no schema change: after the progress setup, the tablespace prompt and
	''' InicializaVariaveis, it returns "".
	''' </summary>
	Function fSvcPack572() As String
		
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wInicio As Short
		Dim wFim As Short
		Dim wProcesso As String
		Dim wSQL As String
		Dim wTabTemp As String
		Dim mContador As Short
		Dim mPercentual As Double
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 572"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' The bar goes to 100 at once because no step follows.
		mPercentual = 100
		mContador = 0
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", (mPercentual * 1))
		DoEvents6()
		
		' The tablespace prompt still runs, so with mClasseBD 1 and blank tablespaces the user is
		' asked even though no DDL follows.
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack572 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		fSvcPack572 = ""
		
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso & vbNewLine & wSQL
		' Yes continues after the failing statement, so it can still reach the "" result; No
		' returns the message.
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack572 = wMsgErro
		Resume SAIDA
		
proximo_passo: 
		AtualizaPostgres(wSQL)
		mHdlADO.Execute(wSQL)
		
		If mClasseBD = 0 Then
			wInicio = InStr(wSQL, "CREATE " & mTableComplemento & " TABLE")
			If wInicio Then
				wFim = InStr(wSQL, "(")
				wTabTemp = Trim(Mid(wSQL, wInicio + Len("CREATE " & mTableComplemento & " TABLE"), wFim - wInicio - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(wTabTemp)
			End If
		End If
		
		mContador = mContador + 1
		wInicio = oProg.CR_SetProgresso(wProcesso, mContador * mPercentual)
		
		DoEvents6()
		
		Err.Raise(3)
		
	End Function
	
	''' <summary>
	''' Upgrade 573: the project keeps no record of any DDL for it, so, like 572, it only shows
	''' progress, checks tablespaces and returns "".
	''' </summary>
	Function fSvcPack573() As String
		
		' Any runtime error up to Exit Function is reported through Trata_Erro.
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wProcesso As String
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 573"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", 100)
		DoEvents6()
		
		' Same prompt as the other upgrades; returning early here keeps "" from being reported
		' when tablespaces were not supplied.
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack573 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		fSvcPack573 = ""
		
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		' No SQL runs in this function, so the message carries only the error and the step name.
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso
		' Yes continues after the failing statement; No returns the message and leaves through
		' SAIDA.
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack573 = wMsgErro
		Resume SAIDA
		
	End Function
	
	''' <summary>
	''' Upgrade 574: the project keeps no record of any DDL for it, so, like 572, it only shows
	''' progress, checks tablespaces and returns "".
	''' </summary>
	Function fSvcPack574() As String
		
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wProcesso As String
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 574"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", 100)
		DoEvents6()
		
		' The prompt still runs with mClasseBD 1 and blank tablespaces, and a False gfTSStatus
		' becomes the result.
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack574 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		fSvcPack574 = ""
		
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		' The message has no SQL part because this function runs none.
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack574 = wMsgErro
		Resume SAIDA
		
	End Function
	
	''' <summary>
	''' Upgrade 575: the project keeps no record of any DDL for it, so, like 572, it only shows
	''' progress, checks tablespaces and returns "".
	''' fSvcPack607 also runs it and takes any non-blank result as a failure.
	''' </summary>
	Function fSvcPack575() As String
		
		On Error GoTo Trata_Erro
		
		Dim wMsgErro As String
		Dim wProcesso As String
		Dim mInc As String
		Dim mAP As String
		Dim mAlt As String
		Dim mFP As String
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 575"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Inicializar processo
		oProg.CR_SetProgresso("Verificação", 100)
		DoEvents6()
		
		' A False gfTSStatus after the form makes the tablespace message the result, which is not
		' blank.
		If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			wProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack575 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
		
		fSvcPack575 = ""
		
SAIDA: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		
		' The message has no SQL part because this function runs none.
		wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & wProcesso
		' Yes continues after the failing statement; No returns the message and leaves through
		' SAIDA.
		If MsgBox6(wMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack575 = wMsgErro
		Resume SAIDA
		
	End Function
	
End Module
