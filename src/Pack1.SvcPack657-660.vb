' Database upgrade steps 657 to 660, each creating tables or adding columns only when
' fSeJaExisteTabela or fSeJaExisteColuna reports them missing, while oProg shows progress. Every
' function builds one DDL command at a time in sComando, pushes a number naming the label to
' resume at, and jumps to its own Continua block. Continua runs the command, advances progress and
' pops that number to return to the next check, so PilhaAtu stands in for a subroutine call and
' return. Errors go to TrataErro, where the user chooses to go on or stop. Each function returns
' vbNullString after reaching its end and a message text otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack1

	''' <summary>
	''' Creates four history tables in a fixed order; a table that already exists is skipped by
	''' falling through to the next check.
	''' </summary>
	Public Function fSvcPack657() As String
		Dim sComando As String
		Dim iPosTABELA, iPosAPOS As Short
		Dim sNomeObjeto As String
		Dim sNomeTabela As String
		Dim sMsgErro As String
		Dim iProc As Short
		' Progress share per executed command; multiplied by the count of commands run to get the
		' percentage.
		Dim lNumRegsProc As Double
		Dim sAlt As String
		Dim sInc As String
		Dim sAP As String
		Dim sFP As String
		' Holds the label number Continua must jump back to after running the pending command; at
		' most one entry is pending at a time.
		Dim PilhaAtu As Stack(Of Integer) = New Stack(Of Integer)
		On Error GoTo TrataErro
		sComando = ""
		With oProg
			.CR_iAtivaGlobal = False '(idem)
			.CR_iPermiteInterromper = False '(idem)
			.CR_iTituloJanela = "Atualização 657" '(idem)
			.CR_iTituloProcesso = "Atualizando tabelas..." '(idem)
		End With '(oProg)
		' 100 / 4 gives 25 per table, and the check step below already reports 25.
		lNumRegsProc = 100 / 4
		iProc = 0
		oProg.CR_SetProgresso("Verificação", lNumRegsProc * 1)
		DoEvents6()
		' Tablespace names are needed only when mClasseBD = 1, because only then do the CREATE
		' commands append tablespace clauses; if the modal form ends with gfTSStatus false,
		' nothing is created and the message is returned.
		If (mClasseBD = 1) And ((gsTSDADOS = vbNullString) Or (gsTSINDEX = vbNullString)) Then
			sNomeObjeto = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack657 = "Tablespaces não informadas!"
				GoTo Saida
			End If
		End If
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		If Not fSeJaExisteTabela("CES_LOTACAO_LOCAL_HIST") Then
			sNomeObjeto = "Criando CES_LOTACAO_LOCAL_HIST"
			' Columns are concatenated with no commas in between, so each fTpDado result must
			' carry its own separator, and the constraint clause follows the last column directly.
			sComando = "CREATE " & mTableComplemento & " TABLE CES_LOTACAO_LOCAL_HIST ("
			sComando = sComando & "cllCodEmpresa " & fTpDado(10, 3, True)
			sComando = sComando & "cllNroFilial " & fTpDado(3, 0, True)
			sComando = sComando & "cllCodLotacao " & fTpDado(10, 17, True)
			sComando = sComando & "cllCodCargo " & fTpDado(10, 8, True)
			sComando = sComando & "cllDescricaoLocal1 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal2 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal3 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal4 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal5 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal6 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal7 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal8 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDescricaoLocal9 " & fTpDado(10, 250, 0)
			sComando = sComando & "cllDataDescricao " & fTpDado(8, 10, True)
			sComando = sComando & "Constraint PK_CESLOTLOC_HI "
			sComando = sComando & "Primary Key(cllCodEmpresa,cllNroFilial,cllCodLotacao,cllCodCargo,cllDataDescricao)"
			' With mClasseBD = 1 the index tablespace goes inside the parentheses after the
			' primary key and the data tablespace after the closing parenthesis; otherwise the
			' list is only closed.
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			' Pushing 1 before the jump makes Continua come back to TabelaExiste1, the next table
			' check.
			PilhaAtu.Push(1)
			GoTo Continua
		End If
