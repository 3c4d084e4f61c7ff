' Applies one batch of database schema upgrades and then stamps a version row in DB_VERSAO. Each
' step first checks whether a table or column already exists, and only builds a DDL statement in
' sSQL when it is missing. It then pushes a numbered return marker onto pilhaGoSub and jumps to
' the shared Atualizacao block. That block executes the statement, advances the progress display,
' pops the marker and jumps to the following step. The function returns an empty string on
' success, or an error message when the user stops the run or another batch fails.
Imports VBLibrary.VB6Methods

Partial Module Pack2
	Function fSvcPack21() As String
		' Holds one return marker per pending jump to Atualizacao, imitating GoSub/Return. Each
		' step pushes exactly one marker before jumping, so the stack is normally empty or holds
		' one item.
		Dim pilhaGoSub As New Stack(Of Integer)
		On Error GoTo TratarErro
		
		'** Variáves para montar DDL
		Dim sSQL As String = ""
		Dim sProcesso As String = ""
		
		Dim iPos, i As Short
		Dim sTablename As String = ""
		Dim sMsgErro As String = ""
		
		'** Variáveis para montar "INSERT" e "CREATE"
		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		
		oProg.CR_iAtivaGlobal = False
		oProg.CR_iPermiteInterromper = False
		oProg.CR_iTituloJanela = "Atualização #21"
		oProg.CR_iTituloProcesso = "Atualizando tabelas..."
		
		' Each executed statement adds iTotalStep (10) percent to the progress bar. The check
		' stage starts at 10, and the first executed statement reports 10 again because iCount is
		' 1.
		Dim iCount As Short, iTotalStep As Double
		iTotalStep = 10
		iCount = 0
		Call oProg.CR_SetProgresso("Verificação", 1 * iTotalStep)
		DoEvents6()
		
		'** Checa se o usuário passou o Tablespace, caso back-end ORACLE
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			' gfTSStatus is read after the modal dialog closes, so the dialog is expected to set
			' it. False stops the whole batch before any DDL runs, and the progress window is
			' still closed.
			If gfTSStatus = False Then
				fSvcPack21 = "Tablespaces não informadas!"
				Call oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' sInc, sAP and sFP are filled by reference here and used to wrap every ALTER column list
		' below. They must be initialised before the first ALTER is built.
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		'** 5.5 / BD vs. 36 / Inclusão de campos para indicar se o funcionário possui carro
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuPossuiCarro") = False Then
			sProcesso = "Alterando PESSOA_FUNC"
			' All four columns go into one ALTER statement, so they are added or fail together.
			' The existence check looks only at pfuPossuiCarro.
			sSQL = "ALTER TABLE " & "PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuPossuiCarro " & fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pfuDtInicioCarro " & fTpDado(8, 10, False, 3)
			sSQL = sSQL & "pfuDtFimCarro " & fTpDado(8, 10, False, 3)
			sSQL = sSQL & "pfuValorReembolsoCarro " & fTpDado(7, 0, False, 4)
			sSQL = sSQL & sFP
			' The marker pushed decides where control resumes after execution: marker n returns to
			' ProxPasso_0n. Any new step needs its own marker and a matching Case in the dispatch
			' at the end.
			pilhaGoSub.Push(1)
			GoTo Atualizacao
		End If
		
		' ** 5.6 / BD vs. 37 / Adicionar campo na tabela PESSOA_PESS, para exibição da senha temporária no acesso inicial
ProxPasso_01: 
		If fSeJaExisteColuna("PESSOA_PESS", "pesUserPwdTemp") = False Then
			sProcesso = "Alterando PESSOA_PESS"
			sSQL = "ALTER TABLE " & "PESSOA_PESS" & sInc & sAP
			sSQL = sSQL & "pesUserPwdTemp " & fTpDado(10, 25, False, 4)
			sSQL = sSQL & sFP
			pilhaGoSub.Push(2)
			GoTo Atualizacao
		End If
		
