' Three schema-update routines for successive update numbers bring the database up to date. Each
' one only adds a column or table when a check on CRRotinas finds it missing. Every routine
' follows the same path: set up the CRRotinas.oProg progress window, ask for tablespaces when
' needed, and get the syntax fragments. Then, for each step, it builds sSQL, pushes a step number
' on lStep and jumps to Proximo. Proximo executes the statement, and Relacoes pops the number to
' jump back to the label after that step. Each routine returns "" on success, or the error text
' when the user stops at a failure.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Module Pack1
	
	
	''' <summary>
	''' Adds the PESSOA_FISICA column pfiRacaCor when it is missing. Returns "", or an error or
	''' tablespace message that tells the caller the update stopped.
	''' </summary>
	Function fSvcPack678() As String
		' Holds the step that is running, so the shared Proximo/Relacoes block knows which label
		' to return to. Each GoTo Proximo must be preceded by exactly one Push, and each pushed
		' number needs a matching Case below.
		Dim lStep As New Stack(Of Integer)
		On Error GoTo Erro
		Dim sSQL As String = ""
		Dim iPos As Short
		Dim iPosFim As Short
		Dim sIdentProcesso As String = ""
		Dim sTabela As String = ""
		Dim sMensagem As String = ""
		Dim sAlt As String = ""
		
		Dim sAP As String = ""
		Dim sInc As String = ""
		Dim sFP As String = ""
		
		
		
		' The window cannot be interrupted while the update runs, so the statements are never left
		' half-dispatched by a user cancel.
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 678"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		' With 100 per step, the progress value is the step count times 100. For example, the
		' first executed statement reports 100 and a second would report 200.
		Dim sPercentual As Double
		sPercentual = 100
		
		Dim iContador As Short
		iContador = 0
		
		' The first progress call uses the same scale as one completed step.
		CRRotinas.oProg.CR_SetProgresso("Verificação", sPercentual * 1)
		VB6Methods.DoEvents6()
		' This applies only to database class 1, and only when either tablespace name is blank.
		' The form is shown modally, and the code reads gfTSStatus after it closes. If the status
		' is false, the routine ends the progress window and returns before any statement is built
		' or run.
		If(CRRotinas.mClasseBD = 1 And(CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "")) Then
			sIdentProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not CRRotinas.gfTSStatus Then
				CRRotinas.oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		' This fills sAlt, sInc, sAP and sFP for the current database, and it must run
		' before any statement is built.
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		
		' The check makes the step idempotent. A second run finds the column and skips straight to
		' Pular1.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiRacaCor") Then
			sIdentProcesso = "Alterando PESSOA_FISICA"
			sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
			sSQL = sSQL & "pfiRacaCor " & CRRotinas.fTpDado(10, 20, False, 4)
			sSQL = sSQL & sFP
			
			' Records that, after execution, control must resume at Pular1.
			lStep.Push(1)
			GoTo Proximo
		End If
		
Pular1:
		
		' An empty return tells the caller the update completed or that every error was accepted
		' with Yes.
		fSvcPack678 = ""
		
Sair: 
		' Success and the "No" branch of the error handler both end here, so the progress window
		' is always closed before leaving.
		CRRotinas.oProg.CR_Termina()
		
		Exit Function
		
Erro: 
		' The message combines the error number and text, the step name and the exact statement.
		' This lets the user see which statement failed.
		sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sIdentProcesso & vbNewLine & sSQL
		' On Yes, execution resumes at the statement after the one that failed. A failed Execute
		' therefore still falls through to Relacoes, and the routine continues with the next step.
		If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		' On No, the message becomes the return value, and Resume Sair closes the progress window.
		fSvcPack678 = sMensagem
		Resume Sair
		
Proximo: 
		' The statement is passed to AtualizaPostgres before it is run on the ADO connection held
		' in mHdlADO.
		CRRotinas.AtualizaPostgres(sSQL)
		CRRotinas.mHdlADO.Execute(sSQL)
		If(CRRotinas.mClasseBD = 0) Then
			' Only CREATE TABLE statements on class 0 get here. The table name is cut from the end
			' of the CREATE prefix up to the first "(".
			iPos = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If(iPos) Then
				iPosFim = InStr(sSQL, "(")
				sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFim - iPos - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sTabela)
			End If
		End If
		