' Reached by falling through when the first table exists, or from Continua after it was created.
TabelaExiste1:
		If Not fSeJaExisteTabela("CES_CARGO_DESCRICAO_HIST") Then
			sNomeObjeto = "Criando CES_CARGO_DESCRICAO_HIST"
			sComando = "CREATE " & mTableComplemento & " TABLE CES_CARGO_DESCRICAO_HIST ("
			sComando = sComando & "CodEmpresa " & fTpDado(10, 3, True)
			sComando = sComando & "CodCargo " & fTpDado(10, 8, True)
			sComando = sComando & "DataDescricao " & fTpDado(8, 10, True)
			sComando = sComando & "DescrSumaria " & fTpDado(10, 250, 0)
			sComando = sComando & "Pontuacao " & fTpDado(3, 0, 0)
			sComando = sComando & "GrupoFatores " & fTpDado(10, 8, 0)
			sComando = sComando & "DescrSumaria1 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrSumaria2 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrSumaria3 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrRequis1 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrRequis2 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrRequis3 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrRequis4 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrSumaria4 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrSumaria5 " & fTpDado(10, 250, 0)
			sComando = sComando & "DescrSumaria6 " & fTpDado(10, 250, 0)
			sComando = sComando & "Papel " & fTpDado(10, 80, 0)
			sComando = sComando & "Constraint PK_CRG_DHIST "
			sComando = sComando & "Primary Key(CodEmpresa,CodCargo,DataDescricao)"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			PilhaAtu.Push(2)
			GoTo Continua
		End If
TabelaExiste2:
		If Not fSeJaExisteTabela("CES_CARGO_ESPECIFICACAO_HIST") Then
			sNomeObjeto = "Criando CES_CARGO_ESPECIFICACAO_HIST"
			sComando = "CREATE " & mTableComplemento & " TABLE CES_CARGO_ESPECIFICACAO_HIST ("
			sComando = sComando & "CodEmpresa " & fTpDado(10, 3, True)
			sComando = sComando & "CodCargo " & fTpDado(10, 8, True)
			sComando = sComando & "CodGrupoFator " & fTpDado(10, 8, True)
			sComando = sComando & "CodFator " & fTpDado(10, 8, True)
			sComando = sComando & "NroGrau " & fTpDado(3, 0, 0)
			sComando = sComando & "PesoFator " & fTpDado(3, 0, 0)
			sComando = sComando & "NroPontosGrau " & fTpDado(3, 0, 0)
			sComando = sComando & "Exigivel " & fTpDado(3, 0, 0)
			sComando = sComando & "GapAceito " & fTpDado(3, 0, 0)
			sComando = sComando & "DataDescricao " & fTpDado(8, 10, True)
			sComando = sComando & "Constraint PK_CRG_ESP_HIST "
			sComando = sComando & "Primary Key(CodEmpresa,CodCargo,CodGrupoFator,CodFator,DataDescricao)"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			PilhaAtu.Push(3)
			GoTo Continua
		End If
TabelaExiste3:
		If Not fSeJaExisteTabela("CES_CARGO_DESCR_DET_HIST") Then
			sNomeObjeto = "Criando CES_CARGO_DESCR_DET_HIST"
			sComando = "CREATE " & mTableComplemento & " TABLE CES_CARGO_DESCR_DET_HIST ("
			sComando = sComando & "CodEmpresa " & fTpDado(10, 3, True)
			sComando = sComando & "CodCargo " & fTpDado(10, 8, True)
			sComando = sComando & "NroSegmento " & fTpDado(3, 0, True)
			sComando = sComando & "TextoSegmento " & fTpDado(10, 250, 0)
			sComando = sComando & "DataDescricao " & fTpDado(8, 10, True)
			sComando = sComando & "Constraint PK_CRG_D_DHIST "
			sComando = sComando & "Primary Key(CodEmpresa,CodCargo,NroSegmento, DataDescricao)"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			' The last table resumes at TabelaExiste4 whether it was created here or already
			' existed.
			PilhaAtu.Push(4)
		Else
			GoTo TabelaExiste4
		End If
		GoTo Continua
