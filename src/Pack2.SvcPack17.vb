' Upgrades an existing database schema by running a fixed series of up to 88 SQL commands: column
' changes and additions, new tables, one-time backfills, seed rows and finally the version record.
' Each step builds its command in sCmd and checks with fSeJaExisteTabela or fSeJaExisteColuna
' whether the work is still needed. If so, it pushes its own number on sPassos and jumps to
' ExecutaComando, which runs the command, pops the number and jumps to the label after that step,
' so the stack acts as a return address. Steps whose check finds the work already done fall
' through or jump past their follow-ups, so a rerun issues only the missing pieces, apart from the
' commands that have no check. Any error lands in TrataErro, which asks whether to continue. The
' result is empty when the final label is reached and carries the error or tablespace message
' otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2
	
	'// ----------------------------------------------------------------------
	'// SERVICE PACK 17
	'// ----------------------------------------------------------------------
	Function fSvcPack17() As String
		' Holds the number of the step whose command is about to run. Every step pushes exactly
		' one number and jumps to ExecutaComando, which pops it right after executing, so the
		' stack normally holds a single entry. The popped number decides the label where execution
		' resumes.
		Dim sPassos As New Stack(Of Integer)
		' Sends every run-time error in this function to TrataErro, whether it is raised while
		' building a command, while checking the schema or while executing.
		On Error GoTo TrataErro
		
		'Local String
		Dim sCmd As String
		sCmd = ""
		
		'Local String
		Dim sNomeEvento As String
		' Label for the current step, shown in the progress display and in the error message.
		' Steps that only run UPDATE or INSERT leave it unchanged, so they show the name set by
		' the step before them.
		sNomeEvento = ""
		
		'Local Integer
		Dim iStep As Short
		
		'Local Recordset
		Dim rs As ADODB.Recordset
		
		'Local Double
		Dim dMultiplicador As Double
		
		'Local String
		Dim sNomeTabela As String
		' Table name read back from a CREATE TABLE command in ExecutaComando; used only in the
		' database class 0 branch there.
		sNomeTabela = ""
		
		'Local Integer
		Dim iPatchInicial As Short
		
		'Local Integer
		Dim iPatchFinal As Short
		
		'Local String
		Dim sMsg As String
		' Error text built in TrataErro; it becomes the function's result when the user chooses to
		' stop the update.
		sMsg = ""
		
		'Local String
		Dim sInc As String
		' These four fragments are filled by CRRotinas.InicializaVariaveis before the first ALTER
		' TABLE is built, so no step may use them before that call.
		sInc = ""
		
		'Local String
		Dim sAlt As String
		sAlt = ""
		
		'Local String
		Dim sAP As String
		sAP = ""
		
		'Local String
		Dim sFP As String
		sFP = ""
		
		' Configures the progress window before any step runs; the title carries the same service
		' pack number as the version tag written at the end.
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #17"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' Each executed command advances progress by dMultiplicador, which spreads 100 over the 88
		' steps, so progress stays within 100 even when every step executes. Skipped steps do not
		' advance it. The final value of 100 is set explicitly at Pular88.
		dMultiplicador = 100 / 88
		' Counts the commands actually executed. ExecutaComando increments it after each execution
		' and multiplies it by dMultiplicador to get the progress value.
		iStep = 0
		' Shows one step's worth of progress before the first command. The first executed command
		' sets the same value again, because iStep becomes 1 there.
		oProg.CR_SetProgresso("Verificação", dMultiplicador * 1)
		' Each progress update in this function is followed by DoEvents6, here and again in
		' ExecutaComando.
		VB6Methods.DoEvents6()
		
		' For database class 1, every CREATE TABLE below appends index and data tablespace
		' clauses, so both names must be known before any step runs. The dialog is shown only when
		' gsTSDADOS or gsTSINDEX holds no text.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sNomeEvento = "Solicitação Tablespaces"
			' The first argument 1 shows the form modally, so execution waits here until it closes
			' and gfTSStatus reflects the user's answer.
			My.Forms.SPTablespace.Show(1, Nothing)
			' Without confirmed tablespaces the update stops before any command runs, and the
			' message becomes the result.
			If Not gfTSStatus Then
				fSvcPack17 = "Tablespaces não informadas!"
				' This exit bypasses Finaliza, so the progress window is closed here. rs has not
				' been used yet at this point.
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' Fills the four text pieces used to build every ALTER TABLE below. sAlt goes with
		' column changes, sInc with column additions, and sAP and sFP surround the column
		' list.
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		'---------------------------------------------------------------------------------------------------------------------
		' 20 Alterando TPCTTRCT
		'
		sNomeEvento = "Alterando TPCTTRCT"
		' Step 1 has no existence check, so this column change is issued on every run of the
		' update.
		sCmd = "ALTER TABLE TPCTTRCT" & sAlt & sAP
		' Modificando a coluna 'cadDenominacao' em 'TPCTTRCT'
		sCmd = sCmd & "cadDenominacao " & fTpDado(10, 100, False, 2)
		sCmd = sCmd & sFP
		' Every step follows this pattern: push the step's own number, then jump to Proximo1.
		' After the command runs, the dispatcher pops 1 and continues at Pular1, the start of the
		' next step.
		sPassos.Push(1)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 21 Alterando CARACTERISTICA_DETALHE
		'
Pular1: 
		' Like step 1, this column change has no check and runs on every run.
		sNomeEvento = "Alterando CARACTERISTICA_DETALHE"
		sCmd = "ALTER TABLE CARACTERISTICA_DETALHE" & sAlt & sAP
		' Modificando a coluna 'cadDenominacao' em 'CARACTERISTICA_DETALHE'
		sCmd = sCmd & "cadDenominacao " & fTpDado(10, 100, False, 2)
		sCmd = sCmd & sFP
		sPassos.Push(2)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 22 Alterando HIST_AFASTAMENTO
		'