Relacoes: 
		' Counts executed statements only. Skipped steps never reach here, so the progress value
		' advances just once per statement actually sent.
		iContador = iContador + 1
		iPos = CRRotinas.oProg.CR_SetProgresso(sIdentProcesso, iContador * sPercentual)
		VB6Methods.DoEvents6()
		
		' Relacoes is reached only by falling through from Proximo. An empty stack means no step
		' is pending, so error 3 is raised and control goes to the Erro handler.
		If lStep.Count = 0 Then
			Err.Raise(3)
		End If
		
		With lStep
			' Pop removes the pending step and jumps to the label that follows it, so the main
			' flow continues with the next existence check.
			Select Case .Pop
				
                Case 1
                    GoTo Pular1
			End Select
		End With
		
		
		
	End Function
	
	''' <summary>
	''' Adds columns to PESSOA_FIS_FUNC and PROGRAMACAO_FERIAS and creates three leave-related
	''' tables. On database class 1, it then deletes HIST_LIC_PREMIO_GOZO rows that have no matching
	''' PROGRAMACAO_LIC_PREMIO row. Steps run in a fixed order with numbers 1 to 6.
	''' </summary>
	Function fSvcPack679() As String
		Dim lStep As New Stack(Of Integer)
		' The recordset for the cleanup query is declared before On Error, so Sair can close it on
		' every exit path.
		Dim rsGFGS As Recordset = Nothing
		On Error GoTo Erro
		Dim sSQL As String = ""
		Dim iPos As Short
		Dim iPosFim As Short
		Dim sIdentProcesso As String = ""
		Dim sTabela As String = ""
		Dim sMensagem As String = ""
		Dim sAlt As String = ""
		
		Dim sAP As String = ""
		Dim sInc As String = ""
		Dim sFP As String = ""
		
		
		
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 679"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		Dim sPercentual As Double
		sPercentual = 100
		
		Dim iContador As Short
		iContador = 0
		
		CRRotinas.oProg.CR_SetProgresso("Verificação", sPercentual * 1)
		VB6Methods.DoEvents6()
		If(CRRotinas.mClasseBD = 1 And(CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "")) Then
			sIdentProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not CRRotinas.gfTSStatus Then
				CRRotinas.oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffPerAquisitivoLP") Then
			sIdentProcesso = "Alterando PESSOA_FIS_FUNC"
			sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
			sSQL = sSQL & "pffPerAquisitivoLP " & CRRotinas.fTpDado(8, 0, False, 4)
			sSQL = sSQL & sFP
			
			lStep.Push(1)
			GoTo Proximo
		End If
		
Pular1:
		
		' Only prfAdtoCompetIniDesc is checked, but three columns are added in one ALTER. The step
		' runs only while that one column is absent.
		If Not CRRotinas.fSeJaExisteColuna("PROGRAMACAO_FERIAS", "prfAdtoCompetIniDesc") Then
			sIdentProcesso = "Alterando PROGRAMACAO_FERIAS"
			sSQL = "ALTER TABLE PROGRAMACAO_FERIAS" & sInc & sAP
			sSQL = sSQL & "prfAdtoSalario " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "prfAdtoNroParcelasDesc " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "prfAdtoCompetIniDesc " & CRRotinas.fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			
			lStep.Push(2)
			GoTo Proximo
		End If
		
Pular2: 
		
		' The primary key spans the person code, the sequence number and the start date of the
		' acquisition period. The history table below uses the same three-part key, and the
		' cleanup at the end joins on it.
		If Not CRRotinas.fSeJaExisteTabela("PROGRAMACAO_LIC_PREMIO") Then
			sIdentProcesso = "Criando PROGRAMACAO_LIC_PREMIO"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PROGRAMACAO_LIC_PREMIO ("
			
			sSQL = sSQL & "plpCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "plpNroSeq " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "plpInicPerAquisitivo " & CRRotinas.fTpDado(8, 0, True, 0)
			
			sSQL = sSQL & "plpFimPerAquisitivo " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "plpInicUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "plpFimUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "plpAbonoPecuniario " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpTipoLicenca " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpCompetPagamento " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "plpNroDias " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpCodEmpresa " & CRRotinas.fTpDado(10, 3, False, 0)
			sSQL = sSQL & "plpNroFilial " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpNroMatrExterno " & CRRotinas.fTpDado(4, 0, False, 0)
			
			sSQL = sSQL & "plpCompetLP " & CRRotinas.fTpDado(4, 0, True, 0)
			
			sSQL = sSQL & "plpStatus " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "plpObservacao " & CRRotinas.fTpDado(10, 255, False, 0)
			
			sSQL = sSQL & "plpInicPerAqsFerias " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "plpDataPagamento " & CRRotinas.fTpDado(8, 0, False, 0)
			
			sSQL = sSQL & "Constraint PK_LICP "
			sSQL = sSQL & " Primary Key(plpCodPessoa, plpNroSeq, plpInicPerAquisitivo) "
			' On class 1, the key index and the table are placed in the tablespaces gathered at
			' the start. Otherwise, only the closing parenthesis is added.
			If(CRRotinas.mClasseBD = 1) Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			
			lStep.Push(3)
			GoTo Proximo
		End If
		
Pular3:
		
		If Not CRRotinas.fSeJaExisteTabela("HIST_LIC_PREMIO_GOZO") Then
			sIdentProcesso = "Criando HIST_LIC_PREMIO_GOZO"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_LIC_PREMIO_GOZO ("
			
			sSQL = sSQL & "hlgCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "hlgNroSeq " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "hlgInicPerAquisitivo " & CRRotinas.fTpDado(8, 0, True, 0)
			
			sSQL = sSQL & "hlgFimPerAquisitivo " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "hlgInicUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "hlgFimUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "hlgAbonoPecuniario " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "hlgTipoLicenca " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "hlgCompetPagamento " & CRRotinas.fTpDado(4, 0, False, 0)
			
			sSQL = sSQL & "hlgAlteracaoManual " & CRRotinas.fTpDado(3, 0, False, 0)
			
			sSQL = sSQL & "hlgNroDias " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "hlgStatus " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "hlgSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "hlgObservacao " & CRRotinas.fTpDado(10, 255, False, 0)
			
			sSQL = sSQL & "hlgDataPagamento " & CRRotinas.fTpDado(8, 0, False, 0)
			
			sSQL = sSQL & "Constraint PK_LICPGZ "
			sSQL = sSQL & "Primary Key(hlgCodPessoa, hlgNroSeq, hlgInicPerAquisitivo)"
			If(CRRotinas.mClasseBD = 1) Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			
			lStep.Push(4)
			GoTo Proximo
		End If
		
Pular4: 
		
		' This table is keyed by NroEstacao ahead of the person code and period start, unlike the
		' two tables above.
		If Not CRRotinas.fSeJaExisteTabela("HIST_LIC_PREMIO_GOZO_TEMP") Then
			sIdentProcesso = "Criando HIST_LIC_PREMIO_GOZO_TEMP"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_LIC_PREMIO_GOZO_TEMP ("
			
			sSQL = sSQL & "NroEstacao " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "InicPerAquisitivo " & CRRotinas.fTpDado(8, 0, True, 0)
			
			sSQL = sSQL & "FimPerAquisitivo " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "InicUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "FimUsofruicao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "AbonoPecuniario " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "TipoLicenca " & CRRotinas.fTpDado(10, 255, False, 0)
			sSQL = sSQL & "CompetPagamento " & CRRotinas.fTpDado(4, 0, False, 0)
			
			sSQL = sSQL & "AlteracaoManual " & CRRotinas.fTpDado(3, 0, False, 0)
			
			sSQL = sSQL & "NroDias " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Status " & CRRotinas.fTpDado(10, 255, False, 0)
			sSQL = sSQL & "Situacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Observacao " & CRRotinas.fTpDado(10, 255, False, 0)
			
			sSQL = sSQL & "Constraint PK_LICPGZTMP "
			sSQL = sSQL & "Primary Key(NroEstacao, CodPessoa,InicPerAquisitivo)"
			If(CRRotinas.mClasseBD = 1) Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			lStep.Push(5)
			GoTo Proximo
		End If
		
Pular5: 
		
		' The cleanup runs only when PROGRAMACAO_LIC_PREMIO exists and the database is class 1. On
		' other classes nothing is deleted.
		If CRRotinas.fSeJaExisteTabela("PROGRAMACAO_LIC_PREMIO") Then
			
			If(CRRotinas.mClasseBD = 1) Then
				
				' The left join keeps history rows that have no programming row with the same
				' person, sequence number and period start. Those unmatched rows are the ones
				' where plpInicPerAquisitivo comes back null.
				sSQL = "SELECT hlgInicPerAquisitivo, hlgCodPessoa, hlgnroseq, plpInicPerAquisitivo "
				sSQL = sSQL & " from hist_lic_premio_gozo left join programacao_lic_premio on"
				sSQL = sSQL & " (hlgCodPessoa = plpCodPessoa"
				sSQL = sSQL & " AND hlgInicPerAquisitivo = plpInicPerAquisitivo"
				sSQL = sSQL & " AND hlgNroSeq = plpNroSeq)"
				sSQL = sSQL & " WHERE plpInicPerAquisitivo Is Null"
				sSQL = sSQL & " order by hlgCodPessoa ASC, hlgInicPerAquisitivo ASC"
				
				' The recordset stays open while the DELETEs are run on the same connection, one
				' per fetched row.
				rsGFGS = CRRotinas.mHdlADO.Execute(sSQL, , 0)
				
				Do While Not rsGFGS.EOF
					sSQL = "DELETE FROM HIST_LIC_PREMIO_GOZO"
					' The date value is quoted as a literal with any single quote doubled. The
					' person code and sequence number are appended unquoted as numbers.
					sSQL = sSQL & " WHERE hlgInicPerAquisitivo = '" & Replace(rsGFGS.Fields("hlgInicPerAquisitivo").Value & "", "'", "''") & "'"
					sSQL = sSQL & " AND  hlgCodPessoa = " & rsGFGS.Fields("hlgCodPessoa").Value
					sSQL = sSQL & " AND hlgNroSeq = " & rsGFGS.Fields("hlgNroSeq").Value
					
					' Each row reuses the same dispatch as the DDL steps. Step 6 returns to
					' Pular6, so every DELETE also advances the progress counter.
					lStep.Push(6)
					GoTo Proximo
					
Pular6: 
					' Advances only after the DELETE for the current row has run, or after an
					' error the user chose to continue past.
					rsGFGS.MoveNext()
				Loop 
			Else
			End If
		Else
		End If
		
		
		
		fSvcPack679 = ""
		
Sair: 
		' Closes the recordset only if it was opened and is still open, then drops the reference.
		' Early exits before the cleanup query find it Nothing.
		If Not rsGFGS Is Nothing Then
			If rsGFGS.State <> ObjectStateEnum.adStateClosed Then rsGFGS.Close()
			rsGFGS = Nothing
		End If
		CRRotinas.oProg.CR_Termina()
		
		Exit Function
		
Erro: 
		sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sIdentProcesso & vbNewLine & sSQL
		If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack679 = sMensagem
		Resume Sair
		
Proximo: 
		CRRotinas.AtualizaPostgres(sSQL)
		CRRotinas.mHdlADO.Execute(sSQL)
		If(CRRotinas.mClasseBD = 0) Then
			iPos = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If(iPos) Then
				iPosFim = InStr(sSQL, "(")
				' For a statement like "CREATE " & mTableComplemento & " TABLE
				' HIST_LIC_PREMIO_GOZO (", the text between the prefix and the first "(" is "
				' HIST_LIC_PREMIO_GOZO ". Trim turns that into the bare table name.
				sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFim - iPos - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sTabela)
			End If
		End If
		
Relacoes: 
		iContador = iContador + 1
		iPos = CRRotinas.oProg.CR_SetProgresso(sIdentProcesso, iContador * sPercentual)
		VB6Methods.DoEvents6()
		
		If lStep.Count = 0 Then
			Err.Raise(3)
		End If
		
		With lStep
			' Every number pushed above (1 to 6) must appear here. A missing Case would fall out
			' of the Select and end the function without setting a return value.
			Select Case .Pop
				
				Case 1
                    GoTo Pular1
				
				Case 2
                    GoTo Pular2
				
				Case 3
                    GoTo Pular3
				
				Case 4
                    GoTo Pular4
				
				Case 5
                    GoTo Pular5
				
				Case 6
                    GoTo Pular6
			End Select
		End With
		
		
		
	End Function
	
	''' <summary>
	''' Creates FILIAL_CALENDARIO, keyed by company, branch and day, when it does not already exist.
	''' It uses the same single-step dispatch as the other two routines.
	''' </summary>
	Function fSvcPack680() As String
		Dim lStep As New Stack(Of Integer)
		On Error GoTo Erro
		Dim sSQL As String = ""
		Dim iPos As Short
		Dim iPosFim As Short
		Dim sIdentProcesso As String = ""
		Dim sTabela As String = ""
		Dim sMensagem As String = ""
		Dim sAlt As String = ""
		
		Dim sAP As String = ""
		Dim sInc As String = ""
		Dim sFP As String = ""
		
		
		
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 680"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		Dim sPercentual As Double
		sPercentual = 100
		
		Dim iContador As Short
		iContador = 0
		
		CRRotinas.oProg.CR_SetProgresso("Verificação", sPercentual * 1)
		VB6Methods.DoEvents6()
		If(CRRotinas.mClasseBD = 1 And(CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "")) Then
			sIdentProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not CRRotinas.gfTSStatus Then
				CRRotinas.oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		
		If Not CRRotinas.fSeJaExisteTabela("FILIAL_CALENDARIO") Then
			sIdentProcesso = "Criando FILIAL_CALENDARIO"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE FILIAL_CALENDARIO "
			sSQL = sSQL & "("
			sSQL = sSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Dia " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "TipoOcorrencia " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CONSTRAINT PK_FILIAL_CAL "
			' TipoOcorrencia is not part of the key. Each company, branch and day holds one row.
			sSQL = sSQL & "PRIMARY KEY(CodEmpresa, NroFilial, Dia) "
			
			If(CRRotinas.mClasseBD = 1) Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			lStep.Push(1)
			GoTo Proximo
		End If
		
Pular1:
		
		fSvcPack680 = ""
		
Sair: 
		CRRotinas.oProg.CR_Termina()
		
		Exit Function
		
Erro: 
		sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sIdentProcesso & vbNewLine & sSQL
		If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack680 = sMensagem
		Resume Sair
		
Proximo: 
		CRRotinas.AtualizaPostgres(sSQL)
		' The statement built above ends with "FILIAL_CALENDARIO " followed by "(". On class 0 the
		' extraction below therefore yields FILIAL_CALENDARIO for sSetPermiteStrNula.
		CRRotinas.mHdlADO.Execute(sSQL)
		If(CRRotinas.mClasseBD = 0) Then
			iPos = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If(iPos) Then
				iPosFim = InStr(sSQL, "(")
				sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFim - iPos - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sTabela)
			End If
		End If
		
Relacoes: 
		iContador = iContador + 1
		' The return value of CR_SetProgresso is stored in iPos, which is no longer needed for the
		' table-name search at this point.
		iPos = CRRotinas.oProg.CR_SetProgresso(sIdentProcesso, iContador * sPercentual)
		VB6Methods.DoEvents6()
		
		If lStep.Count = 0 Then
			Err.Raise(3)
		End If
		
		With lStep
			Select Case .Pop
				
                Case 1
                    GoTo Pular1
			End Select
		End With
		
		
		
	End Function
End Module