TabelaExiste4:
		' An empty result tells the caller every step finished.
		fSvcPack657 = vbNullString
Saida:
		oProg.CR_Termina()
		'Fim Procedimento
		Exit Function
' Resume Next continues at the statement after the one that raised, so a failed Execute still runs
' the progress and pop steps and the upgrade goes on to the next check; answering No returns the
' message and closes progress through Saida.
TrataErro:
		' Message is "(number)-description", then the step name and the command on separate lines,
		' so the user sees the exact DDL that failed.
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeObjeto & vbCrLf & sComando
		If MsgBox6(sMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			Resume Next
		Else
			fSvcPack657 = sMsgErro
			Resume Saida
		End If
Continua:
		' Shared by every step: the command is passed to AtualizaPostgres and then executed on the
		' mHdlADO connection.
		Call AtualizaPostgres(sComando)
		mHdlADO.Execute(sComando)
		' For ALTER commands InStr finds no CREATE prefix and returns 0, so only newly created
		' tables reach sSetPermiteStrNula.
		If CRRotinas.mClasseBD = 0 Then 'Retirar Oracle
			iPosTABELA = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If iPosTABELA Then
				iPosAPOS = InStr(sComando, "(")
				' The table name lies between the end of the CREATE prefix and the first "(", e.g.
				' for "CREATE <prefix> TABLE SAU_CIPA_GRUPO (", the span after the prefix is "
				' SAU_CIPA_GRUPO " and Trim leaves "SAU_CIPA_GRUPO".
				sNomeTabela = Trim(Mid(sComando, iPosTABELA + Len("CREATE " & mTableComplemento & " TABLE"), iPosAPOS - iPosTABELA - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		iProc = iProc + 1
		' Progress rises by a quarter for each command run. For example, the fourth table created
		' sets it to 100.
		iPosTABELA = oProg.CR_SetProgresso(sNomeObjeto, iProc * lNumRegsProc)
		DoEvents6()
		' An empty stack means Continua was reached with no return point, and raising error 3
		' sends that case to TrataErro.
		If PilhaAtu.Count = 0 Then Err.Raise(3)
		' The popped number picks the label to resume at, each one being the check after the step
		' just executed.
		Select Case PilhaAtu.Pop
			Case 1
				GoTo TabelaExiste1
			Case 2
				GoTo TabelaExiste2
			Case 3
				GoTo TabelaExiste3
			Case 4
				GoTo TabelaExiste4
		End Select
		'Fim Procedimento
		Exit Function

	End Function

	''' <summary>
	''' Creates three CIPA tables in order, with the same push-and-jump flow as fSvcPack657;
	''' refusing tablespaces closes progress and exits directly rather than through Saida.
	''' </summary>
	Public Function fSvcPack659() As String
		Dim sComando As String
		Dim iPosTABELA, iPosAPOS As Short
		Dim sNomeObjeto As String
		Dim sNomeTabela As String
		Dim sMsgErro As String
		Dim iProc As Short
		Dim lNumRegsProc As Double
		Dim sAlt As String
		Dim sInc As String
		Dim sAP As String
		Dim sFP As String
		Dim PilhaAtu As Stack(Of Integer) = New Stack(Of Integer)
		On Error GoTo TrataErro
		sComando = ""
		With oProg
			.CR_iAtivaGlobal = False '(idem)
			.CR_iPermiteInterromper = False '(idem)
			.CR_iTituloJanela = "Atualização 659" '(idem)
			.CR_iTituloProcesso = "Atualizando tabelas..." '(idem)
		End With '(oProg)
		' 100 / 3 is about 33.33, so after the third table 3 * 33.33 reaches about 100.
		lNumRegsProc = 100 / 3
		iProc = 0
		' The check step already shows one share, about 33.33.
		oProg.CR_SetProgresso("Verificação", lNumRegsProc * 1)
		DoEvents6()
		If (mClasseBD = 1) And ((gsTSDADOS = vbNullString) Or (gsTSINDEX = vbNullString)) Then
			sNomeObjeto = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack659 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		If Not fSeJaExisteTabela("SAU_CIPA_GRUPO") Then
			sNomeObjeto = "Criando SAU_CIPA_GRUPO"
			sComando = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_GRUPO ("
			sComando = sComando & "grpCodCNAE " & fTpDado(10, 10, True)
			sComando = sComando & "grpDescricao " & fTpDado(10, 250, 0)
			sComando = sComando & "grpCodGrupo " & fTpDado(10, 10, 0)
			sComando = sComando & "Constraint PK_CIGRUPO "
			sComando = sComando & "Primary Key(grpCodCNAE)"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			' Continua will return to TabelaExiste1 and check SAU_CIPA_DIMEN next.
			PilhaAtu.Push(1)
			GoTo Continua
		End If
TabelaExiste1:
		If Not fSeJaExisteTabela("SAU_CIPA_DIMEN") Then
			sNomeObjeto = "Criando SAU_CIPA_DIMEN"
			sComando = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_DIMEN ("
			sComando = sComando & "dimCodGrupo " & fTpDado(10, 10, True)
			sComando = sComando & "dimNroFaixa " & fTpDado(4, 0, True)
			sComando = sComando & "dimFaixaIni " & fTpDado(4, 0, 0)
			sComando = sComando & "dimFaixaFim " & fTpDado(4, 0, 0)
			sComando = sComando & "dimNroEfetivo " & fTpDado(4, 0, 0)
			sComando = sComando & "dimNroSuplente " & fTpDado(4, 0, 0)
			sComando = sComando & "dimNroGrupoFaixa " & fTpDado(4, 0, 0)
			sComando = sComando & "Constraint PK_CIDIMEN "
			' Rows are keyed by group and band number, so one group can hold several bands.
			sComando = sComando & "Primary Key(dimCodGrupo, dimNroFaixa )"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			PilhaAtu.Push(2)
			GoTo Continua
		End If
TabelaExiste2:
		If Not fSeJaExisteTabela("SAU_CIPA_COLABORADORES") Then
			sNomeObjeto = "Criando SAU_CIPA_COLABORADORES"
			sComando = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_COLABORADORES ("
			sComando = sComando & "cclCodEmpresa " & fTpDado(10, 3, True)
			sComando = sComando & "cclCodCIPA " & fTpDado(10, 10, True)
			sComando = sComando & "cclCodPessoa " & fTpDado(4, 0, True)
			sComando = sComando & "Constraint PK_CICOLAB "
			sComando = sComando & "Primary Key(cclCodEmpresa, cclCodCIPA, cclCodPessoa )"
			If (mClasseBD = 1) Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			' The final table resumes at TabelaExiste3 whether it was created or already existed.
			PilhaAtu.Push(3)
		Else
			GoTo TabelaExiste3
		End If
		GoTo Continua
TabelaExiste3:
		' Forces 100 so the bar ends full even when every table already existed and no command
		' ran.
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack659 = vbNullString
Saida:
		oProg.CR_Termina()
		'Fim Procedimento
		Exit Function
' Same handling as fSvcPack657: Yes resumes after the failing statement, No returns the message
' and closes progress.
TrataErro:
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeObjeto & vbCrLf & sComando
		If MsgBox6(sMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			Resume Next
		Else
			fSvcPack659 = sMsgErro
			Resume Saida
		End If
Continua:
		' Runs the pending CREATE and, for mClasseBD = 0, passes the parsed table name to
		' sSetPermiteStrNula.
		Call AtualizaPostgres(sComando)
		mHdlADO.Execute(sComando)
		If CRRotinas.mClasseBD = 0 Then 'Retirar Oracle
			iPosTABELA = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If iPosTABELA Then
				iPosAPOS = InStr(sComando, "(")
				sNomeTabela = Trim(Mid(sComando, iPosTABELA + Len("CREATE " & mTableComplemento & " TABLE"), iPosAPOS - iPosTABELA - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		iProc = iProc + 1
		iPosTABELA = oProg.CR_SetProgresso(sNomeObjeto, iProc * lNumRegsProc)
		DoEvents6()
		' Guards the pop so Continua is never left with nothing to return to.
		If PilhaAtu.Count = 0 Then Err.Raise(3)
		Select Case PilhaAtu.Pop
			Case 1
				GoTo TabelaExiste1
			Case 2
				GoTo TabelaExiste2
			Case 3
				GoTo TabelaExiste3
		End Select
		'Fim Procedimento
		Exit Function

	End Function

	''' <summary>
	''' Adds four PESSOA_FUNC columns in a single ALTER, gated only on whether pfuPossuiCarro
	''' exists, so the presence of that one column decides for all four.
	''' </summary>
	Public Function fSvcPack658() As String
		'Controle de Pilha
		Dim PilhaAtu As Stack(Of Integer) = New Stack(Of Integer)
		'Comum
		Dim sComando As String
		Dim iPosTABELA, iPosAPOS As Short
		Dim sNomeObjeto As String
		Dim sNomeTabela As String
		Dim sMsgErro As String
		Dim iProc As Short
		Dim lNumRegsProc As Double
		'Propriedades da Versão - Padrão
		Dim sAlt As String
		Dim sInc As String
		Dim sAP As String
		Dim sFP As String

		On Error GoTo TrataErro
		sComando = ""
		With oProg
			.CR_iAtivaGlobal = False '(idem)
			.CR_iPermiteInterromper = False '(idem)
			.CR_iTituloJanela = "Atualização 658" '(idem)
			.CR_iTituloProcesso = "Atualizando tabelas..." '(idem)
		End With '(oProg)
		' With a single step the share is the full 100, so the check step already reports 100.
		lNumRegsProc = 100
		iProc = 0
		oProg.CR_SetProgresso("Verificação", lNumRegsProc * 1)
		DoEvents6()
		If (mClasseBD = 1) And ((gsTSDADOS = vbNullString) Or (gsTSINDEX = vbNullString)) Then
			sNomeObjeto = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack658 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuPossuiCarro") Then
			sNomeObjeto = "Alterando PESSOA_FUNC"
			' sInc, sAP and sFP come from InicializaVariaveis and supply the
			' database-specific ALTER syntax around the column list.
			sComando = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			' These fTpDado calls take a fourth argument, used here only for ALTER columns.
			sComando = sComando & "pfuPossuiCarro " & fTpDado(3, 0, 0, 3)
			sComando = sComando & "pfuDtInicioCarro " & fTpDado(8, 10, 0, 3)
			sComando = sComando & "pfuDtFimCarro " & fTpDado(8, 10, 0, 3)
			sComando = sComando & "pfuValorReembolsoCarro " & fTpDado(7, 0, 0, 4)
			' sFP closes the column list that sAP opened.
			sComando = sComando & sFP
			PilhaAtu.Push(1)
			GoTo Continua
		End If
TabelaExiste1:
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack658 = vbNullString
Saida:
		oProg.CR_Termina()
		'Fim Procedimento
		Exit Function
' Same handling as the other steps: Yes continues after the failing statement, No returns the
' message.
TrataErro:
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeObjeto & vbCrLf & sComando
		If MsgBox6(sMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			Resume Next
		Else
			fSvcPack658 = sMsgErro
			Resume Saida
		End If
Continua:
		Call AtualizaPostgres(sComando)
		mHdlADO.Execute(sComando)
		' The command here is an ALTER, so InStr returns 0 and this block does nothing.
		If CRRotinas.mClasseBD = 0 Then 'Retirar Oracle
			iPosTABELA = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If iPosTABELA Then
				iPosAPOS = InStr(sComando, "(")
				sNomeTabela = Trim(Mid(sComando, iPosTABELA + Len("CREATE " & mTableComplemento & " TABLE"), iPosAPOS - iPosTABELA - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		iProc = iProc + 1
		iPosTABELA = oProg.CR_SetProgresso(sNomeObjeto, iProc * lNumRegsProc)
		DoEvents6()
		' Guards the pop so Continua always has a label to return to.
		If PilhaAtu.Count = 0 Then Err.Raise(3)
		' Only one return point exists here, TabelaExiste1, the success exit.
		Select Case PilhaAtu.Pop
			Case 1
				GoTo TabelaExiste1
		End Select
		'Fim Procedimento
		Exit Function

	End Function

	''' <summary>
	''' Adds pesUserPwdTemp to PESSOA_PESS when fSeJaExisteColuna reports it missing, with the same
	''' single-step push-and-jump flow as fSvcPack658.
	''' </summary>
	Public Function fSvcPack660() As String
		'Controle de Pilha
		Dim PilhaAtu As Stack(Of Integer) = New Stack(Of Integer)
		'Comum
		Dim sComando As String
		Dim iPosTABELA, iPosAPOS As Short
		Dim sNomeObjeto As String
		Dim sNomeTabela As String
		Dim sMsgErro As String
		Dim iProc As Short
		Dim lNumRegsProc As Double
		'Propriedades da Versão - Padrão
		Dim sAlt As String
		Dim sInc As String
		Dim sAP As String
		Dim sFP As String

		On Error GoTo TrataErro
		sComando = ""
		With oProg
			.CR_iAtivaGlobal = False '(idem)
			.CR_iPermiteInterromper = False '(idem)
			.CR_iTituloJanela = "Atualização 660" '(idem)
			.CR_iTituloProcesso = "Atualizando tabelas..." '(idem)
		End With '(oProg)
		' One step, so its share is the full 100.
		lNumRegsProc = 100
		iProc = 0
		oProg.CR_SetProgresso("Verificação", lNumRegsProc * 1)
		DoEvents6()
		If (mClasseBD = 1) And ((gsTSDADOS = vbNullString) Or (gsTSINDEX = vbNullString)) Then
			sNomeObjeto = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack660 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		' When the column already exists, no command runs and the function goes straight to the
		' success exit.
		If Not fSeJaExisteColuna("PESSOA_PESS", "pesUserPwdTemp") Then
			sNomeObjeto = "Alterando PESSOA_PESS"
			' The ALTER prefix comes from sInc and sAP, which InicializaVariaveis set earlier in
			' this function.
			sComando = "ALTER TABLE PESSOA_PESS" & sInc & sAP
			sComando = sComando & "pesUserPwdTemp " & fTpDado(10, 25, 0, 4)
			sComando = sComando & sFP
			sComando = sComando
			' Continua will return to TabelaExiste1 after running the ALTER.
			PilhaAtu.Push(1)
			GoTo Continua
		End If
TabelaExiste1:
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack660 = vbNullString
Saida:
		oProg.CR_Termina()
		'Fim Procedimento
		Exit Function
' Yes resumes after the failing statement, No returns the message and closes progress through
' Saida.
TrataErro:
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeObjeto & vbCrLf & sComando
		If MsgBox6(sMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			Resume Next
		Else
			fSvcPack660 = sMsgErro
			Resume Saida
		End If
Continua:
		Call AtualizaPostgres(sComando)
		mHdlADO.Execute(sComando)
		' Never matches here, because the command is an ALTER rather than a CREATE.
		If CRRotinas.mClasseBD = 0 Then 'Retirar Oracle
			iPosTABELA = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If iPosTABELA Then
				iPosAPOS = InStr(sComando, "(")
				sNomeTabela = Trim(Mid(sComando, iPosTABELA + Len("CREATE " & mTableComplemento & " TABLE"), iPosAPOS - iPosTABELA - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		iProc = iProc + 1
		iPosTABELA = oProg.CR_SetProgresso(sNomeObjeto, iProc * lNumRegsProc)
		DoEvents6()
		' Guards the pop so a missing return point is raised as an error.
		If PilhaAtu.Count = 0 Then Err.Raise(3)
		' Only return point is TabelaExiste1, which sets progress to 100 and returns vbNullString.
		Select Case PilhaAtu.Pop
			Case 1
				GoTo TabelaExiste1
		End Select
		'Fim Procedimento
		Exit Function

	End Function

End Module