Pular2: 
		' Only the first of the three columns is checked. If hafNomeMedico exists, the whole
		' addition is skipped, so the three columns are added together in one command or not at
		' all.
		If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafNomeMedico") Then
			sNomeEvento = "Alterando HIST_AFASTAMENTO"
			' sInc, not sAlt, marks this as an addition of columns rather than a change to an
			' existing one.
			sCmd = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
			' Adicionando a coluna 'hafNomeMedico' em 'HIST_AFASTAMENTO'
			sCmd = sCmd & "hafNomeMedico " & fTpDado(10, 40, False, 3)
			' Adicionando a coluna 'hafNroCRM' em 'HIST_AFASTAMENTO'
			sCmd = sCmd & "hafNroCRM " & fTpDado(10, 40, False, 3)
			' Adicionando a coluna 'hafNomeClinica' em 'HIST_AFASTAMENTO'
			sCmd = sCmd & "hafNomeClinica " & fTpDado(10, 250, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(3)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 23 Alterando CPJ_ADVOGADO
		'
Pular3: 
		' When Defende is added, the pushed 4 leads to Pular4, which fills it for existing rows.
		' When the column already exists, the jump to Pular5 skips that UPDATE, so values already
		' stored are not overwritten on a rerun.
		If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Defende") Then
			sNomeEvento = "Alterando CPJ_ADVOGADO"
			sCmd = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
			' Adicionando a coluna 'Defende' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "Defende " & fTpDado(3, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(4)
			GoTo Proximo1
		Else
			' Skips both the addition and its backfill at Pular4.
			GoTo Pular5
		End If
		
Pular4: 
		' Reached only through the dispatcher, right after Defende was added in this run. It sets
		' the column to 1 on every existing row, and the pushed 5 then resumes at Pular5.
		sCmd = "UPDATE CPJ_ADVOGADO SET Defende = 1"
		sPassos.Push(5)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 24 Alterando CPJ_ADVOGADO
		'
Pular5: 
		' Seven columns are added in one command, guarded only by DINumero.
		If Not fSeJaExisteColuna("CPJ_ADVOGADO", "DINumero") Then
			sNomeEvento = "Alterando CPJ_ADVOGADO"
			sCmd = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
			' Adicionando a coluna 'DINumero' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "DINumero " & fTpDado(10, 20, False, 0)
			' Adicionando a coluna 'DIDtEmissao' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "DIDtEmissao " & fTpDado(8, 0, False, 0)
			' Adicionando a coluna 'DIOrgaoEmissor' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "DIOrgaoEmissor " & fTpDado(10, 10, False, 0)
			' Adicionando a coluna 'DIEstado' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "DIEstado " & fTpDado(10, 2, False, 0)
			' Adicionando a coluna 'CPFNumeroDigito' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "CPFNumeroDigito " & fTpDado(10, 15, False, 0)
			' Adicionando a coluna 'Nacionalidade' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "Nacionalidade " & fTpDado(10, 3, False, 0)
			' Adicionando a coluna 'EstadoCivil' em 'CPJ_ADVOGADO'
			sCmd = sCmd & "EstadoCivil " & fTpDado(10, 2, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(6)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 25 Alterando CPJ_JUIZ
		'
Pular6: 
		' Same pattern as Defende: the addition pushes 7, which leads to the backfill at Pular7,
		' and an existing column jumps to Pular8 past both.
		If Not fSeJaExisteColuna("CPJ_JUIZ", "CodigoVara") Then
			sNomeEvento = "Alterando CPJ_JUIZ"
			sCmd = "ALTER TABLE CPJ_JUIZ" & sInc & sAP
			' Adicionando a coluna 'CodigoVara' em 'CPJ_JUIZ'
			sCmd = sCmd & "CodigoVara " & fTpDado(4, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(7)
			GoTo Proximo1
		Else
			GoTo Pular8
		End If
		
Pular7: 
		' This backfill runs only right after CodigoVara was added to CPJ_JUIZ in this run, and it
		' gives every existing row 0.
		sCmd = "UPDATE CPJ_JUIZ SET CodigoVara = 0"
		sPassos.Push(8)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 26 Criando CPJ_VARA
		'
Pular8: 
		' Each CREATE step checks for the table itself. If the table already exists, the step
		' falls through to the next label without executing anything.
		If Not fSeJaExisteTabela("CPJ_VARA") Then
			sNomeEvento = "Criando CPJ_VARA"
			' ExecutaComando finds the table name by searching for exactly "CREATE " &
			' mTableComplemento & " TABLE" and for the first "(" after it. New CREATE steps must
			' keep this spelling and open the column list right after the name.
			sCmd = "CREATE " & mTableComplemento & " TABLE CPJ_VARA "
			sCmd = sCmd & "("
			' Across every CREATE statement here, the third argument of fTpDado is True for
			' exactly the columns named in the PRIMARY KEY clause.
			sCmd = sCmd & "CodigoVara " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "Denominacao " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_CPJ_VARA "
			sCmd = sCmd & "PRIMARY KEY(CodigoVara) "
			' Database class 1 puts the primary key's index in gsTSINDEX and the table in
			' gsTSDADOS. Other classes just close the column list. Every CREATE TABLE in this
			' function ends with this same branch.
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(9)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 27 Alterando CPJ_PROCESSO
		'
Pular9: 
		' The CodigoVara check here also governs two follow-ups: Pular10 fills the new column and
		' Pular11 changes VaraJunta.
		If Not fSeJaExisteColuna("CPJ_PROCESSO", "CodigoVara") Then
			sNomeEvento = "Alterando CPJ_PROCESSO"
			sCmd = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
			' Adicionando a coluna 'CodigoVara' em 'CPJ_PROCESSO'
			sCmd = sCmd & "CodigoVara " & fTpDado(4, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(10)
			GoTo Proximo1
		Else
			' When CodigoVara already exists, jumping to Pular12 bypasses the backfill and the
			' VaraJunta change together.
			GoTo Pular12
		End If
		
Pular10: 
		' This backfill is for the CodigoVara just added, and afterwards the dispatcher continues
		' at Pular11.
		sCmd = "UPDATE CPJ_PROCESSO SET CodigoVara = 0"
		sPassos.Push(11)
		GoTo Proximo1
		
' This step is reached only after the CodigoVara backfill in the same run. It changes the existing
' VaraJunta column through sAlt.
Pular11: 
		sCmd = "ALTER TABLE CPJ_PROCESSO" & sAlt & sAP
		' Modificando a coluna 'VaraJunta' em 'CPJ_PROCESSO'
		sCmd = sCmd & "VaraJunta " & fTpDado(10, 250, False, 2)
		sCmd = sCmd & sFP
		sPassos.Push(12)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 28 Alterando CPJ_PROCESSO
		'
Pular12: 
		' CodPreposto and CodOutorgante are added together, and the check looks only at
		' CodPreposto.
		If Not fSeJaExisteColuna("CPJ_PROCESSO", "CodPreposto") Then
			sNomeEvento = "Alterando CPJ_PROCESSO"
			sCmd = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
			' Adicionando a coluna 'CodPreposto' em 'CPJ_PROCESSO'
			sCmd = sCmd & "CodPreposto " & fTpDado(4, 0, False, 0)
			' Adicionando a coluna 'CodOutorgante' em 'CPJ_PROCESSO'
			sCmd = sCmd & "CodOutorgante " & fTpDado(4, 0, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(13)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 29 Criando CPJ_PREPOSTO
		'
Pular13: 
		' Created only when absent. Its key column CodPreposto matches the column name just added
		' to CPJ_PROCESSO.
		If Not fSeJaExisteTabela("CPJ_PREPOSTO") Then
			sNomeEvento = "Criando CPJ_PREPOSTO"
			sCmd = "CREATE " & mTableComplemento & " TABLE CPJ_PREPOSTO "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodPreposto " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "NomeExtenso " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "DINumero " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "DIDtEmissao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "DIOrgaoEmissor " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "DIEstado " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "CPFNumeroDigito " & fTpDado(10, 15, False, 0)
			sCmd = sCmd & "Nacionalidade " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "EstadoCivil " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "EndRua " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "EndNumero " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "EndComplem " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "EndBairro " & fTpDado(10, 30, False, 0)
			sCmd = sCmd & "EndCidade " & fTpDado(10, 30, False, 0)
			sCmd = sCmd & "EndEstado " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "EndCEP " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "Constraint PK_CPJ_PREPOSTO "
			sCmd = sCmd & "Primary Key(CodPreposto)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(14)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 30 Criando CPJ_OUTORGANTE
		'
Pular14: 
		' Created only when absent. The pushed 15 resumes at Pular15.
		If Not fSeJaExisteTabela("CPJ_OUTORGANTE") Then
			sNomeEvento = "Criando CPJ_OUTORGANTE"
			sCmd = "CREATE " & mTableComplemento & " TABLE CPJ_OUTORGANTE "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodOutorgante " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "NomeExtenso " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "DINumero " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "DIDtEmissao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "DIOrgaoEmissor " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "DIEstado " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "CPFNumeroDigito " & fTpDado(10, 15, False, 0)
			sCmd = sCmd & "Profissao " & fTpDado(10, 128, False, 0)
			sCmd = sCmd & "ProfisNomeConselho " & fTpDado(10, 128, False, 0)
			sCmd = sCmd & "ProfisRegiaoConselho " & fTpDado(10, 40, False, 0)
			sCmd = sCmd & "ProfisSiglaConselho " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "NroRegProfis " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "DenCargo " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "CodCBO " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "CodCBO2002 " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "Constraint PK_OUTORGANTE "
			sCmd = sCmd & "Primary Key(CodOutorgante)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(15)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 31 Alterando CPJ_PROCESSO_RECTE
		'
Pular15: 
		' Nine columns are guarded by RazaoSocial alone, so they are added together in one command
		' or not at all.
		If Not fSeJaExisteColuna("CPJ_PROCESSO_RECTE", "RazaoSocial") Then
			sNomeEvento = "Alterando CPJ_PROCESSO_RECTE"
			sCmd = "ALTER TABLE CPJ_PROCESSO_RECTE" & sInc & sAP
			' Adicionando a coluna 'RazaoSocial' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "RazaoSocial " & fTpDado(10, 70, False, 0)
			' Adicionando a coluna 'CNPJ' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "CNPJ " & fTpDado(10, 14, False, 0)
			' Adicionando a coluna 'EndRua' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndRua " & fTpDado(10, 70, False, 0)
			' Adicionando a coluna 'EndNumero' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndNumero " & fTpDado(10, 10, False, 0)
			' Adicionando a coluna 'EndComplem' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndComplem " & fTpDado(10, 20, False, 0)
			' Adicionando a coluna 'EndBairro' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndBairro " & fTpDado(10, 30, False, 0)
			' Adicionando a coluna 'EndCidade' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndCidade " & fTpDado(10, 30, False, 0)
			' Adicionando a coluna 'EndEstado' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndEstado " & fTpDado(10, 2, False, 0)
			' Adicionando a coluna 'EndCEP' em 'CPJ_PROCESSO_RECTE'
			sCmd = sCmd & "EndCEP " & fTpDado(10, 8, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(16)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 32 Alterando FICHAFINANC_HEADER
		'
Pular16: 
		' Two columns are added under one check. The pushed 17 leads to a backfill of
		' fihProcMeioMagto, and an existing column jumps to Pular18 past it.
		If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihUltSituacao") Then
			sNomeEvento = "Alterando FICHAFINANC_HEADER"
			sCmd = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
			' Adicionando a coluna 'fihUltSituacao' em 'FICHAFINANC_HEADER'
			sCmd = sCmd & "fihUltSituacao " & fTpDado(10, 2, False, 0)
			' Adicionando a coluna 'fihProcMeioMagto' em 'FICHAFINANC_HEADER'
			sCmd = sCmd & "fihProcMeioMagto " & fTpDado(3, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(17)
			GoTo Proximo1
		Else
			GoTo Pular18
		End If
		
Pular17: 
		' Reached only after the two FICHAFINANC_HEADER columns were added in this run. It sets
		' fihProcMeioMagto to 0 and leaves fihUltSituacao untouched.
		sCmd = "UPDATE FICHAFINANC_HEADER SET fihProcMeioMagto = 0"
		sPassos.Push(18)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 33 Criando WEB_AVALDESEMP_PARAMETRO
		'
Pular18: 
		' The key has three columns: Edicao, CodNivel and Periodo. The "(" sits on this line,
		' after a space, which still fits the table-name search in ExecutaComando.
		If Not fSeJaExisteTabela("WEB_AVALDESEMP_PARAMETRO") Then
			sNomeEvento = "Criando WEB_AVALDESEMP_PARAMETRO"
			sCmd = "CREATE " & mTableComplemento & " TABLE WEB_AVALDESEMP_PARAMETRO ("
			sCmd = sCmd & "Edicao " & fTpDado(10, 10, True, 0)
			sCmd = sCmd & "CodNivel " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "Periodo " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "Prazo " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "DataInicio " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "Status " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_WAVD_PARAM "
			sCmd = sCmd & "Primary Key(Edicao,CodNivel,Periodo)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(19)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 34 Alterando SAU_CAD_RISCO
		'
Pular19: 
		' Four columns are added together, guarded by srsIdRadiacao.
		If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsIdRadiacao") Then
			sNomeEvento = "Alterando SAU_CAD_RISCO"
			sCmd = "ALTER TABLE SAU_CAD_RISCO" & sInc & sAP
			' Adicionando a coluna 'srsIdRadiacao' em 'SAU_CAD_RISCO'
			sCmd = sCmd & "srsIdRadiacao " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'srsIdUmidade' em 'SAU_CAD_RISCO'
			sCmd = sCmd & "srsIdUmidade " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'srsIdVibracao' em 'SAU_CAD_RISCO'
			sCmd = sCmd & "srsIdVibracao " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'srsIdPressao' em 'SAU_CAD_RISCO'
			sCmd = sCmd & "srsIdPressao " & fTpDado(3, 0, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(20)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 35 Alterando SAU_LOT_CARGO_RISCO
		'
Pular20: 
		' All 33 columns go into one ALTER TABLE, guarded only by slrGerDescricaoRisco1. If that
		' column exists, none of the others is checked or added.
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescricaoRisco1") Then
			sNomeEvento = "Alterando SAU_LOT_CARGO_RISCO"
			sCmd = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
			' Adicionando a coluna 'slrGerDescricaoRisco1' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerDescricaoRisco1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerDescricaoRisco2' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerDescricaoRisco2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerDescricaoRisco3' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerDescricaoRisco3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerDescricaoRisco4' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerDescricaoRisco4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerDescricaoRisco5' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerDescricaoRisco5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCausa1' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausa1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCausa2' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausa2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCausa3' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausa3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCausa4' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausa4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCausa5' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausa5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerObservacao1' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerObservacao1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerObservacao2' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerObservacao2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerObservacao3' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerObservacao3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerObservacao4' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerObservacao4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerObservacao5' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerObservacao5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerRiscoIntASO' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerRiscoIntASO " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrRadDenominacao' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrRadDenominacao " & fTpDado(10, 80, False, 3)
			' Adicionando a coluna 'slrRadTipo' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrRadTipo " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrPressaoTempoExp' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrPressaoTempoExp " & fTpDado(10, 4, False, 3)
			' Adicionando a coluna 'slrGerCausaEstresse' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausaEstresse " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrGerCausaFadiga' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCausaFadiga " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrGerNecessIntervencao' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerNecessIntervencao " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrGerNecessAfastamento' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerNecessAfastamento " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas1' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas2' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas3' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas4' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas5' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerCaracteristicas6' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerCaracteristicas6 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'slrGerAvaliado' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerAvaliado " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'slrGerNiveisMedidosMin' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerNiveisMedidosMin " & fTpDado(7, 0, False, 3)
			' Adicionando a coluna 'slrGerNiveisMedidosMax' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerNiveisMedidosMax " & fTpDado(7, 0, False, 3)
			' Adicionando a coluna 'slrGerGravidade' em 'SAU_LOT_CARGO_RISCO'
			sCmd = sCmd & "slrGerGravidade " & fTpDado(3, 0, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(21)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 36 Alterando EXAME_MEDICO_PESSOA
		'
Pular21: 
		' All 22 columns are added in one command, guarded by expObservacao1.
		If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expObservacao1") Then
			sNomeEvento = "Alterando EXAME_MEDICO_PESSOA"
			sCmd = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
			' Adicionando a coluna 'expObservacao1' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacao1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacao2' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacao2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacao3' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacao3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacao4' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacao4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacao5' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacao5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos1' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos2' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos3' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos4' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos5' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expProcMedicos6' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expProcMedicos6 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expOrientacao' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expOrientacao " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'expAberturaCAT' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expAberturaCAT " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'expEncamTratamento' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expEncamTratamento " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'expEncamPrevSocial' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expEncamPrevSocial " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'expRetorno' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expRetorno " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'expObservacaoASO1' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO1 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacaoASO2' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO2 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacaoASO3' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO3 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacaoASO4' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO4 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacaoASO5' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'expObservacaoASO6' em 'EXAME_MEDICO_PESSOA'
			sCmd = sCmd & "expObservacaoASO6 " & fTpDado(10, 250, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(22)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 37 Criando SAU_EXM_GHE_CARGOS
		'
Pular22: 
		' Every column of this table belongs to its four-column primary key.
		If Not fSeJaExisteTabela("SAU_EXM_GHE_CARGOS") Then
			sNomeEvento = "Criando SAU_EXM_GHE_CARGOS"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_EXM_GHE_CARGOS ("
			sCmd = sCmd & "sgcCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "sgcCodExameMedico " & fTpDado(10, 10, True, 0)
			sCmd = sCmd & "sgcCodEmpresaCargo " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "sgcCodGHE " & fTpDado(10, 20, True, 0)
			sCmd = sCmd & "Constraint PK_SAUEXMGHECRG "
			sCmd = sCmd & "Primary Key(sgcCodEmpresa, sgcCodExameMedico, sgcCodEmpresaCargo, sgcCodGHE)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(23)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 38 Alterando EXAME_MEDICO
		'
Pular23: 
		' A single column with its own check. The pushed 24 resumes at Pular24.
		If Not fSeJaExisteColuna("EXAME_MEDICO", "exmExmAsoVincGHECargos") Then
			sNomeEvento = "Alterando EXAME_MEDICO"
			sCmd = "ALTER TABLE EXAME_MEDICO" & sInc & sAP
			' Adicionando a coluna 'exmExmAsoVincGHECargos' em 'EXAME_MEDICO'
			sCmd = sCmd & "exmExmAsoVincGHECargos " & fTpDado(3, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(24)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 39 Criando SAU_CONS_RISCOS
		'
Pular24: 
		' SAU_CONS_RISCOS and SAU_CONS_EXAMES below get identical column lists and the same key,
		' CodEmpresa plus CodPessoa. Only their names and constraint names differ.
		If Not fSeJaExisteTabela("SAU_CONS_RISCOS") Then
			sNomeEvento = "Criando SAU_CONS_RISCOS"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CONS_RISCOS ("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodLotacao " & fTpDado(10, 17, False, 0)
			sCmd = sCmd & "NomeLotacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "CodCargo " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "NomeCargo " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "Constraint PK_SAUCONSRISCO "
			sCmd = sCmd & "Primary Key(CodEmpresa, CodPessoa)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(25)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 40 Criando SAU_CONS_EXAMES
		'
Pular25: 
		' Same shape as SAU_CONS_RISCOS, with its own existence check.
		If Not fSeJaExisteTabela("SAU_CONS_EXAMES") Then
			sNomeEvento = "Criando SAU_CONS_EXAMES"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CONS_EXAMES ("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodLotacao " & fTpDado(10, 17, False, 0)
			sCmd = sCmd & "NomeLotacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "CodCargo " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "NomeCargo " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "Constraint PK_SAUCONSEXAME "
			sCmd = sCmd & "Primary Key(CodEmpresa, CodPessoa)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(26)
			GoTo Proximo1
		End If
		
Pular26: 
		' From here through Pular33, and again from Pular54 through Pular61, creation is decided
		' by fSeJaExisteColuna on the table's first key column rather than by fSeJaExisteTabela. A
		' missing column is taken to mean the table is missing.
		If Not fSeJaExisteColuna("CRL_ENTRADM_FICHADET", "efdCodFicha") Then
			sNomeEvento = "Criando CRL_ENTRADM_FICHADET"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_FICHADET ("
			sCmd = sCmd & "efdCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "efdCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMFD "
			sCmd = sCmd & "Primary Key(efdCodFicha,efdCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(27)
			GoTo Proximo1
		End If
		
Pular27: 
		' Header table keyed by efhCodFicha alone, created under the same column-based test.
		If Not fSeJaExisteColuna("CRL_ENTRADM_FICHAHDR", "efhCodFicha") Then
			sNomeEvento = "Criando CRL_ENTRADM_FICHAHDR"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_FICHAHDR ("
			sCmd = sCmd & "efhCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "efhDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMFH "
			sCmd = sCmd & "Primary Key(efhCodFicha)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(28)
			GoTo Proximo1
		End If
		
Pular28: 
		' The key has five columns, and the six answer text columns lie outside it.
		If Not fSeJaExisteColuna("CRL_ENTRADM_INDIV", "einCodEmpresa") Then
			sNomeEvento = "Criando CRL_ENTRADM_INDIV"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_INDIV ("
			sCmd = sCmd & "einCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "einCodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "einCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "einNroFicha " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "einCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "einColunaResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMINDV "
			sCmd = sCmd & "Primary Key(einCodEmpresa,einCodPessoa,einCodFicha,einNroFicha,einCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(29)
			GoTo Proximo1
		End If
		
Pular29: 
		' Keyed by eqsCodQuestao. eqsCodGrupo is a plain column with no FOREIGN KEY clause.
		If Not fSeJaExisteColuna("CRL_ENTRADM_QUESTAO", "eqsCodQuestao") Then
			sNomeEvento = "Criando CRL_ENTRADM_QUESTAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_QUESTAO ("
			sCmd = sCmd & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "eqsTexto " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "eqsTexto1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMQST "
			sCmd = sCmd & "Primary Key(eqsCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(30)
			GoTo Proximo1
		End If
		
Pular30: 
		' Ten of the 24 columns form the primary key. etiTipoQuebraRelatorio and
		' etiTipoQuebraLotacao are passed False and stay outside it.
		If Not fSeJaExisteColuna("CRL_ENTRADM_TABIMP", "etiNroEstacao") Then
			sNomeEvento = "Criando CRL_ENTRADM_TABIMP"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_TABIMP ("
			sCmd = sCmd & "etiNroEstacao " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiNroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiCodLotacao " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "etiCodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiCompetencia " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiTipo " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiNroQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiCodQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTituloColuna " & fTpDado(10, 80, False, 0)
			sCmd = sCmd & "etiFreqResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiPercentual " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiNroOrdem " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMIMPR "
			sCmd = sCmd & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiCodPessoa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(31)
			GoTo Proximo1
		End If
		
Pular31: 
		' Keyed by etqTipoQuestao, created under the column-based test on that key column.
		If Not fSeJaExisteColuna("CRL_ENTRADM_TPQUESTAO", "etqTipoQuestao") Then
			sNomeEvento = "Criando CRL_ENTRADM_TPQUESTAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_ENTRADM_TPQUESTAO ("
			sCmd = sCmd & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etqDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "etqTipoResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etqNroColunas " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMTPQS "
			sCmd = sCmd & "Primary Key(etqTipoQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(32)
			GoTo Proximo1
		End If
		
Pular32: 
		' Keyed by egrCodGrupo. The pushed 33 resumes at Pular33.
		If Not fSeJaExisteColuna("CRL_QUESTAOADM_GRUPO", "egrCodGrupo") Then
			sNomeEvento = "Criando CRL_QUESTAOADM_GRUPO"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_QUESTAOADM_GRUPO ("
			sCmd = sCmd & "egrCodGrupo " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "egrDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMQGR "
			sCmd = sCmd & "Primary Key(egrCodGrupo)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(33)
			GoTo Proximo1
		End If
		
Pular33: 
		' This is the last CRL table. Its key pairs etcTipoQuestao with etcNroOrdem.
		If Not fSeJaExisteColuna("CRL_TPQUESTAOADM_TITCOL", "etcTipoQuestao") Then
			sNomeEvento = "Criando CRL_TPQUESTAOADM_TITCOL"
			sCmd = "CREATE " & mTableComplemento & " TABLE CRL_TPQUESTAOADM_TITCOL ("
			sCmd = sCmd & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etcNroOrdem " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etcTituloColuna " & fTpDado(10, 80, False, 0)
			sCmd = sCmd & "Constraint PK_ENTRADMTPQT "
			sCmd = sCmd & "Primary Key(etcTipoQuestao,etcNroOrdem)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(34)
			GoTo Proximo1
		End If
		
' LANCAMENTO_CONTABIL_COMPL has two paths. A missing table is created with lctReferenciaLancamento
' already in its column list, and an existing table gets only that column added by the check
' below.
Pular34: 
		'---------------------------------------------------------------------------------------------------------------------
		' 41 Criando LANCAMENTO_CONTABIL_COMPL
		'
		If Not fSeJaExisteTabela("LANCAMENTO_CONTABIL_COMPL") Then
			sNomeEvento = "Criando LANCAMENTO_CONTABIL_COMPL"
			sCmd = "CREATE " & mTableComplemento & " TABLE LANCAMENTO_CONTABIL_COMPL ("
			sCmd = sCmd & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "lctDataCompet " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
			sCmd = sCmd & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "lctCodigoArea " & fTpDado(10, 17, False, 0)
			sCmd = sCmd & "lctDenominacaoArea " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "lctReferenciaLancamento " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "Constraint PK_LCTOCTBLCOPL "
			sCmd = sCmd & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(35)
			GoTo Proximo1
		End If
		
		' Runs only when the table already existed. If the CREATE above ran, the dispatcher pops
		' 35 and resumes at Pular35, past this check, because the new table already has
		' lctReferenciaLancamento.
		If Not fSeJaExisteColuna("LANCAMENTO_CONTABIL_COMPL", "lctReferenciaLancamento") Then
			sNomeEvento = "Alterando LANCAMENTO_CONTABIL_COMPL"
			sCmd = "ALTER TABLE LANCAMENTO_CONTABIL_COMPL" & sInc & sAP
			' Adicionando a coluna 'lctReferenciaLancamento' em 'LANCAMENTO_CONTABIL_COMPL'
			sCmd = sCmd & "lctReferenciaLancamento " & fTpDado(7, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(36)
			GoTo Proximo1
		End If
		
Pular35: 
' Both labels resume here: 35 after creating LANCAMENTO_CONTABIL_COMPL, and 36 after adding its
' column.
Pular36: 
		'---------------------------------------------------------------------------------------------------------------------
		' 42 Criando CES_QL_VAGA_OCUPACAO
		'
		If Not fSeJaExisteTabela("CES_QL_VAGA_OCUPACAO") Then
			sNomeEvento = "Criando CES_QL_VAGA_OCUPACAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_VAGA_OCUPACAO ("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroVaga " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "Competencia " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "DataOcupacao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "Constraint PK_QLVAGAOCUP "
			sCmd = sCmd & "Primary Key(CodEmpresa,NroVaga,Competencia,CodPessoa)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(37)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 43 Criando CES_QL_VAGA
		'
Pular37: 
		' CES_QL_VAGA is created after CES_QL_VAGA_OCUPACAO. Neither command has a FOREIGN KEY
		' clause, so this order needs nothing from the database.
		If Not fSeJaExisteTabela("CES_QL_VAGA") Then
			sNomeEvento = "Criando CES_QL_VAGA"
			sCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_VAGA ("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroVaga " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodEmpLotacao " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "CodLotacao " & fTpDado(10, 17, False, 0)
			sCmd = sCmd & "TipoPessoa " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "CodEmpCargo " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "CodCargo " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "CompetenciaCriacao " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "DataCriacao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "Descricao1Vaga " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Descricao2Vaga " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Descricao3Vaga " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Descricao4Vaga " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Observacao1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Observacao2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Observacao3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Observacao4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Desabilitada " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "CompetDesabilitacao " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "DataDesabilitacao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "Situacao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "DataAprovacao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "CodAprovador " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "CodRequisitante " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "Ocupada " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_QLVAGA "
			sCmd = sCmd & "Primary Key(CodEmpresa, NroVaga)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(38)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 44 Criando CES_QL_REQUISICAO_PESSOAL
		'
Pular38: 
		' The key is CodEmpresa plus NroRequisicao. NroVaga and the selection-process columns are
		' plain columns, with no FOREIGN KEY clause.
		If Not fSeJaExisteTabela("CES_QL_REQUISICAO_PESSOAL") Then
			sNomeEvento = "Criando CES_QL_REQUISICAO_PESSOAL"
			sCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_REQUISICAO_PESSOAL ("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroRequisicao " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "DataInclusao " & fTpDado(8, 0, False, 0)
			' 1=Novo Cargo
			' 2=Nova Vaga
			' 3=Substituição
			sCmd = sCmd & "TipoRequisicao " & fTpDado(3, 0, False, 0)
			' 0=Demitido
			' 1=Afastado
			sCmd = sCmd & "TipoSubstituicao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "CodPessoaSubstituido " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "Justificativa1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Justificativa2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Justificativa3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Justificativa4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "NroVaga " & fTpDado(4, 0, False, 0)
			' 1=Recrutamento Interno
			' 2=Recrutamento Externo
			' 3=Recrutamento Misto
			sCmd = sCmd & "OrigemRequisicao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "CodRequisitante " & fTpDado(4, 0, False, 0)
			' 1=Primeiro Turno
			' 2=Segundo Turno
			' 3=Terceiro Turno
			sCmd = sCmd & "Turno " & fTpDado(3, 0, False, 0)
			' 1=Mensal
			' 2=Diário
			' 3=Hora
			sCmd = sCmd & "TipoSalario " & fTpDado(10, 1, False, 0)
			sCmd = sCmd & "Salario " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "CodHorario " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "ObservacaoRequis1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoRequis2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoRequis3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoRequis4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "CodAprovador " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "DataAprovacao " & fTpDado(8, 0, False, 0)
			sCmd = sCmd & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "CodEmpProcSeletivo " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "CodProcSeletivo " & fTpDado(10, 8, False, 0)
			' 1=Aprovada
			' 2=Reprovada
			sCmd = sCmd & "Situacao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_QLREQPESS "
			sCmd = sCmd & "Primary Key(CodEmpresa, NroRequisicao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(39)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 45 Criando RES_PROC_SELETIVO_REQUIS
		'
Pular39: 
		' psrCodEmpresa is passed False and left out of the key, which is only psrCodProcSeletivo
		' plus psrNroRequisicao.
		If Not fSeJaExisteTabela("RES_PROC_SELETIVO_REQUIS") Then
			sNomeEvento = "Criando RES_PROC_SELETIVO_REQUIS"
			sCmd = "CREATE " & mTableComplemento & " TABLE RES_PROC_SELETIVO_REQUIS ("
			sCmd = sCmd & "psrCodEmpresa " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "psrCodProcSeletivo " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "psrNroRequisicao " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "Constraint PK_RESPRSREQUIS "
			sCmd = sCmd & "Primary Key(psrCodProcSeletivo, psrNroRequisicao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(40)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 46 Alterando RES_PROC_SELETIVO
		'
Pular40: 
		' pslVincRequisVaga and pslCodPessoaConsResp are added by two separate steps, each with
		' its own check, so either one can be added without the other.
		If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslVincRequisVaga") Then
			sNomeEvento = "Alterando RES_PROC_SELETIVO"
			sCmd = "ALTER TABLE RES_PROC_SELETIVO" & sInc & sAP
			' Adicionando a coluna 'pslVincRequisVaga' em 'RES_PROC_SELETIVO'
			sCmd = sCmd & "pslVincRequisVaga " & fTpDado(3, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(41)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 47 Alterando RES_PROC_SELETIVO
		'
Pular41: 
		' The second of the two RES_PROC_SELETIVO additions. The pushed 42 resumes at Pular42.
		If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslCodPessoaConsResp") Then
			sNomeEvento = "Alterando RES_PROC_SELETIVO"
			sCmd = "ALTER TABLE RES_PROC_SELETIVO" & sInc & sAP
			' Adicionando a coluna 'pslCodPessoaConsResp' em 'RES_PROC_SELETIVO'
			sCmd = sCmd & "pslCodPessoaConsResp " & fTpDado(4, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(42)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 48 Criando CES_QL_APROVADOR
		'
Pular42: 
		' Keyed by CodPessoa alone, so each person has at most one row.
		If Not fSeJaExisteTabela("CES_QL_APROVADOR") Then
			sNomeEvento = "Criando CES_QL_APROVADOR"
			sCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_APROVADOR ("
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "AprovaVaga " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "AprovaAumentoQuadro " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_QL_APROV "
			sCmd = sCmd & "Primary Key(CodPessoa)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(43)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 49 Criando SAU_PPRA
		'
Pular43: 
		' The key covers CodEmpresa, NroFilial, AnoCompetencia, TipoDescricao and NroSegmento.
		If Not fSeJaExisteTabela("SAU_PPRA") Then
			sNomeEvento = "Criando SAU_PPRA"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_PPRA "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "AnoCompetencia " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "TipoDescricao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "NroSegmento " & fTpDado(3, 0, True, 0)
			'       Esta coluna contém os textos digitados em um campo de numerosas
			'       posições, dividido em segmentos
			sCmd = sCmd & "TextoSegmento " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_SAU_PPRA "
			sCmd = sCmd & "PRIMARY KEY(CodEmpresa, NroFilial, AnoCompetencia, TipoDescricao, NroSegmento) "
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(44)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 50 Criando SAU_EXAME_MEDICO_CUSTO
		'
Pular44: 
		' Keyed by P_EmpExMed, CodExameMedico and CodigoItem.
		If Not fSeJaExisteTabela("SAU_EXAME_MEDICO_CUSTO") Then
			sNomeEvento = "Criando SAU_EXAME_MEDICO_CUSTO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_EXAME_MEDICO_CUSTO "
			sCmd = sCmd & "("
			sCmd = sCmd & "P_EmpExMed " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "CodExameMedico " & fTpDado(10, 10, True, 0)
			sCmd = sCmd & "CodigoItem " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "Descricao " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Valor " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_E_M_CUSTO "
			sCmd = sCmd & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodigoItem) "
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(45)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 51 Criando SAU_EXAME_MEDICO_CUSTO_PESSOA
		'
Pular45: 
		' Repeats the key columns of SAU_EXAME_MEDICO_CUSTO and adds CodPessoa and DataExame, so a
		' cost item can be recorded once per person per exam date.
		If Not fSeJaExisteTabela("SAU_EXAME_MEDICO_CUSTO_PESSOA") Then
			sNomeEvento = "Criando SAU_EXAME_MEDICO_CUSTO_PESSOA"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_EXAME_MEDICO_CUSTO_PESSOA "
			sCmd = sCmd & "("
			sCmd = sCmd & "P_EmpExMed " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "CodExameMedico " & fTpDado(10, 10, True, 0)
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "DataExame " & fTpDado(8, 0, True, 0)
			sCmd = sCmd & "CodigoItem " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "Valor " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_E_M_C_PESSOA "
			sCmd = sCmd & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodPessoa, DataExame, CodigoItem) "
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(46)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 52 Criando SAU_LOTACAO_LOCAL_DESCRICAO
		'
Pular46: 
		' Same segmented layout as SAU_PPRA, with CodLotacao in place of AnoCompetencia in the
		' key.
		If Not fSeJaExisteTabela("SAU_LOTACAO_LOCAL_DESCRICAO") Then
			sNomeEvento = "Criando SAU_LOTACAO_LOCAL_DESCRICAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_LOTACAO_LOCAL_DESCRICAO "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "CodLotacao " & fTpDado(10, 250, True, 0)
			sCmd = sCmd & "TipoDescricao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "NroSegmento " & fTpDado(3, 0, True, 0)
			'       Esta coluna contém os textos digitados em um campo de numerosas
			'       posições, dividido em segmentos
			sCmd = sCmd & "TextoSegmento " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_LOT_LCL_DESC "
			sCmd = sCmd & "PRIMARY KEY(CodEmpresa, NroFilial, CodLotacao, TipoDescricao, NroSegmento) "
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(47)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 53 Alterando TRN_CURSO
		'
Pular47: 
		' Seven description columns, crsDescricao5 to crsDescricao11, guarded by crsDescricao5.
		If Not fSeJaExisteColuna("TRN_CURSO", "crsDescricao5") Then
			sNomeEvento = "Alterando TRN_CURSO"
			sCmd = "ALTER TABLE TRN_CURSO" & sInc & sAP
			' Adicionando a coluna 'crsDescricao5' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao5 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao6' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao6 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao7' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao7 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao8' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao8 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao9' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao9 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao10' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao10 " & fTpDado(10, 250, False, 3)
			' Adicionando a coluna 'crsDescricao11' em 'TRN_CURSO'
			sCmd = sCmd & "crsDescricao11 " & fTpDado(10, 250, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(48)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 54 Alterando SELECAO_RESCISAO
		'
Pular48: 
		' A single column with its own check. The pushed 49 resumes at Pular49.
		If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscInformacaoCaixa") Then
			sNomeEvento = "Alterando SELECAO_RESCISAO"
			sCmd = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
			' Adicionando a coluna 'rscInformacaoCaixa' em 'SELECAO_RESCISAO'
			sCmd = sCmd & "rscInformacaoCaixa " & fTpDado(10, 250, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(49)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 55 Alterando SINDICATO
		'
Pular49: 
		' This step is unconditional like steps 1 and 2, so the sinNomeSindicato change is issued
		' on every run before the addition check at Pular50.
		sNomeEvento = "Alterando SINDICATO"
		sCmd = "ALTER TABLE SINDICATO" & sAlt & sAP
		' Modificando a coluna 'sinNomeSindicato' em 'SINDICATO'
		sCmd = sCmd & "sinNomeSindicato " & fTpDado(10, 70, False, 2)
		sCmd = sCmd & sFP
		sPassos.Push(50)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 56 Alterando SINDICATO
		'
Pular50: 
		' Six columns are added together, guarded by sinEstabilServMilitar.
		If Not fSeJaExisteColuna("SINDICATO", "sinEstabilServMilitar") Then
			sNomeEvento = "Alterando SINDICATO"
			sCmd = "ALTER TABLE SINDICATO" & sInc & sAP
			' Adicionando a coluna 'sinEstabilServMilitar' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilServMilitar " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'sinEstabilAfastPrevidenciario' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilAfastPrevidenciario " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'sinEstabilAfastAcidentario' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilAfastAcidentario " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'sinEstabilOutroAfast1' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilOutroAfast1 " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'sinEstabilOutroAfast2' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilOutroAfast2 " & fTpDado(3, 0, False, 3)
			' Adicionando a coluna 'sinEstabilOutroAfast3' em 'SINDICATO'
			sCmd = sCmd & "sinEstabilOutroAfast3 " & fTpDado(3, 0, False, 4)
			sCmd = sCmd & sFP
			sPassos.Push(51)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 57 Alterando REM_CONTROLE_CALCULO
		'
Pular51: 
		' A single column with its own check. The pushed 52 resumes at Pular52.
		If Not fSeJaExisteColuna("REM_CONTROLE_CALCULO", "SelRegional") Then
			sNomeEvento = "Alterando REM_CONTROLE_CALCULO"
			sCmd = "ALTER TABLE REM_CONTROLE_CALCULO" & sInc & sAP
			' Adicionando a coluna 'SelRegional' em 'REM_CONTROLE_CALCULO'
			sCmd = sCmd & "SelRegional " & fTpDado(10, 10, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(52)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 58 Alterando PESSOA_FUNC
		'
Pular52: 
		' A single column with its own check. The pushed 53 resumes at Pular53.
		If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodPessoaSupervAdic") Then
			sNomeEvento = "Alterando PESSOA_FUNC"
			sCmd = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			' Adicionando a coluna 'pfuCodPessoaSupervAdic' em 'PESSOA_FUNC'
			sCmd = sCmd & "pfuCodPessoaSupervAdic " & fTpDado(4, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(53)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 59 Criando SIS_RESTRICAO_EFL_USR
		'
Pular53: 
		' The key has five columns, and the table has no other columns.
		If Not fSeJaExisteTabela("SIS_RESTRICAO_EFL_USR") Then
			sNomeEvento = "Criando SIS_RESTRICAO_EFL_USR"
			sCmd = "CREATE " & mTableComplemento & " TABLE SIS_RESTRICAO_EFL_USR "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodEmpresaLocal " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroEstacaoLocal " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "CodLotacao " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "Constraint PK_REST_EFL_USR "
			sCmd = sCmd & "Primary Key(CodEmpresaLocal, NroEstacaoLocal, CodEmpresa, NroFilial, CodLotacao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(54)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 60 Criando TRN_AVALEFIC_FICHADET
		'
Pular54: 
		' Mirrors CRL_ENTRADM_FICHADET under a different name, using the same column-based test on
		' efdCodFicha.
		If Not fSeJaExisteColuna("TRN_AVALEFIC_FICHADET", "efdCodFicha") Then
			sNomeEvento = "Criando TRN_AVALEFIC_FICHADET"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_FICHADET ("
			sCmd = sCmd & "efdCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "efdCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICFD "
			sCmd = sCmd & "Primary Key(efdCodFicha,efdCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(55)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 61 Criando TRN_AVALEFIC_FICHAHDR
		'
Pular55: 
		' Like CRL_ENTRADM_FICHAHDR, with an extra efhHabilitado column.
		If Not fSeJaExisteColuna("TRN_AVALEFIC_FICHAHDR", "efhCodFicha") Then
			sNomeEvento = "Criando TRN_AVALEFIC_FICHAHDR"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_FICHAHDR ("
			sCmd = sCmd & "efhCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "efhDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "efhHabilitado " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICFH "
			sCmd = sCmd & "Primary Key(efhCodFicha)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(56)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 62 Criando TRN_AVALEFIC_INDIV
		'
Pular56: 
		' The key has eight columns, three more than CRL_ENTRADM_INDIV: einCodEmpCurso,
		' einCodCurso and einCodEvento.
		If Not fSeJaExisteColuna("TRN_AVALEFIC_INDIV", "einCodEmpresa") Then
			sNomeEvento = "Criando TRN_AVALEFIC_INDIV"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_INDIV ("
			sCmd = sCmd & "einCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "einCodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "einCodEmpCurso " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "einCodCurso " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "einCodEvento " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "einCodFicha " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "einNroFicha " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "einCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "einColunaResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICINDV "
			sCmd = sCmd & "Primary Key(einCodEmpresa,einCodPessoa,einCodEmpCurso,einCodCurso,einCodEvento,einCodFicha,einNroFicha,einCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(57)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 63 Criando TRN_AVALEFIC_QUESTAO
		'
Pular57: 
		If Not fSeJaExisteColuna("TRN_AVALEFIC_QUESTAO", "eqsCodQuestao") Then
			sNomeEvento = "Criando TRN_AVALEFIC_QUESTAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_QUESTAO ("
			sCmd = sCmd & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "eqsTexto " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "eqsTexto1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICQST "
			sCmd = sCmd & "Primary Key(eqsCodQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(58)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 64 Criando TRN_AVALEFIC_TABIMP
		'
Pular58: 
		' Same columns and ten-column key as CRL_ENTRADM_TABIMP.
		If Not fSeJaExisteColuna("TRN_AVALEFIC_TABIMP", "etiNroEstacao") Then
			sNomeEvento = "Criando TRN_AVALEFIC_TABIMP"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_TABIMP ("
			sCmd = sCmd & "etiNroEstacao " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiNroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiCodLotacao " & fTpDado(10, 17, True, 0)
			sCmd = sCmd & "etiCodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiCompetencia " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "etiTipo " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiNroQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etiCodQuestao " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTituloColuna " & fTpDado(10, 80, False, 0)
			sCmd = sCmd & "etiFreqResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiPercentual " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "etiNroOrdem " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICIMPR "
			sCmd = sCmd & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiCodPessoa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(59)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 65 Criando TRN_AVALEFIC_TPQUESTAO
		'
Pular59: 
		If Not fSeJaExisteColuna("TRN_AVALEFIC_TPQUESTAO", "etqTipoQuestao") Then
			sNomeEvento = "Criando TRN_AVALEFIC_TPQUESTAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_AVALEFIC_TPQUESTAO ("
			sCmd = sCmd & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etqDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "etqTipoResposta " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "etqNroColunas " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICTPQS "
			sCmd = sCmd & "Primary Key(etqTipoQuestao)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(60)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 66 Criando TRN_QUESTAOAVAL_GRUPO
		'
Pular60: 
		' Keyed by egrCodGrupo, created under the column-based test.
		If Not fSeJaExisteColuna("TRN_QUESTAOAVAL_GRUPO", "egrCodGrupo") Then
			sNomeEvento = "Criando TRN_QUESTAOAVAL_GRUPO"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_QUESTAOAVAL_GRUPO ("
			sCmd = sCmd & "egrCodGrupo " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "egrDenominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICQGR "
			sCmd = sCmd & "Primary Key(egrCodGrupo)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(61)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 67 Criando TRN_TPQUESTAOAVAL_TITCOL
		'
Pular61: 
		' The last table created by a column-based test. It pairs etcTipoQuestao with etcNroOrdem.
		If Not fSeJaExisteColuna("TRN_TPQUESTAOAVAL_TITCOL", "etcTipoQuestao") Then
			sNomeEvento = "Criando TRN_TPQUESTAOAVAL_TITCOL"
			sCmd = "CREATE " & mTableComplemento & " TABLE TRN_TPQUESTAOAVAL_TITCOL ("
			sCmd = sCmd & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etcNroOrdem " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "etcTituloColuna " & fTpDado(10, 80, False, 0)
			sCmd = sCmd & "Constraint PK_AVALEFICTPQT "
			sCmd = sCmd & "Primary Key(etcTipoQuestao,etcNroOrdem)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(62)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 68 Alterando DEPENDENTE
		'
Pular62: 
		' A single column with its own check. The pushed 63 resumes at Pular63.
		If Not fSeJaExisteColuna("DEPENDENTE", "depDataExcAssMedDirf") Then
			sNomeEvento = "Alterando DEPENDENTE"
			sCmd = "ALTER TABLE DEPENDENTE" & sInc & sAP
			' Adicionando a coluna 'depDataExcAssMedDirf' em 'DEPENDENTE'
			sCmd = sCmd & "depDataExcAssMedDirf " & fTpDado(8, 0, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(63)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 69 Criando AVD_CONCEITO_AVALIACAO
		'
Pular63: 
		' Only a run that creates AVD_CONCEITO_AVALIACAO goes on to the nine INSERTs and the
		' SIS_RECURSO_SISTEMA lookup. When the table exists, the jump to Pular74 skips all of
		' them, so seed rows are not inserted a second time.
		If Not fSeJaExisteTabela("AVD_CONCEITO_AVALIACAO") Then
			sNomeEvento = "Criando AVD_CONCEITO_AVALIACAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE AVD_CONCEITO_AVALIACAO "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodConceito " & fTpDado(3, 3, True, 0)
			sCmd = sCmd & "Descricao " & fTpDado(10, 50, False, 0)
			sCmd = sCmd & "Constraint PK_AVD_CONCEITO "
			sCmd = sCmd & "Primary Key(CodConceito)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(64)
			GoTo Proximo1
		Else
			GoTo Pular74
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 70 Populando AVD_CONCEITO_AVALIACAO
		'
Pular64: 
		' Seed rows are chained: each INSERT pushes the next number, 65 to 73, so the dispatcher
		' walks Pular65 to Pular72 in turn and then reaches the resource lookup at Pular73.
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "1,"
		sCmd = sCmd & "'Ruim: Não atende as expectativas.'"
		sCmd = sCmd & ")"
		sPassos.Push(65)
		GoTo Proximo1
		
Pular65: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "2,"
		sCmd = sCmd & "'Regular: Atende as expectativas parcialmente.'"
		sCmd = sCmd & ")"
		sPassos.Push(66)
		GoTo Proximo1
		
Pular66: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "3,"
		sCmd = sCmd & "'Bom: Atende as expectativas.'"
		sCmd = sCmd & ")"
		sPassos.Push(67)
		GoTo Proximo1
		
Pular67: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "4,"
		sCmd = sCmd & "'Ótimo: Atende as expectativas plenamente.'"
		sCmd = sCmd & ")"
		sPassos.Push(68)
		GoTo Proximo1
		
Pular68: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "5,"
		sCmd = sCmd & "'Excelente: Supera as expectativas.'"
		sCmd = sCmd & ")"
		sPassos.Push(69)
		GoTo Proximo1
		
Pular69: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "6,"
		' Codes 6 to 9 use the same INSERT shape with no description text, so a newly created
		' table receives codes 1 to 9.
		sCmd = sCmd & "''"
		sCmd = sCmd & ")"
		sPassos.Push(70)
		GoTo Proximo1
		
Pular70: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "7,"
		sCmd = sCmd & "''"
		sCmd = sCmd & ")"
		sPassos.Push(71)
		GoTo Proximo1
		
Pular71: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "8,"
		sCmd = sCmd & "''"
		sCmd = sCmd & ")"
		sPassos.Push(72)
		GoTo Proximo1
		
Pular72: 
		sCmd = "INSERT INTO AVD_CONCEITO_AVALIACAO "
		sCmd = sCmd & "("
		sCmd = sCmd & "CodConceito,"
		sCmd = sCmd & "Descricao"
		sCmd = sCmd & ")"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "9,"
		sCmd = sCmd & "''"
		sCmd = sCmd & ")"
		sPassos.Push(73)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 71 Incluindo Novo Processo SIS_RECURSO_SISTEMA-M.18
		'
Pular73: 
		sCmd = "SELECT NroModulo, ItemKey"
		sCmd = sCmd & " FROM "
		sCmd = sCmd & "SIS_RECURSO_SISTEMA"
		sCmd = sCmd & " WHERE "
		sCmd = sCmd & "NroModulo = 18"
		sCmd = sCmd & " AND "
		sCmd = sCmd & "ItemKey = 'M18.01.025.000'"
		' This query runs directly on mHdlADO rather than through ExecutaComando, so it is not
		' counted in iStep and not passed to AtualizaPostgres. Its recordset stays in rs until
		' Finaliza hands it to sFechaRecordset769.
		rs = mHdlADO.Execute(sCmd, , 0)
		
		' EOF right after opening means no row matched. Only then is the INSERT built and step 74
		' pushed; otherwise execution falls through to Pular74.
		If rs.EOF Then
			sCmd = "INSERT INTO SIS_RECURSO_SISTEMA "
			sCmd = sCmd & "("
			sCmd = sCmd & "NroModulo,"
			sCmd = sCmd & "RootKey,"
			sCmd = sCmd & "ItemKey,"
			sCmd = sCmd & "Indentacao,"
			sCmd = sCmd & "NodoFolha,"
			sCmd = sCmd & "ItemID,"
			sCmd = sCmd & "Descricao,"
			sCmd = sCmd & "TratamSeguranca,"
			sCmd = sCmd & "PrivilegioPadrao"
			sCmd = sCmd & ")"
			sCmd = sCmd & " VALUES "
			sCmd = sCmd & "("
			sCmd = sCmd & "18,"
			sCmd = sCmd & "'M18.01.000.000',"
			sCmd = sCmd & "'M18.01.025.000',"
			sCmd = sCmd & "2,"
			sCmd = sCmd & "1,"
			sCmd = sCmd & "'CONCEITOAV',"
			sCmd = sCmd & "'Conceitos de Avaliação',"
			sCmd = sCmd & "0,"
			sCmd = sCmd & "'1111'"
			sCmd = sCmd & ")"
			' The pushed 74 resumes at Pular74, the same place the fall-through reaches when the
			' row already exists.
			sPassos.Push(74)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 80 Criando SAU_POS_ACIDENTE_TRABALHO
		'
Pular74: 
		' The key has five columns; TextoSequencia holds the text for each NumeroSequencia.
		If Not fSeJaExisteTabela("SAU_POS_ACIDENTE_TRABALHO") Then
			sNomeEvento = "Criando SAU_POS_ACIDENTE_TRABALHO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_POS_ACIDENTE_TRABALHO "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "DataInicioAfast " & fTpDado(8, 0, True, 0)
			sCmd = sCmd & "TipoAfastamento " & fTpDado(10, 2, True, 0)
			sCmd = sCmd & "TipoTexto " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "NumeroSequencia " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "TextoSequencia " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "Constraint PK_SAU_POS_ACID "
			sCmd = sCmd & "Primary Key(CodPessoa, DataInicioAfast, TipoAfastamento, TipoTexto, NumeroSequencia)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(75)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 81 Criando  BANCO
		'
Pular75: 
		' The four BANCO tables below are created independently, each with its own existence
		' check, so a run that finds some of them already present creates only the rest.
		If Not fSeJaExisteTabela("BANCO") Then
			sNomeEvento = "Criando BANCO"
			sCmd = "CREATE " & mTableComplemento & " TABLE BANCO "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodBanco " & fTpDado(10, 6, True, 0)
			sCmd = sCmd & "Denominacao " & fTpDado(10, 70, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_BANCO "
			sCmd = sCmd & "PRIMARY KEY(CodBanco)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(76)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 82 Criando  BANCO_AGENCIA_EMPRESA
		'
Pular76: 
		' The key is CodEmpresa, NroFilial and CodBacen; the account and agreement columns sit
		' outside it.
		If Not fSeJaExisteTabela("BANCO_AGENCIA_EMPRESA") Then
			sNomeEvento = "Criando BANCO_AGENCIA_EMPRESA"
			sCmd = "CREATE " & mTableComplemento & " TABLE BANCO_AGENCIA_EMPRESA "
			sCmd = sCmd & "("
			sCmd = sCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "NroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "CodBacen " & fTpDado(10, 6, True, 0)
			sCmd = sCmd & "CodBancoAgencia " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "NroDigCCorrente " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "NroConvenio " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_BCO_AGC_EMP "
			sCmd = sCmd & "PRIMARY KEY(CodEmpresa, NroFilial, CodBacen)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(77)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 83 Criando  BANCO_AGRUPAMENTO
		'
Pular77: 
		' Keyed by bcaCodAgrup alone.
		If Not fSeJaExisteTabela("BANCO_AGRUPAMENTO") Then
			sNomeEvento = "Criando BANCO_AGRUPAMENTO"
			sCmd = "CREATE " & mTableComplemento & " TABLE BANCO_AGRUPAMENTO "
			sCmd = sCmd & "("
			sCmd = sCmd & "bcaCodAgrup " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "bcaDenominacao " & fTpDado(10, 50, False, 0)
			sCmd = sCmd & "bcaIdentEmp " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "bcaAgenciaEmp " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "bcaDigAgenEmp " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "bcaNroRazaoContaEmp " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "bcaContaEmp " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "bcaDigContaEmp " & fTpDado(10, 2, False, 0)
			sCmd = sCmd & "bcaNroContrato " & fTpDado(10, 20, False, 0)
			sCmd = sCmd & "bcaFilialCentralizada " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "bcaSequencial " & fTpDado(10, 10, False, 0)
			sCmd = sCmd & "bcaReserva " & fTpDado(10, 30, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_BANCO_AGRUP "
			sCmd = sCmd & "PRIMARY KEY(bcaCodAgrup)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(78)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 84 Criando  BANCO_GRUPO
		'
Pular78: 
		' Pairs bcgCodAgrup with bcgCodBancoAgencia as a two-column key.
		If Not fSeJaExisteTabela("BANCO_GRUPO") Then
			sNomeEvento = "Criando BANCO_GRUPO"
			sCmd = "CREATE " & mTableComplemento & " TABLE BANCO_GRUPO "
			sCmd = sCmd & "("
			sCmd = sCmd & "bcgCodAgrup " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "bcgCodBancoAgencia " & fTpDado(10, 8, True, 0)
			sCmd = sCmd & "CONSTRAINT PK_BANCO_GRUPO "
			sCmd = sCmd & "PRIMARY KEY(bcgCodAgrup, bcgCodBancoAgencia)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(79)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 84 Criando  C_GRA002
		'
Pular79: 
		' Section numbers in these header comments do not follow the pushed step numbers. Only the
		' pushed number and its Pular label drive execution.
		If Not fSeJaExisteTabela("C_GRA002") Then
			sNomeEvento = "Criando C_GRA002"
			sCmd = "CREATE " & mTableComplemento & " TABLE C_GRA002 "
			sCmd = sCmd & "("
			sCmd = sCmd & "graCodEmpresa " & fTpDado(10, 3, True, 0)
			sCmd = sCmd & "graNroFilial " & fTpDado(3, 0, True, 0)
			sCmd = sCmd & "graCodTipoPessoa " & fTpDado(10, 2, True, 0)
			sCmd = sCmd & "graNroMatrExterno " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "graCodPessoa " & fTpDado(4, 0, False, 0)
			sCmd = sCmd & "graContaCorrente " & fTpDado(10, 50, False, 0)
			sCmd = sCmd & "graDigContaCorrente " & fTpDado(10, 50, False, 0)
			sCmd = sCmd & "graValor " & fTpDado(7, 0, False, 0)
			sCmd = sCmd & "graOcorrencia " & fTpDado(10, 50, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_C_GRA002 "
			sCmd = sCmd & "PRIMARY KEY(graCodEmpresa, graNroFilial, graCodTipoPessoa, graNroMatrExterno)"
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(80)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 85 Criando  ESTRUTURA_CHEFIAS
		'
Pular80: 
		' Keyed by eccCodPessoa alone, so each person has at most one row.
		If Not fSeJaExisteTabela("ESTRUTURA_CHEFIAS") Then
			sNomeEvento = "Criando ESTRUTURA_CHEFIAS"
			sCmd = "CREATE " & mTableComplemento & " TABLE ESTRUTURA_CHEFIAS "
			sCmd = sCmd & "("
			sCmd = sCmd & "eccCodPessoa " & fTpDado(4, 0, True, 0)
			sCmd = sCmd & "eccEstrutEspecifica " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "eccEstrutNavegacao " & fTpDado(10, 250, False, 0)
			sCmd = sCmd & "eccNivelChefia " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "eccCodEmpresa " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "eccNroFilial " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "eccCodEmpLotac " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "eccCodLotacao " & fTpDado(10, 17, False, 0)
			sCmd = sCmd & "eccCodEmpCargo " & fTpDado(10, 3, False, 0)
			sCmd = sCmd & "eccCodCargo " & fTpDado(10, 8, False, 0)
			sCmd = sCmd & "eccCodGPS " & fTpDado(3, 0, False, 0)
			sCmd = sCmd & "CONSTRAINT PK_ESTRUTCHEFIA "
			sCmd = sCmd & "PRIMARY KEY(eccCodPessoa) "
			If mClasseBD = 1 Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			sPassos.Push(81)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 86 Alterando  MOV_FINANCEIRO_HEADER
		'
Pular81: 
		' Both MOV_FINANCEIRO_HEADER commands run only when the table exists and
		' ID_ANEXO_SIM_NAO_DOC is missing. The first changes ID_EMP_COD_FIN_CONTABIL, then Pular82
		' adds three columns. If either check fails, execution jumps to Pular83.
		If fSeJaExisteTabela("MOV_FINANCEIRO_HEADER") Then
			If Not fSeJaExisteColuna("MOV_FINANCEIRO_HEADER", "ID_ANEXO_SIM_NAO_DOC") Then
				sNomeEvento = "Alterando MOV_FINANCEIRO_HEADER"
				' The column change and the three additions are separate commands, pushed as 82
				' and 83.
				sCmd = "ALTER TABLE MOV_FINANCEIRO_HEADER" & sAlt & sAP
				' Modificando a coluna 'ID_EMP_COD_FIN_CONTABIL' em 'MOV_FINANCEIRO_HEADER'
				sCmd = sCmd & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 4, False, 2)
				sCmd = sCmd & sFP
				sPassos.Push(82)
				GoTo Proximo1
			Else
				GoTo Pular83
			End If
		Else
			GoTo Pular83
		End If
		
Pular82: 
		' Reached only when 82 is popped. sNomeEvento still holds the text set in the previous
		' step.
		sCmd = "ALTER TABLE MOV_FINANCEIRO_HEADER" & sInc & sAP
		' Adicionando a coluna 'ID_ANEXO_SIM_NAO_DOC' em 'MOV_FINANCEIRO_HEADER'
		sCmd = sCmd & "ID_ANEXO_SIM_NAO_DOC " & fTpDado(10, 1, False, 3)
		' Adicionando a coluna 'ID_SQPROCESSO' em 'MOV_FINANCEIRO_HEADER'
		sCmd = sCmd & "ID_SQPROCESSO " & fTpDado(10, 9, False, 3)
		' Adicionando a coluna 'ID_SQREGISTRO' em 'MOV_FINANCEIRO_HEADER'
		sCmd = sCmd & "ID_SQREGISTRO " & fTpDado(10, 9, False, 4)
		sCmd = sCmd & sFP
		sPassos.Push(83)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 87 Alterando  MOV_FINANCEIRO_DETALHE
		'
Pular83: 
		' Unlike the header step, this one has no column check: whenever the table exists, the
		' column change is issued again on every run.
		If fSeJaExisteTabela("MOV_FINANCEIRO_DETALHE") Then
			sNomeEvento = "Alterando MOV_FINANCEIRO_DETALHE"
			sCmd = "ALTER TABLE MOV_FINANCEIRO_DETALHE" & sAlt & sAP
			' Modificando a coluna 'ID_EMP_COD_FIN_CONTABIL' em 'MOV_FINANCEIRO_DETALHE'
			sCmd = sCmd & "ID_EMP_COD_FIN_CONTABIL " & fTpDado(10, 4, False, 2)
			sCmd = sCmd & sFP
			sPassos.Push(84)
			GoTo Proximo1
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 88 Alterando FIN_ESPECIE_PAGTO
		'
Pular84: 
		' Needs both the table and a missing IdAnexoSimNaoDoc. Otherwise execution falls through
		' to Pular85.
		If fSeJaExisteTabela("FIN_ESPECIE_PAGTO") Then
			If Not fSeJaExisteColuna("FIN_ESPECIE_PAGTO", "IdAnexoSimNaoDoc") Then
				sNomeEvento = "Alterando FIN_ESPECIE_PAGTO"
				sCmd = "ALTER TABLE FIN_ESPECIE_PAGTO" & sInc & sAP
				' Adicionando a coluna 'IdAnexoSimNaoDoc' em 'FIN_ESPECIE_PAGTO'
				sCmd = sCmd & "IdAnexoSimNaoDoc " & fTpDado(3, 0, False, 2)
				sCmd = sCmd & sFP
				sPassos.Push(85)
				GoTo Proximo1
			End If
		End If
		
		'---------------------------------------------------------------------------------------------------------------------
		' 89 Remover Campos SIS_CODEXEC
		'
Pular85: 
		' This step has no check and no WHERE clause, so every row of SIS_CODEXEC is deleted on
		' each run of this update.
		sNomeEvento = "Removendo código executável das regras SIS_CODEXEC"
		sCmd = "DELETE FROM SIS_CODEXEC"
		sPassos.Push(86)
		GoTo Proximo1
		
		'---------------------------------------------------------------------------------------------------------------------
		' 90 Ultima tarefa: Alterando DB_VERSAO
		'
Pular86: 
		sNomeEvento = "Alterando DB_VERSAO"
		' Removes any earlier row for this version tag, so after the INSERT that follows a single
		' row holds it, even on a rerun.
		sCmd = "DELETE FROM DB_VERSAO WHERE dbvVersao = '" & "7770SP17" & "'"
		sPassos.Push(87)
		GoTo Proximo1
		
Pular87: 
		sCmd = "INSERT INTO DB_VERSAO VALUES("
		' DB_VERSAO is filled by position: the tag first, then today's date. The date is formatted
		' as day/month/year text and handed with mClasseBD to oLib.CR_fFormatDataEdit, whose
		' result goes directly into the VALUES list.
		sCmd = sCmd & "'" & "7770SP17" & "'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
		' Unlike the other steps, this one has no GoTo and falls straight into Proximo1.
		sPassos.Push(88)
		
' Single way into execution: every step arrives here by GoTo, except the version insert, which
' falls through.
Proximo1: 
		GoTo ExecutaComando
		
' Reached only when 88 is popped, after the version row was inserted or after the user chose to
' continue past its failure. Progress is forced to 100 whatever iStep reached.
Pular88: 
		oProg.CR_SetProgresso("Setando Versão", 100)
		' The success path sets the result to "". The tablespace exit and TrataErro set message
		' text instead.
		fSvcPack17 = ""
' Shared cleanup for success and for a stopped update. The early tablespace exit does not pass
' through here.
Finaliza: 
		
		' rs is assigned only when the SIS_RECURSO_SISTEMA lookup ran in this call, so otherwise
		' sFechaRecordset769 receives Nothing here.
		sFechaRecordset769(rs)
		rs = Nothing
		oProg.CR_Termina()
		Exit Function
TrataErro: 
		' The message combines the error number and description, the current sNomeEvento and the
		' full SQL text. For UPDATE and INSERT steps, the event name is the one left by an earlier
		' step.
		sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sNomeEvento & vbNewLine & sCmd
		' The user's answer decides between continuing past this error and stopping the whole
		' update.
		If VB6Methods.MsgBox6(sMsg & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			' Resume Next continues at the statement after the one that failed. For a failed
			' Execute that is the rest of ExecutaComando, so the step is counted, the stack is
			' popped and the next step starts, skipping the failed command.
			Resume Next
		End If
		' Choosing No makes the message the function's result, and the remaining steps do not run.
		fSvcPack17 = sMsg
		' Resume Finaliza clears the error state and jumps to cleanup. No transaction is opened in
		' this function, so commands already executed stay applied.
		Resume Finaliza
		
ExecutaComando: 
		
		' Each command is first passed to AtualizaPostgres and then executed on mHdlADO. Any
		' recordset the Execute call returns is not kept.
		AtualizaPostgres(sCmd)
		mHdlADO.Execute(sCmd)
		
		' Only for database class 0 is each CREATE TABLE followed by sSetPermiteStrNula on the new
		' table. ALTER, UPDATE, INSERT and DELETE commands make InStr return 0 and are skipped.
		If mClasseBD = 0 Then
			' Returns 1 for CREATE commands, since they all start with this prefix.
			iPatchInicial = InStr(sCmd, "CREATE " & mTableComplemento & " TABLE")
			If iPatchInicial Then
				' Position of the first "(", which opens the column list, since no table name here
				' contains one.
				iPatchFinal = InStr(sCmd, "(")
				' The name is read from just after the CREATE prefix, whose length follows
				' mTableComplemento. Trim removes the spaces around it.
				sNomeTabela = Trim(Mid(sCmd, iPatchInicial + Len("CREATE " & mTableComplemento & " TABLE"), iPatchFinal - iPatchInicial - Len("CREATE " & mTableComplemento & " TABLE")))
				' Example with a one-character mTableComplemento and sCmd = "CREATE x TABLE
				' CPJ_VARA (": the prefix is 14 long, iPatchInicial is 1 and "(" is at 25. Mid
				' starts at 15 and takes 25 - 1 - 14 = 10 characters, " CPJ_VARA ", which Trim
				' turns into CPJ_VARA.
				sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		
		' Counted only for commands that reached this point; skipped steps never get here. With
		' all 88 commands executed, progress ends at 88 × 100/88 = 100. After 44 commands it reads
		' 44 × 1.136… = 50.
		iStep = iStep + 1
		' CR_SetProgresso's return value lands in iPatchInicial. The next CREATE check reassigns
		' that variable before reading it, so table-name extraction is not affected.
		iPatchInicial = oProg.CR_SetProgresso(sNomeEvento, iStep * dMultiplicador)
		VB6Methods.DoEvents6()
		
Retorno: 
		' An empty stack means execution reached the dispatcher without a pushed step number.
		' Raising an error sends control to TrataErro instead of popping an empty stack.
		If sPassos.Count = 0 Then
			Err.Raise(3)
		End If
		' Dispatcher: the popped number selects the label just after the step that pushed it. A
		' new step needs a new pushed number, its own Pular label and a Case here. The 88 in
		' dMultiplicador and the final Case must stay in step with the last number.
		Select Case sPassos.Pop()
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
			Case 7
				GoTo Pular7
			Case 8
				GoTo Pular8
			Case 9
				GoTo Pular9
			Case 10
				GoTo Pular10
			Case 11
				GoTo Pular11
			Case 12
				GoTo Pular12
			Case 13
				GoTo Pular13
			Case 14
				GoTo Pular14
			Case 15
				GoTo Pular15
			Case 16
				GoTo Pular16
			Case 17
				GoTo Pular17
			Case 18
				GoTo Pular18
			Case 19
				GoTo Pular19
			Case 20
				GoTo Pular20
			Case 21
				GoTo Pular21
			Case 22
				GoTo Pular22
			Case 23
				GoTo Pular23
			Case 24
				GoTo Pular24
			Case 25
				GoTo Pular25
			Case 26
				GoTo Pular26
			Case 27
				GoTo Pular27
			Case 28
				GoTo Pular28
			Case 29
				GoTo Pular29
			Case 30
				GoTo Pular30
			Case 31
				GoTo Pular31
			Case 32
				GoTo Pular32
			Case 33
				GoTo Pular33
			Case 34
				GoTo Pular34
			Case 35
				GoTo Pular35
			Case 36
				GoTo Pular36
			Case 37
				GoTo Pular37
			Case 38
				GoTo Pular38
			Case 39
				GoTo Pular39
			Case 40
				GoTo Pular40
			Case 41
				GoTo Pular41
			Case 42
				GoTo Pular42
			Case 43
				GoTo Pular43
			Case 44
				GoTo Pular44
			Case 45
				GoTo Pular45
			Case 46
				GoTo Pular46
			Case 47
				GoTo Pular47
			Case 48
				GoTo Pular48
			Case 49
				GoTo Pular49
			Case 50
				GoTo Pular50
			Case 51
				GoTo Pular51
			Case 52
				GoTo Pular52
			Case 53
				GoTo Pular53
			Case 54
				GoTo Pular54
			Case 55
				GoTo Pular55
			Case 56
				GoTo Pular56
			Case 57
				GoTo Pular57
			Case 58
				GoTo Pular58
			Case 59
				GoTo Pular59
			Case 60
				GoTo Pular60
			Case 61
				GoTo Pular61
			Case 62
				GoTo Pular62
			Case 63
				GoTo Pular63
			Case 64
				GoTo Pular64
			Case 65
				GoTo Pular65
			Case 66
				GoTo Pular66
			Case 67
				GoTo Pular67
			Case 68
				GoTo Pular68
			Case 69
				GoTo Pular69
			Case 70
				GoTo Pular70
			Case 71
				GoTo Pular71
			Case 72
				GoTo Pular72
			Case 73
				GoTo Pular73
			Case 74
				GoTo Pular74
			Case 75
				GoTo Pular75
			Case 76
				GoTo Pular76
			Case 77
				GoTo Pular77
			Case 78
				GoTo Pular78
			Case 79
				GoTo Pular79
			Case 80
				GoTo Pular80
			Case 81
				GoTo Pular81
			Case 82
				GoTo Pular82
			Case 83
				GoTo Pular83
			Case 84
				GoTo Pular84
			Case 85
				GoTo Pular85
			Case 86
				GoTo Pular86
			Case 87
				GoTo Pular87
			Case 88
				GoTo Pular88
		End Select
		' Reached only when a popped number has no Case above. It returns the current result
		' without passing through Finaliza.
		Return fSvcPack17
	End Function
	
End Module