ProxPasso_02: 
		If fSeJaExisteTabela("SAU_CIPA_GRUPO") = False Then
			sProcesso = "Criando SAU_CIPA_GRUPO"
			' On back end 1 the primary key index and the table are placed in the tablespaces
			' collected earlier. On every other back end the column list is simply closed.
			sSQL = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_GRUPO ("
			sSQL = sSQL & "grpCodCNAE " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "grpDescricao " & fTpDado(10, 250, False, 0)
			sSQL = sSQL & "grpCodGrupo " & fTpDado(10, 10, False, 0)
			sSQL = sSQL & "Constraint PK_CIGRUPO "
			sSQL = sSQL & "Primary Key(grpCodCNAE)"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(3)
			GoTo Atualizacao
		End If
		
ProxPasso_03: 
		If fSeJaExisteTabela("SAU_CIPA_DIMEN") = False Then
			sProcesso = "Criando SAU_CIPA_DIMEN"
			sSQL = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_DIMEN ("
			sSQL = sSQL & "dimCodGrupo " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "dimNroFaixa " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "dimFaixaIni " & fTpDado(4, 0, False, 0)
			sSQL = sSQL & "dimFaixaFim " & fTpDado(4, 0, False, 0)
			sSQL = sSQL & "dimNroEfetivo " & fTpDado(4, 0, False, 0)
			sSQL = sSQL & "dimNroSuplente " & fTpDado(4, 0, False, 0)
			sSQL = sSQL & "dimNroGrupoFaixa " & fTpDado(4, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CIDIMEN "
			sSQL = sSQL & "Primary Key(dimCodGrupo, dimNroFaixa )"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(4)
			GoTo Atualizacao
		End If
		
ProxPasso_04: 
		If fSeJaExisteColuna("DEPENDENTE", "depIdFalecimento") = False Then
			sProcesso = "Alterando DEPENDENTE"
			sSQL = "ALTER TABLE " & "DEPENDENTE" & sInc & sAP
			sSQL = sSQL & "depIdFalecimento " & fTpDado(3, 0, False, 3)
			sSQL = sSQL & "depDtFalecimento " & fTpDado(8, 0, False, 4)
			sSQL = sSQL & sFP
			sSQL = sSQL & ""
			pilhaGoSub.Push(5)
			GoTo Atualizacao
		End If
		
ProxPasso_05: 
		' ** 5.10 / BD vs. 38 / Inclusão do campo Status
		If fSeJaExisteTabela("RGL_HISTORICO_HORARIO") = True Then
			If fSeJaExisteColuna("RGL_HISTORICO_HORARIO", "Status") = False Then
				sProcesso = "Alterando RGL_HISTORICO_HORARIO"
				sSQL = "ALTER TABLE " & "RGL_HISTORICO_HORARIO" & sInc & sAP
				sSQL = sSQL & "Status " & fTpDado(3, 0, False, 4)
				sSQL = sSQL & sFP
				sSQL = sSQL & ""
				pilhaGoSub.Push(6)
				GoTo Atualizacao
			End If
		End If
		
		'** 5.1 / BD vs. 39 / Inclusão de um campo com a validade do curso/certificação
ProxPasso_06: 
		If fSeJaExisteColuna("TRN_CURSO", "crsValidade") = False Then
			sProcesso = "Alterando TRN_CURSO"
			sSQL = "ALTER TABLE " & "TRN_CURSO" & sInc & sAP
			sSQL = sSQL & "crsValidade " & fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			pilhaGoSub.Push(7)
			GoTo Atualizacao
		End If
		
ProxPasso_07: 
		If fSeJaExisteTabela("CES_QL_EXISTENTE_DET_ENC") = False Then
			sProcesso = "Criando CES_QL_EXISTENTE_DET_ENC"
			sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_EXISTENTE_DET_ENC ("
			' The three CES_QL_*_DET_ENC tables share the same ten-column primary key. The
			' temporary table has one extra value column, ValorEncargoPlanejados.
			sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "NroFilial " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
			sSQL = sSQL & "TipoPessoa " & fTpDado(10, 2, True, 0)
			sSQL = sSQL & "CodEmpresacargo " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodCargo " & fTpDado(10, 8, True, 0)
			sSQL = sSQL & "Origem " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEncargo " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "ValorEncargo " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PK_QL_REAL_DET "
			sSQL = sSQL & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(8)
			GoTo Atualizacao
		End If
		
ProxPasso_08: 
		If fSeJaExisteTabela("CES_QL_PLANEJADO_DET_ENC") = False Then
			sProcesso = "Criando CES_QL_PLANEJADO_DET_ENC"
			sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_PLANEJADO_DET_ENC ("
			sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "NroFilial " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
			sSQL = sSQL & "TipoPessoa " & fTpDado(10, 2, True, 0)
			sSQL = sSQL & "CodEmpresacargo " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodCargo " & fTpDado(10, 8, True, 0)
			sSQL = sSQL & "Origem " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEncargo " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "ValorEncargo " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PK_QL_PLANEJ_DET "
			sSQL = sSQL & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(9)
			GoTo Atualizacao
		End If
		
ProxPasso_09: 
		If fSeJaExisteTabela("CES_QL_TEMPORARIO_DET_ENC") = False Then
			sProcesso = "Criando CES_QL_TEMPORARIO_DET_ENC"
			sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_TEMPORARIO_DET_ENC ("
			sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "NroFilial " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEmpresaLotacao " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
			sSQL = sSQL & "TipoPessoa " & fTpDado(10, 2, True, 0)
			sSQL = sSQL & "CodEmpresacargo " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "CodCargo " & fTpDado(10, 8, True, 0)
			sSQL = sSQL & "Origem " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodEncargo " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "ValorEncargo " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "ValorEncargoPlanejados " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PL_QL_TEMP_DET "
			sSQL = sSQL & "Primary Key(Competencia, CodEmpresa, NroFilial, CodEmpresaLotacao, CodLotacao, TipoPessoa, CodEmpresacargo, CodCargo, Origem, CodEncargo)"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(10)
			GoTo Atualizacao
		End If
		
ProxPasso_10: 
		If fSeJaExisteColuna("CRL_OUTRA_EXPERIENCIA", "Status") = False Then
			sProcesso = "Alterando CRL_OUTRA_EXPERIENCIA"
			sSQL = "ALTER TABLE " & "CRL_OUTRA_EXPERIENCIA" & sInc & sAP
			sSQL = sSQL & "Status " & fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			pilhaGoSub.Push(11)
			GoTo Atualizacao
		End If
		
ProxPasso_11: 
		' ** 5.4 / BD vs. 40 / Inclusão de um campo para armazenar o CODIGO ALTERNATIVO
		If fSeJaExisteTabela("FIN_SERIEPAGTO") = True Then
			If fSeJaExisteColuna("FIN_SERIEPAGTO", "CodAlternativo") = False Then
				sProcesso = "Alterando FIN_SERIEPAGTO"
				sSQL = "ALTER TABLE " & "FIN_SERIEPAGTO" & sInc & sAP
				sSQL = sSQL & "CodAlternativo " & fTpDado(10, 50, False, 4)
				sSQL = sSQL & sFP
				pilhaGoSub.Push(12)
				GoTo Atualizacao
			End If
		End If
		
ProxPasso_12: 
		If fSeJaExisteTabela("SAU_CIPA_COLABORADORES") = False Then
			sProcesso = "Criando SAU_CIPA_COLABORADORES"
			sSQL = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_COLABORADORES ("
			sSQL = sSQL & "cclCodEmpresa " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "cclCodCIPA " & fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cclCodPessoa " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Constraint PK_CICOLAB "
			sSQL = sSQL & "Primary Key(cclCodEmpresa, cclCodCIPA, cclCodPessoa )"
			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
			Else 
				sSQL = sSQL & ")"
			End If
			pilhaGoSub.Push(13)
			GoTo Atualizacao
		End If
		
ProxPasso_13: 
		' Another upgrade batch runs before the version is stamped. Any non-empty message it
		' returns skips the version update and ends this batch with that message as its result.
		fSvcPack21 = fSvcPack669()
		If fSvcPack21 <> "" Then GoTo TerminarIt
		' ** Atualiza a versão...
		sProcesso = "Alterando DB_VERSAO"
		' The existing row for this version is deleted before the insert, so running the batch
		' again leaves a single row rather than a duplicate or a key error.
		sSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP21'"
		pilhaGoSub.Push(14)
		GoTo Atualizacao
		
' Marker 14 resumes here, because no ProxPasso_14 label exists.
ProxPasso_15: 
		sSQL = "INSERT INTO DB_VERSAO VALUES("
		' The current date is first written as dd/mm/yyyy text. oLib.CR_fFormatDataEdit then turns
		' it into a literal for the back end selected by mClasseBD.
		sSQL = sSQL & "'7770SP21'," & oLib.CR_fFormatDataEdit(Format6(Today(), "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
		pilhaGoSub.Push(15)
		GoTo Atualizacao
		
TrataProximo: 
		Call oProg.CR_SetProgresso("Setando Versão", 100)
		
		fSvcPack21 = ""
TerminarIt: 
		
		'** Termina
		Call oProg.CR_Termina()
		Exit Function
		
TratarErro: 
		' The message combines the error number, the error text, the current step description and
		' the failing SQL. The same text is returned to the caller if the user declines to
		' continue.
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
		If MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			' On Yes, execution resumes at the statement after the one that raised. For a failed
			' Execute, that means the step's marker is still popped and the batch moves on to the
			' next step.
			Resume Next
		End If
		fSvcPack21 = sMsgErro
		' On No, the error text becomes the result and control jumps to TerminarIt. That closes
		' the progress window without stamping the version.
		Resume TerminarIt
		
		'** Executa o comando montado
Atualizacao: 
		' The statement goes through AtualizaPostgres before it is executed on mHdlADO, so both
		' receive the same SQL text.
		Call AtualizaPostgres(sSQL)
		mHdlADO.Execute(sSQL)
		
		' When mClasseBD is 0, the name of a table just created is passed to sSetPermiteStrNula.
		' It is taken between the end of the CREATE ... TABLE prefix and the first parenthesis.
		If mClasseBD = 0 Then
			' ALTER, DELETE and INSERT statements do not contain this CREATE prefix, so InStr
			' returns 0 for them and only newly created tables reach sSetPermiteStrNula.
			iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
			If iPos <> 0 Then
				i = InStr(sSQL, "(")
				iPos = iPos + Len("CREATE " & mTableComplemento & " TABLE")
				' The table name is trimmed because the SQL has a space after the prefix and
				' before the parenthesis. For example, " SAU_CIPA_GRUPO " becomes
				' "SAU_CIPA_GRUPO".
				sTablename = Trim(Mid(sSQL, iPos, i - iPos))
				sSetPermiteStrNula(sTablename)
			End If
		End If
		
		' ** Soma um passo
		iCount = iCount + 1
		
		' Progress is capped at 100. For example, twelve executed statements would give 12 × 10 =
		' 120, which is reported as 100.
		iPos = oProg.CR_SetProgresso(sProcesso, If(iCount * iTotalStep > 100, 100, iCount * iTotalStep))
		DoEvents6()
		
ProxPasso_0: 
		' Error 3 is raised when there is no marker to return to. This routes control into
		' TratarErro, the same way a Return without GoSub is reported.
		If pilhaGoSub.Count = 0 Then
			Err.Raise(3)
		End If
		' Markers 1 to 13 map one-to-one to ProxPasso_01 to ProxPasso_13. Marker 14 follows the
		' DELETE into the INSERT, and marker 15 follows the INSERT to the final progress update.
		Select Case pilhaGoSub.Pop()
			Case 1
				GoTo ProxPasso_01
			Case 2
				GoTo ProxPasso_02
			Case 3
				GoTo ProxPasso_03
			Case 4
				GoTo ProxPasso_04
			Case 5
				GoTo ProxPasso_05
			Case 6
				GoTo ProxPasso_06
			Case 7
				GoTo ProxPasso_07
			Case 8
				GoTo ProxPasso_08
			Case 9
				GoTo ProxPasso_09
			Case 10
				GoTo ProxPasso_10
			Case 11
				GoTo ProxPasso_11
			Case 12
				GoTo ProxPasso_12
			Case 13
				GoTo ProxPasso_13
			Case 14
				GoTo ProxPasso_15
			Case 15
				GoTo TrataProximo
		End Select
		Exit Function
	End Function
End Module
