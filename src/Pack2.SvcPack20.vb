' Brings the database up to update #20 by running 78 numbered SQL steps in a fixed order. Most
' steps create a table or add columns only when an existence check says they are missing. The rest
' are unconditional delete-then-insert pairs for reference rows, and a DB_VERSAO row written last.
' Every statement goes through the shared GravaSQL block: a step pushes its number onto mErrStack
' and jumps there, and GravaSQL executes the statement, advances the progress window, pops the
' number and jumps back to the matching RetN label. A runtime error lands in TrataErro, which lets
' the user skip the failing statement or stop.
Imports VBLibrary

Module Pack2
	
	''' <summary>
	''' Returns an empty string when it reaches the final step, and a message when it stops early.
	''' There are three early stops: the tablespace form reports no tablespaces,
	''' Pack1.fAlimTabAdvDefRecl leaves a message, or the user answers No after an error. A
	''' statement the user chose to skip with Yes leaves no trace in the return value; it shows only
	''' in the message box. Every exit passes through Fim, so the progress window is always closed.
	''' </summary>
	Public Function fSvcPack20() As String
		
		' Return-point stack for GravaSQL. Each step pushes its own number n right before jumping,
		' and the Pop at the end of GravaSQL sends control to label Retn, which sits directly
		' after that step. Each Push is matched by that Pop before the next Push, so the stack
		' holds at most one entry. Adding a step needs a new unique number, a RetN label after it,
		' a Case line in GravaSQL, and a new divisor in pPar.
		Dim mErrStack As New Stack(Of Integer)
		' The handler is set before anything else runs, so an error even in the window setup or
		' the tablespace prompt reaches TrataErro with its Resume choices.
		On Error GoTo TrataErro
		
		Dim sSQL As String = ""
		Dim sAcao As String = ""
		' Counts the statements that GravaSQL has executed. It is a Short because the most it can
		' reach is 78.
		Dim iUltReg As Short
		Dim pPar As Double
		Dim sNomeTabela As String = ""
		' iPos and iPosFecha are used only inside GravaSQL to cut the table name out of a CREATE
		' statement. iPos is then overwritten with the return of CR_SetProgresso, which nothing
		' reads.
		Dim iPos As Short
		Dim iPosFecha As Short
		' Built only in TrataErro. It holds the error number, description, the current sAcao and
		' the last sSQL, and it is both shown in the message box and returned on a No answer.
		Dim sMsgErro As String = ""
		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		
		' The window is configured before the first progress call, so the title and process text
		' are already in place when "Verificação" appears.
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #20"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' Each executed statement moves the bar by pPar points (100 / 78). The first call below
		' already shows one share.
		pPar = 100 / 78
		iUltReg = 0
		' This first call is not counted in iUltReg. CShort(1.28) gives 1, and the first executed
		' statement sets the bar to CShort(1 * 1.28) = 1 again, so the bar only visibly moves from
		' the third statement (3 * 1.28 = 3.85, rounded to 4).
		CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(pPar * 1))
		VB6Methods.DoEvents6()
		
		' The prompt appears only for mClasseBD 1 and only when either tablespace name is empty.
		' Both names are later concatenated into the tablespace clauses of every CREATE, so they
		' must be set before any step runs. Because And evaluates both sides, the two global names
		' are read even when mClasseBD is not 1.
		If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
			sAcao = "Solicitação Tablespaces"
			My.Forms.SPTablespace.Show(1, Nothing)
			' gfTSStatus is read after Show returns. When it is False the function leaves through
			' Fim before any statement runs, so the schema is left unchanged.
			If Not CRRotinas.gfTSStatus Then
				fSvcPack20 = "Tablespaces não informadas!"
				GoTo Fim
			End If
		End If
		
		' sInc, sAP and sFP are filled here and reused by every ALTER below. An ALTER is the
		' table name, then sInc & sAP, then the column list, then sFP.
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' Each column step checks a single table and column pair, so running the update again
		' skips columns that are already there. Here the ALTER adds exactly one column.
		If Not CRRotinas.fSeJaExisteColuna("CRL_FORMACAO_ESCOLAR", "SitValidade") Then
			sAcao = "Alterando CRL_FORMACAO_ESCOLAR"
			' The code adds no commas between column fragments. Whatever separates or ends them
			' comes from sInc, sAP, the return of fTpDado and sFP. In every ALTER the last column
			' passes 4 as the final argument and any earlier column passes 3; every CREATE passes
			' 0.
			sSQL = "ALTER TABLE CRL_FORMACAO_ESCOLAR" & sInc & sAP
			sSQL = sSQL & "SitValidade " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			' The Push must come before the GoTo, because GravaSQL finds its way back only through
			' the popped number; a GoTo without it hits the Count = 0 guard.
			mErrStack.Push(1) : GoTo GravaSQL
		End If
' Control reaches each RetN label in two ways: by falling through when the step was skipped, and
' through the Select in GravaSQL when its statement ran. The label must stay directly after the
' step's End If.
Ret1:
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuActingManager") Then
			sAcao = "Alterando PESSOA_FUNC"
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuActingManager " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(2) : GoTo GravaSQL
		End If
Ret2:
		' CLASSIF has the same three-column shape as IDIOMAS, TPCONHEN, ORGCLASS, MOTRELV, COMARCA
		' and REGIAO, keyed by cadCodDetAssunto. Each of these tables later gets a
		' CARACTERISTICA_HEADER row whose code equals the table name.
		If Not CRRotinas.fSeJaExisteTabela("CLASSIF") Then
			sAcao = "Criando CLASSIF"
			' mTableComplemento sits between CREATE and TABLE. GravaSQL searches for exactly this
			' prefix to find the table name, so the text here and there must stay identical.
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CLASSIF ("
			' In every CREATE of this file, each column named in the Primary Key clause passes
			' True as the third argument to fTpDado. Some non-key columns pass True too, such as
			' Transferencia, Aprovacao and Preponderante.
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_CLASSIF "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			' For mClasseBD 1 the closing parenthesis follows the index tablespace clause, and the
			' data tablespace clause comes after it. Other database classes just close the column
			' list.
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(3) : GoTo GravaSQL
		End If
Ret3:
		If Not CRRotinas.fSeJaExisteTabela("IDIOMAS") Then
			sAcao = "Criando IDIOMAS"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE IDIOMAS ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_IDIOMAS "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(4) : GoTo GravaSQL
		End If
Ret4:
		' Keyed by person and sequence number, so one person can have several rows. CodIdioma uses
		' the same (10, 10) type as the cadCodDetAssunto key of the lookup tables.
		If Not CRRotinas.fSeJaExisteTabela("CRL_IDIOMA") Then
			sAcao = "Criando CRL_IDIOMA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CRL_IDIOMA ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "NroSequencial " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CodIdioma " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "Nivel " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Certificacao " & CRRotinas.fTpDado(10, 50, False, 0)
			sSQL = sSQL & "Pontuacao " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "Classificacao " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "DtExpiracao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Obs1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Obs2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Obs3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Obs4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CRL_IDIOMA "
			sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(5) : GoTo GravaSQL
		End If
Ret5:
		' This is the first of two TPCONHEN checks; the second, at Ret25, is skipped once this one
		' has created the table.
		If Not CRRotinas.fSeJaExisteTabela("TPCONHEN") Then
			sAcao = "Criando TPCONHEN"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPCONHEN ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_TPCONHEN "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(6) : GoTo GravaSQL
		End If
Ret6:
		' The column is added before the TRN_ATRIBUTO row at Ret14, whose values name
		' CRL_CONHEC_ESPECIF and CodTPConhen.
		If Not CRRotinas.fSeJaExisteColuna("CRL_CONHEC_ESPECIF", "CodTPConhen") Then
			sAcao = "Alterando CRL_CONHEC_ESPECIF"
			sSQL = "ALTER TABLE CRL_CONHEC_ESPECIF" & sInc & sAP
			sSQL = sSQL & "CodTPConhen " & CRRotinas.fTpDado(10, 10, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(7) : GoTo GravaSQL
		End If
Ret7:
		' From here to Ret15 every statement runs unconditionally. Deleting by code before
		' inserting keeps a single row per code when the update is run again. The INSERTs give
		' four values by position with no column list, so they depend on the table's column order
		' and count.
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CLASSIF'"
		mErrStack.Push(8) : GoTo GravaSQL
Ret8:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CLASSIF','Classificação Idiomas',1,NULL)"
		mErrStack.Push(9) : GoTo GravaSQL
Ret9:
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='IDIOMAS'"
		mErrStack.Push(10) : GoTo GravaSQL
Ret10:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('IDIOMAS','Idiomas',1,NULL)"
		mErrStack.Push(11) : GoTo GravaSQL
Ret11:
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPCONHEN'"
		mErrStack.Push(12) : GoTo GravaSQL
Ret12:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPCONHEN','Tipo Conhecimento',1,NULL)"
		mErrStack.Push(13) : GoTo GravaSQL
Ret13:
		' sAcao is not reset for the TRN_ATRIBUTO pair, so their progress text and any error
		' message still read "Atualizando Características...".
		sSQL = "DELETE FROM TRN_ATRIBUTO WHERE atrCodAtributo=50"
		mErrStack.Push(14) : GoTo GravaSQL
Ret14:
		' The eleven positional values must match the column order of TRN_ATRIBUTO. The delete
		' just before it, on atrCodAtributo 50, keeps a rerun from adding a second row.
		sSQL = "INSERT INTO TRN_ATRIBUTO VALUES (50,'Conhecimento Específ.-Curríc.','CRL_CONHEC_ESPECIF','CodPessoa','CodTPConhen',0,10,0,'Tipo Conhecimento Específico',20,'PL s/ Car. Tipo Conhecimento Específico')"
		mErrStack.Push(15) : GoTo GravaSQL
Ret15:
		If Not CRRotinas.fSeJaExisteTabela("ORGCLASS") Then
			sAcao = "Criando ORGCLASS"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ORGCLASS ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_ORGCLASS "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(16) : GoTo GravaSQL
		End If
Ret16:
		' Keyed like CRL_IDIOMA. CodOrgaoClasse uses the (10, 10) type of the ORGCLASS key, and
		' Transferencia and Aprovacao pass True although they are not key columns.
		If Not CRRotinas.fSeJaExisteTabela("CRL_ORGAO_CLASSE") Then
			sAcao = "Criando CRL_ORGAO_CLASSE"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CRL_ORGAO_CLASSE ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "NroSequencial " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CodOrgaoClasse " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "NomeConselho " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "NroRegistro " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "DTEmissao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DTValidade " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Estado " & CRRotinas.fTpDado(10, 2, False, 0)
			sSQL = sSQL & "Transferencia " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "EstTransfer " & CRRotinas.fTpDado(10, 2, False, 0)
			sSQL = sSQL & "DTAtualizacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Aprovacao " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Observacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CRLORGCLASSE "
			sSQL = sSQL & "Primary Key(CodPessoa, NroSequencial)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(17) : GoTo GravaSQL
		End If
Ret17:
		sAcao = "Atualizando Características..."
		' The header row for ORGCLASS is written after the ORGCLASS table step at Ret15.
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='ORGCLASS'"
		mErrStack.Push(18) : GoTo GravaSQL
Ret18:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('ORGCLASS','Órgãos de Classe',1,NULL)"
		mErrStack.Push(19) : GoTo GravaSQL
Ret19:
		' Only pfiMobilityJob is checked, but the ALTER adds five columns at once. The batch is
		' therefore all added or all skipped, judged by that single column.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityJob") Then
			sAcao = "Alterando PESSOA_FISICA"
			sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
			sSQL = sSQL & "pfiMobilityJob " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "pfiMobilityPrograma " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "pfiMobilityHome " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "pfiMobilityProgr1 " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pfiMobilityProgr2 " & CRRotinas.fTpDado(8, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(20) : GoTo GravaSQL
		End If
Ret20:
		' pfiMobilityEmailHome has its own check and ALTER, so a database that already had the
		' five-column batch above still receives it.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityEmailHome") Then
			sAcao = "Alterando PESSOA_FISICA"
			sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
			sSQL = sSQL & "pfiMobilityEmailHome " & CRRotinas.fTpDado(10, 100, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(21) : GoTo GravaSQL
		End If
Ret21:
		' The key has five columns, including the user code and the time text. The leading spaces
		' in these fragments only add whitespace to the statement.
		If Not CRRotinas.fSeJaExisteTabela("EML_CONTROLE_AVISO") Then
			sAcao = "Criando EML_CONTROLE_AVISO"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE EML_CONTROLE_AVISO ("
			sSQL = sSQL & " ecaTipoAviso " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & " ecaDataAviso " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & " ecaHoraAviso " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & " ecaCodUsuario " & CRRotinas.fTpDado(10, 15, True, 0)
			sSQL = sSQL & " ecaCodIsolam " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & " ecaCodPessoa " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & " ecaCodUsuarioNovo " & CRRotinas.fTpDado(10, 15, False, 0)
			sSQL = sSQL & " ecaTextoMens " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & " ecaSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & " CONSTRAINT PK_EMLCTRLAVISO "
			sSQL = sSQL & " PRIMARY KEY(ecaTipoAviso,ecaDataAviso,ecaHoraAviso,ecaCodUsuario,ecaCodIsolam) "
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(22) : GoTo GravaSQL
		End If
Ret22:
		' This repeats the Ret6 check. It normally finds the column and skips; it runs only if the
		' earlier ALTER failed and the user chose to continue.
		If Not CRRotinas.fSeJaExisteColuna("CRL_CONHEC_ESPECIF", "CodTPConhen") Then
			sAcao = "Alterando CRL_CONHEC_ESPECIF"
			sSQL = "ALTER TABLE CRL_CONHEC_ESPECIF" & sInc & sAP
			sSQL = sSQL & "CodTPConhen " & CRRotinas.fTpDado(10, 10, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(23) : GoTo GravaSQL
		End If
Ret23:
		' This pair runs again unconditionally. The delete-then-insert leaves the same single row
		' for attribute 50, and each statement still advances the progress counter.
		sSQL = "DELETE FROM TRN_ATRIBUTO WHERE atrCodAtributo=50"
		mErrStack.Push(24) : GoTo GravaSQL
Ret24:
		sSQL = "INSERT INTO TRN_ATRIBUTO VALUES (50,'Conhecimento Específ.-Curríc.','CRL_CONHEC_ESPECIF','CodPessoa','CodTPConhen',0,10,0,'Tipo Conhecimento Específico',20,'PL s/ Car. Tipo Conhecimento Específico')"
		mErrStack.Push(25) : GoTo GravaSQL
Ret25:
		' This repeats the Ret5 step and is skipped whenever TPCONHEN already exists.
		If Not CRRotinas.fSeJaExisteTabela("TPCONHEN") Then
			sAcao = "Criando TPCONHEN"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPCONHEN ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_TPCONHEN "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(26) : GoTo GravaSQL
		End If
Ret26:
		' This repeats the Ret11 and Ret12 pair for TPCONHEN, with the same single-row result.
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='TPCONHEN'"
		mErrStack.Push(27) : GoTo GravaSQL
Ret27:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('TPCONHEN','Tipo Conhecimento',1,NULL)"
		mErrStack.Push(28) : GoTo GravaSQL
Ret28:
		' The column name is the same as its table name, as written in both the check and the
		' ALTER.
		If Not CRRotinas.fSeJaExisteColuna("CES_CARGO", "CES_CARGO") Then
			sAcao = "Alterando CES_CARGO"
			sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
			sSQL = sSQL & "CES_CARGO " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(29) : GoTo GravaSQL
		End If
Ret29:
		If Not CRRotinas.fSeJaExisteColuna("CES_CARGO", "IdSecretaria") Then
			sAcao = "Alterando CES_CARGO"
			sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
			sSQL = sSQL & "IdSecretaria " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(30) : GoTo GravaSQL
		End If
Ret30:
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria1") Then
			sAcao = "Alterando PESSOA_FUNC"
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuCodSecretaria1 " & CRRotinas.fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(31) : GoTo GravaSQL
		End If
Ret31:
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria2") Then
			sAcao = "Alterando PESSOA_FUNC"
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuCodSecretaria2 " & CRRotinas.fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(32) : GoTo GravaSQL
		End If
Ret32:
		' pfuCodContratoGPS uses the (10, 17) type of cttCodContrato in the CONTRATO_GPS table
		' created next.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodContratoGPS") Then
			sAcao = "Alterando PESSOA_FUNC"
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuCodContratoGPS " & CRRotinas.fTpDado(10, 17, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(33) : GoTo GravaSQL
		End If
Ret33:
		' Keyed by company and contract code, with company codes using the (10, 3) type used for
		' company columns throughout this file.
		If Not CRRotinas.fSeJaExisteTabela("CONTRATO_GPS") Then
			sAcao = "Criando CONTRATO_GPS"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CONTRATO_GPS ("
			sSQL = sSQL & "cttCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "cttCodContrato " & CRRotinas.fTpDado(10, 17, True, 0)
			sSQL = sSQL & "cttDenominacao " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "cttHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "cttCodEmpGPS " & CRRotinas.fTpDado(10, 3, False, 0)
			sSQL = sSQL & "cttCodGPSVinc " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CONTRGPS "
			sSQL = sSQL & "Primary Key(cttCodEmpresa, cttCodContrato)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(34) : GoTo GravaSQL
		End If
Ret34:
		' Ten address columns are added in one ALTER, judged by ESEndTpLogradouro alone. The same
		' step appears again at Ret72 and is skipped there once this one has run.
		If Not CRRotinas.fSeJaExisteColuna("WEB_PESSOA_ENDERECO", "ESEndTpLogradouro") Then
			sAcao = "Alterando WEB_PESSOA_ENDERECO"
			sSQL = "ALTER TABLE WEB_PESSOA_ENDERECO" & sInc & sAP
			sSQL = sSQL & "ESEndTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
			sSQL = sSQL & "ESEndCodMunicipio " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "ESExtPaisResidencia " & CRRotinas.fTpDado(10, 10, False, 3)
			sSQL = sSQL & "ESExtTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
			sSQL = sSQL & "ESExtDescLogradouro " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "ESExtNrLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "ESExtComplemento " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtBairro " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtNomeCidade " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtCodPostal " & CRRotinas.fTpDado(10, 20, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(35) : GoTo GravaSQL
		End If
Ret35:
		' SAU_CAD_ATIV_ELEIT, SAU_CAD_ATIV_SIPAT and SAU_CAD_ATIV_CIPA share one shape, company
		' plus activity number, differing only in column prefix and constraint name.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CAD_ATIV_ELEIT") Then
			sAcao = "Criando SAU_CAD_ATIV_ELEIT"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CAD_ATIV_ELEIT ("
			sSQL = sSQL & "sceCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "sceCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "sceNomeAtividade " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "sceHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CADATIVELEI "
			sSQL = sSQL & "Primary Key(sceCodEmpresa, sceCodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(36) : GoTo GravaSQL
		End If
Ret36:
		If Not CRRotinas.fSeJaExisteTabela("SAU_CAD_ATIV_SIPAT") Then
			sAcao = "Criando SAU_CAD_ATIV_SIPAT"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CAD_ATIV_SIPAT ("
			sSQL = sSQL & "sasCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "sasCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "sasNomeAtividade " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "sasHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CADATIVSIPAT "
			sSQL = sSQL & "Primary Key(sasCodEmpresa, sasCodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(37) : GoTo GravaSQL
		End If
Ret37:
		If Not CRRotinas.fSeJaExisteTabela("SAU_CAD_ATIV_CIPA") Then
			sAcao = "Criando SAU_CAD_ATIV_CIPA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CAD_ATIV_CIPA ("
			sSQL = sSQL & "sccCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "sccCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "sccNomeAtividade " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "sccHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CADATIVCIPA "
			sSQL = sSQL & "Primary Key(sccCodEmpresa, sccCodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(38) : GoTo GravaSQL
		End If
Ret38:
		' Three columns are added in one ALTER, judged by cipCodAnteriorCIPA. cipDataVotacao is
		' added separately at Ret49, so it also reaches databases that already had this batch.
		If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA", "cipCodAnteriorCIPA") Then
			sAcao = "Alterando SAU_CIPA"
			sSQL = "ALTER TABLE SAU_CIPA" & sInc & sAP
			sSQL = sSQL & "cipCodAnteriorCIPA " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "cipVotosBrancos " & CRRotinas.fTpDado(4, 0, False, 3)
			sSQL = sSQL & "cipVotosNulos " & CRRotinas.fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(39) : GoTo GravaSQL
		End If
Ret39:
		' The batch is judged by cipVotos, and cipNroSeq is added separately at Ret50.
		If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipVotos") Then
			sAcao = "Alterando SAU_CIPA_MEMBRO"
			sSQL = "ALTER TABLE SAU_CIPA_MEMBRO" & sInc & sAP
			sSQL = sSQL & "cipVotos " & CRRotinas.fTpDado(4, 0, False, 3)
			sSQL = sSQL & "cipSituacao " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(40) : GoTo GravaSQL
		End If
Ret40:
		' Keyed by company, branch number and start date, so one branch can have several rows over
		' time.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_EMPREGADOR_RESP") Then
			sAcao = "Criando SAU_CIPA_EMPREGADOR_RESP"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_EMPREGADOR_RESP ("
			sSQL = sSQL & "crpCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "crpNroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "crpDataInicio " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "crpCodPessoaResp " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "crpNomeResp " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "crpCargoResp " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "Constraint PK_CIEMPRESP "
			sSQL = sSQL & "Primary Key(crpCodEmpresa, crpNroFilial, crpDataInicio)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(41) : GoTo GravaSQL
		End If
Ret41:
		' The CIPA code columns in this and the following CIPA tables use the (10, 8) type, the
		' same one cipCodAnteriorCIPA received at Ret38.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_COMIS_ELEIT") Then
			sAcao = "Criando SAU_CIPA_COMIS_ELEIT"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_COMIS_ELEIT ("
			sSQL = sSQL & "cceCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "cceCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "cceNroSeq " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "cceCodPessoa " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "cceNomeIntegrante " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "cceCodCargoComissao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "cceNomeCargoComissao " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "Constraint PK_CICOMELE "
			sSQL = sSQL & "Primary Key(cceCodEmpresa, cceCodCIPA, cceNroSeq)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(42) : GoTo GravaSQL
		End If
Ret42:
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_ATIV_PROC_ELEIT") Then
			sAcao = "Criando SAU_CIPA_ATIV_PROC_ELEIT"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_ATIV_PROC_ELEIT ("
			sSQL = sSQL & "caeCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "caeCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "caeCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "caeDataPrevInicio " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "caeDataPrevFinal " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "caeAtivRealizada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CIATPRELE "
			sSQL = sSQL & "Primary Key(caeCodEmpresa, caeCodCIPA, caeCodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(43) : GoTo GravaSQL
		End If
Ret43:
		' Meetings are keyed by company, CIPA and meeting date. The ATA, CONVOC and EXTR_ATA
		' tables that follow extend this key with a sequence number or a person code.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_REUNIAO_ORD") Then
			sAcao = "Criando SAU_CIPA_REUNIAO_ORD"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_REUNIAO_ORD ("
			sSQL = sSQL & "croCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "croCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "croDataReuniao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "croHoraReuniao " & CRRotinas.fTpDado(10, 4, False, 0)
			sSQL = sSQL & "croDataReuniaoEfetiva " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "croReuniaoRealizada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "croNroReuniao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "croDescricao " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "croLocal " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto5 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto6 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto7 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "croAssunto8 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CIREUORD "
			sSQL = sSQL & "Primary Key(croCodEmpresa, croCodCIPA, croDataReuniao)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(44) : GoTo GravaSQL
		End If
Ret44:
		' Each meeting can hold several ata lines, numbered by craNroSeql as the fourth key
		' column.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_REUNIAO_ORD_ATA") Then
			sAcao = "Criando SAU_CIPA_REUNIAO_ORD_ATA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_REUNIAO_ORD_ATA ("
			sSQL = sSQL & "craCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "craCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "craDataReuniao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "craNroSeql " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "craTextoAta " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CIREUORDATA "
			sSQL = sSQL & "Primary Key(craCodEmpresa, craCodCIPA, craDataReuniao, craNroSeql)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(45) : GoTo GravaSQL
		End If
Ret45:
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_SIPAT") Then
			sAcao = "Criando SAU_CIPA_SIPAT"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_SIPAT ("
			sSQL = sSQL & "csiCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "csiCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "csiCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "csiDataRealizacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "csiHoraRealizacao " & CRRotinas.fTpDado(10, 4, False, 0)
			sSQL = sSQL & "csiLocal " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csiCustoAtividade " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CISIPAT "
			sSQL = sSQL & "Primary Key(csiCodEmpresa, csiCodCIPA, csiCodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(46) : GoTo GravaSQL
		End If
Ret46:
		' One row per person called to a meeting, with the person code as the fourth key column.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_REUNIAO_CONVOC") Then
			sAcao = "Criando SAU_CIPA_REUNIAO_CONVOC"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_REUNIAO_CONVOC ("
			sSQL = sSQL & "crcCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "crcCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "crcDataReuniao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "crcCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "crcPresenca " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "crcIndJustificativa " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "crcObsJustificativa1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "crcObsJustificativa2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "crcObsJustificativa3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "crcObsJustificativa4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CIREUCONV "
			sSQL = sSQL & "Primary Key(crcCodEmpresa, crcCodCIPA, crcDataReuniao, crcCodPessoa)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(47) : GoTo GravaSQL
		End If
Ret47:
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_REUNIAO_EXTR_ATA") Then
			sAcao = "Criando SAU_CIPA_REUNIAO_EXTR_ATA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_REUNIAO_EXTR_ATA ("
			sSQL = sSQL & "creCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "creCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "creDataReuniao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "creNroSeql " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "creTextoAta " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_CIREUEXTATA "
			sSQL = sSQL & "Primary Key(creCodEmpresa, creCodCIPA, creDataReuniao, creNroSeql)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(48) : GoTo GravaSQL
		End If
Ret48:
		' csaDataPrevisao is part of the key and passes True, while the other dates pass False.
		' The same activity can therefore appear once per planned date.
		If Not CRRotinas.fSeJaExisteTabela("SAU_CIPA_ATIVIDADES") Then
			sAcao = "Criando SAU_CIPA_ATIVIDADES"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CIPA_ATIVIDADES ("
			sSQL = sSQL & "csaCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "csaCodCIPA " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "csaCodAtividade " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "csaDataRegistro " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "csaDataPrevisao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "csaHoraPrevisao " & CRRotinas.fTpDado(10, 4, False, 0)
			sSQL = sSQL & "csaDataRealizacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "csaHoraRealizacao " & CRRotinas.fTpDado(10, 4, False, 0)
			sSQL = sSQL & "csaLocal " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csaCustoAtividade " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "csaObs1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csaObs2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csaObs3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csaObs4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "csaEntraPauta " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "csaAtividadeConcluida " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "csaCodPessoa " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CIATIVIDADE "
			sSQL = sSQL & "Primary Key(csaCodEmpresa, csaCodCIPA, csaCodAtividade, csaDataPrevisao)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(49) : GoTo GravaSQL
		End If
Ret49:
		' This single-column step adds cipDataVotacao to SAU_CIPA even when the Ret38 batch
		' already existed.
		If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA", "cipDataVotacao") Then
			sAcao = "Alterando SAU_CIPA"
			sSQL = "ALTER TABLE SAU_CIPA" & sInc & sAP
			sSQL = sSQL & "cipDataVotacao " & CRRotinas.fTpDado(8, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(50) : GoTo GravaSQL
		End If
Ret50:
		If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipNroSeq") Then
			sAcao = "Alterando SAU_CIPA_MEMBRO"
			sSQL = "ALTER TABLE SAU_CIPA_MEMBRO" & sInc & sAP
			sSQL = sSQL & "cipNroSeq " & CRRotinas.fTpDado(4, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(51) : GoTo GravaSQL
		End If
Ret51:
		If Not CRRotinas.fSeJaExisteColuna("CARGOCIP", "cadCodRAIS") Then
			sAcao = "Alterando CARGOCIP"
			' The trailing space after the table name only adds whitespace before sInc.
			sSQL = "ALTER TABLE CARGOCIP " & sInc & sAP
			sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 2, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(52) : GoTo GravaSQL
		End If
Ret52:
		If Not CRRotinas.fSeJaExisteColuna("CPJ_ADVOGADO", "Telefone") Then
			sAcao = "Alterando CPJ_ADVOGADO"
			sSQL = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
			sSQL = sSQL & "Telefone " & CRRotinas.fTpDado(10, 15, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(53) : GoTo GravaSQL
		End If
Ret53:
		' The check uses Provisao, the third of the four columns, and the whole batch is added or
		' skipped on that one column.
		If Not CRRotinas.fSeJaExisteColuna("CPJ_PROCESSO", "Provisao") Then
			sAcao = "Alterando CPJ_PROCESSO"
			sSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
			sSQL = sSQL & "CodComarca " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "CodRegiao " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "Provisao " & CRRotinas.fTpDado(7, 0, False, 3)
			sSQL = sSQL & "GrauRisco " & CRRotinas.fTpDado(7, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(54) : GoTo GravaSQL
		End If
Ret54:
		If Not CRRotinas.fSeJaExisteColuna("CPJ_PROCESSO", "TipoCnjTst") Then
			sAcao = "Alterando CPJ_PROCESSO"
			sSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
			sSQL = sSQL & "TipoCnjTst " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(55) : GoTo GravaSQL
		End If
Ret55:
		' Five e-mail columns are added together, judged by Email1.
		If Not CRRotinas.fSeJaExisteColuna("CPJ_PROCESSO", "Email1") Then
			sAcao = "Alterando CPJ_PROCESSO"
			sSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
			sSQL = sSQL & "Email1 " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "Email2 " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "Email3 " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "Email4 " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "Email5 " & CRRotinas.fTpDado(10, 100, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(56) : GoTo GravaSQL
		End If
Ret56:
		' MOTRELV, COMARCA and REGIAO have the lookup shape. Their header rows are written at
		' Ret63 to Ret68, after all three tables exist.
		If Not CRRotinas.fSeJaExisteTabela("MOTRELV") Then
			sAcao = "Criando MOTRELV"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE MOTRELV ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_MOTRELV "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(57) : GoTo GravaSQL
		End If
Ret57:
		If Not CRRotinas.fSeJaExisteTabela("COMARCA") Then
			sAcao = "Criando COMARCA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE COMARCA ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_COMARCA "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(58) : GoTo GravaSQL
		End If
Ret58:
		If Not CRRotinas.fSeJaExisteTabela("REGIAO") Then
			sAcao = "Criando REGIAO"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE REGIAO ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_REGIAO "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(59) : GoTo GravaSQL
		End If
Ret59:
		' Processo uses (10, 30) in all three CPJ_PROCESSO_* tables. Each of the first two pairs a
		' process with one lawyer code, and Preponderante is passed True as in a key column.
		If Not CRRotinas.fSeJaExisteTabela("CPJ_PROCESSO_ADV_DEFESA") Then
			sAcao = "Criando CPJ_PROCESSO_ADV_DEFESA"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CPJ_PROCESSO_ADV_DEFESA ("
			sSQL = sSQL & "Processo " & CRRotinas.fTpDado(10, 30, True, 0)
			sSQL = sSQL & "codAdvDefesa " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "Preponderante " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Constraint PK_PROC_ADVD "
			sSQL = sSQL & "Primary Key(Processo, codAdvDefesa)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(60) : GoTo GravaSQL
		End If
Ret60:
		If Not CRRotinas.fSeJaExisteTabela("CPJ_PROCESSO_ADV_RECLAMANTE") Then
			sAcao = "Criando CPJ_PROCESSO_ADV_RECLAMANTE"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CPJ_PROCESSO_ADV_RECLAMANTE ("
			sSQL = sSQL & "Processo " & CRRotinas.fTpDado(10, 30, True, 0)
			sSQL = sSQL & "codAdvReclam " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "Preponderante " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Constraint PK_PROC_ADVR "
			sSQL = sSQL & "Primary Key(Processo, codAdvReclam)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(61) : GoTo GravaSQL
		End If
Ret61:
		If Not CRRotinas.fSeJaExisteTabela("CPJ_PROCESSO_MOTIVO_RELV") Then
			sAcao = "Criando CPJ_PROCESSO_MOTIVO_RELV"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CPJ_PROCESSO_MOTIVO_RELV ("
			sSQL = sSQL & "Processo " & CRRotinas.fTpDado(10, 30, True, 0)
			sSQL = sSQL & "codMotivoRelv " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "Constraint PK_PROC_MOTR "
			sSQL = sSQL & "Primary Key(Processo, codMotivoRelv)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(62) : GoTo GravaSQL
		End If
Ret62:
		' Six observation columns are added together, judged by Observacao1.
		If Not CRRotinas.fSeJaExisteColuna("CPJ_FASE_AUDIENCIA", "Observacao1") Then
			sAcao = "Alterando CPJ_FASE_AUDIENCIA"
			sSQL = "ALTER TABLE CPJ_FASE_AUDIENCIA" & sInc & sAP
			sSQL = sSQL & "Observacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "Observacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "Observacao3 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "Observacao4 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "Observacao5 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "Observacao6 " & CRRotinas.fTpDado(10, 250, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(63) : GoTo GravaSQL
		End If
Ret63:
		' These three pairs follow the same delete-then-insert rule as the earlier header rows,
		' with sAcao reset before each DELETE.
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='MOTRELV'"
		mErrStack.Push(64) : GoTo GravaSQL
Ret64:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('MOTRELV','Motivos Relevância',1,NULL)"
		mErrStack.Push(65) : GoTo GravaSQL
Ret65:
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='COMARCA'"
		mErrStack.Push(66) : GoTo GravaSQL
Ret66:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('COMARCA','Comarca',1,NULL)"
		mErrStack.Push(67) : GoTo GravaSQL
Ret67:
		sAcao = "Atualizando Características..."
		sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='REGIAO'"
		mErrStack.Push(68) : GoTo GravaSQL
Ret68:
		sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('REGIAO','Região',1,NULL)"
		mErrStack.Push(69) : GoTo GravaSQL
Ret69:
		' This call does not go through GravaSQL, so it does not advance the bar. A stop at its
		' prompt ends this step with its message. It runs after CPJ_PROCESSO_ADV_DEFESA and
		' CPJ_PROCESSO_ADV_RECLAMANTE have been created.
		CRRotinas.mMsgErro = ""
		' Both conditions are required: a False result with mMsgErro still empty lets the update
		' go on. Clearing mMsgErro just before the call keeps a message left by earlier code from
		' stopping this step.
		If Not Pack1.fAlimTabAdvDefRecl() AndAlso CRRotinas.mMsgErro <> "" Then
			fSvcPack20 = CRRotinas.mMsgErro
			GoTo Fim
		End If
		' The steps from here on run after the Pack1 call, so they are not reached when that call
		' stops the update.
		If Not CRRotinas.fSeJaExisteColuna("CES_CARGO", "IdJobId") Then
			sAcao = "Alterando CES_CARGO"
			sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
			sSQL = sSQL & "IdJobId " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(70) : GoTo GravaSQL
		End If
Ret70:
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_PESS", "pesGpid") Then
			sAcao = "Alterando PESSOA_PESS"
			sSQL = "ALTER TABLE PESSOA_PESS" & sInc & sAP
			sSQL = sSQL & "pesGpid " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "pesSapid " & CRRotinas.fTpDado(10, 50, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(71) : GoTo GravaSQL
		End If
Ret71:
		' A single row per person, with the only use of type code 1 in this file for Foto.
		If Not CRRotinas.fSeJaExisteTabela("WEB_PESSOA_FOTO1") Then
			sAcao = "Criando WEB_PESSOA_FOTO1"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_PESSOA_FOTO1 ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Foto " & CRRotinas.fTpDado(1, 0, False, 0)
			sSQL = sSQL & "Constraint PK_WPESSFOTO "
			sSQL = sSQL & "Primary Key(CodPessoa)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(72) : GoTo GravaSQL
		End If
Ret72:
		' This repeats the Ret34 step and normally finds ESEndTpLogradouro already present.
		If Not CRRotinas.fSeJaExisteColuna("WEB_PESSOA_ENDERECO", "ESEndTpLogradouro") Then
			sAcao = "Alterando WEB_PESSOA_ENDERECO"
			sSQL = "ALTER TABLE WEB_PESSOA_ENDERECO" & sInc & sAP
			sSQL = sSQL & "ESEndTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
			sSQL = sSQL & "ESEndCodMunicipio " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "ESExtPaisResidencia " & CRRotinas.fTpDado(10, 10, False, 3)
			sSQL = sSQL & "ESExtTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
			sSQL = sSQL & "ESExtDescLogradouro " & CRRotinas.fTpDado(10, 100, False, 3)
			sSQL = sSQL & "ESExtNrLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "ESExtComplemento " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtBairro " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtNomeCidade " & CRRotinas.fTpDado(10, 50, False, 3)
			sSQL = sSQL & "ESExtCodPostal " & CRRotinas.fTpDado(10, 20, False, 4)
			sSQL = sSQL & sFP
			mErrStack.Push(73) : GoTo GravaSQL
		End If
Ret73:
		' CodAtividade here uses the (10, 10) type, and the same type is used for the CodAtividade
		' key columns of CAD_ATIV_EXEC and CAD_ATIV_EXEC_LOG.
		If Not CRRotinas.fSeJaExisteTabela("CAD_ATIV_CTRL") Then
			sAcao = "Criando CAD_ATIV_CTRL"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CAD_ATIV_CTRL ("
			sSQL = sSQL & "CodAtividade " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "DenAtividade " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "CodAtivHumanus " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "DiaPrevistoAtiv " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Habilitado " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_COD_ATIV "
			sSQL = sSQL & "Primary Key(CodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(74) : GoTo GravaSQL
		End If
Ret74:
		' Keyed by company, Competencia, control type and activity, so each activity has one
		' execution row per period and type.
		If Not CRRotinas.fSeJaExisteTabela("CAD_ATIV_EXEC") Then
			sAcao = "Criando CAD_ATIV_EXEC"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CAD_ATIV_EXEC ("
			sSQL = sSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "TipoControle " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CodAtividade " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "DataPrevista " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "AtivRealizada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "DataRealizacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "CodUsuario " & CRRotinas.fTpDado(10, 15, False, 0)
			sSQL = sSQL & "Constraint PK_CAD_ATIV_EXE "
			sSQL = sSQL & "Primary Key(CodEmpresa, Competencia, TipoControle, CodAtividade)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(75) : GoTo GravaSQL
		End If
Ret75:
		' Adding DataOperacao and HoraOperacao to the CAD_ATIV_EXEC key lets the log keep one row
		' per operation instant instead of one per activity.
		If Not CRRotinas.fSeJaExisteTabela("CAD_ATIV_EXEC_LOG") Then
			sAcao = "Criando CAD_ATIV_EXEC_LOG"
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CAD_ATIV_EXEC_LOG ("
			sSQL = sSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "TipoControle " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CodAtividade " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "DataPrevista " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DataOperacao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "HoraOperacao " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "AtivRealizada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "DataRealizacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "CodUsuario " & CRRotinas.fTpDado(10, 15, False, 0)
			sSQL = sSQL & "Constraint PK_CAD_ATIV_LOG "
			sSQL = sSQL & "Primary Key(CodEmpresa, Competencia, TipoControle, CodAtividade, DataOperacao, HoraOperacao)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			mErrStack.Push(76) : GoTo GravaSQL
		End If
Ret76:
		' The version row comes last, so it is written only after every earlier step has run or
		' been skipped. The delete first keeps reruns from adding a second '7770SP20' row.
		sAcao = "Alterando DB_VERSAO"
		sSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP20'"
		mErrStack.Push(77) : GoTo GravaSQL
Ret77:
		sSQL = "INSERT INTO DB_VERSAO VALUES("
		' Today is first turned into dd/mm/yyyy text. CR_fFormatDataEdit then receives that text
		' with mClasseBD, and its return is spliced in as the second value before the closing
		' parenthesis.
		sSQL = sSQL & "'7770SP20'," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "") & ")"
		mErrStack.Push(78) : GoTo GravaSQL
Ret78:
		' This sets the bar to 100 directly, whatever iUltReg reached, because skipped steps leave
		' the counter short.
		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		' The empty string marks a completed run for the caller.
		fSvcPack20 = ""
		
' This is the common exit for success, both early stops and a No answer in TrataErro. CR_Termina
' runs on each of these paths.
Fim:
		CRRotinas.oProg.CR_Termina()
		' Without this, a successful run would fall through into TrataErro and GravaSQL.
		Exit Function
		
' sAcao and sSQL hold whatever the last step set. An error in an existence check therefore shows
' the previous statement, and steps that do not set sAcao show an earlier action text.
TrataErro:
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sAcao & vbCrLf & sSQL
		' On Yes, Resume Next continues after the failing line. For a failed Execute that is the
		' next line of GravaSQL, so the counter still advances and the Pop still returns to the
		' right step.
		If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
		fSvcPack20 = sMsgErro
		' Resume Fim both ends the handler and leaves through the progress cleanup, with the
		' message kept as the return value.
		Resume Fim
		
' This is the shared execution block for every numbered step. It is entered only by GoTo after a
' Push, and it leaves only through the Select at its end.
GravaSQL:
		CRRotinas.AtualizaPostgres(sSQL)
		' Execute runs sSQL as it stands after AtualizaPostgres returns. An error here goes to
		' TrataErro, which on Yes resumes at the next line.
		CRRotinas.mHdlADO.Execute(sSQL)
		If CRRotinas.mClasseBD = 0 Then
			' Only CREATE statements contain this prefix; ALTER, DELETE and INSERT give 0 and skip
			' the name extraction.
			iPos = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If iPos <> 0 Then
				iPosFecha = InStr(sSQL, "(")
				' The name is the text between the prefix and the first "(", with spaces trimmed.
				' For example, with a 14-character prefix found at position 1 and "(" at 24, Mid
				' takes 24 - 1 - 14 = 9 characters from position 15, " CLASSIF ", and Trim leaves
				' "CLASSIF".
				sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFecha - iPos - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		' The counter advances only for statements that actually ran, not for steps skipped
		' because the table or column already exists. With pPar 100 / 78, a database that already has
		' every table and column runs just the 22 unconditional statements, so the bar stops at about
		' 28 before the final call sets 100.
		iUltReg = iUltReg + 1
		' CShort rounds the product to the bar position. For example, after 39 executed statements
		' CShort(39 * 1.2821) = 50, and after all 78 statements it is 100.
		iPos = CRRotinas.oProg.CR_SetProgresso(sAcao, CShort(iUltReg * pPar))
		VB6Methods.DoEvents6()
		
		' This guards against entering GravaSQL without a pushed step number. The raised error
		' goes to TrataErro like any other.
		If mErrStack.Count = 0 Then Err.Raise(3)
		' Each Case sends step n back to label Retn. A number with no Case would fall out of the
		' Select to End Function and skip the rest of the update and the Fim cleanup.
		Select Case mErrStack.Pop()
			Case 1 : GoTo Ret1
			Case 2 : GoTo Ret2
			Case 3 : GoTo Ret3
			Case 4 : GoTo Ret4
			Case 5 : GoTo Ret5
			Case 6 : GoTo Ret6
			Case 7 : GoTo Ret7
			Case 8 : GoTo Ret8
			Case 9 : GoTo Ret9
			Case 10 : GoTo Ret10
			Case 11 : GoTo Ret11
			Case 12 : GoTo Ret12
			Case 13 : GoTo Ret13
			Case 14 : GoTo Ret14
			Case 15 : GoTo Ret15
			Case 16 : GoTo Ret16
			Case 17 : GoTo Ret17
			Case 18 : GoTo Ret18
			Case 19 : GoTo Ret19
			Case 20 : GoTo Ret20
			Case 21 : GoTo Ret21
			Case 22 : GoTo Ret22
			Case 23 : GoTo Ret23
			Case 24 : GoTo Ret24
			Case 25 : GoTo Ret25
			Case 26 : GoTo Ret26
			Case 27 : GoTo Ret27
			Case 28 : GoTo Ret28
			Case 29 : GoTo Ret29
			Case 30 : GoTo Ret30
			Case 31 : GoTo Ret31
			Case 32 : GoTo Ret32
			Case 33 : GoTo Ret33
			Case 34 : GoTo Ret34
			Case 35 : GoTo Ret35
			Case 36 : GoTo Ret36
			Case 37 : GoTo Ret37
			Case 38 : GoTo Ret38
			Case 39 : GoTo Ret39
			Case 40 : GoTo Ret40
			Case 41 : GoTo Ret41
			Case 42 : GoTo Ret42
			Case 43 : GoTo Ret43
			Case 44 : GoTo Ret44
			Case 45 : GoTo Ret45
			Case 46 : GoTo Ret46
			Case 47 : GoTo Ret47
			Case 48 : GoTo Ret48
			Case 49 : GoTo Ret49
			Case 50 : GoTo Ret50
			Case 51 : GoTo Ret51
			Case 52 : GoTo Ret52
			Case 53 : GoTo Ret53
			Case 54 : GoTo Ret54
			Case 55 : GoTo Ret55
			Case 56 : GoTo Ret56
			Case 57 : GoTo Ret57
			Case 58 : GoTo Ret58
			Case 59 : GoTo Ret59
			Case 60 : GoTo Ret60
			Case 61 : GoTo Ret61
			Case 62 : GoTo Ret62
			Case 63 : GoTo Ret63
			Case 64 : GoTo Ret64
			Case 65 : GoTo Ret65
			Case 66 : GoTo Ret66
			Case 67 : GoTo Ret67
			Case 68 : GoTo Ret68
			Case 69 : GoTo Ret69
			Case 70 : GoTo Ret70
			Case 71 : GoTo Ret71
			Case 72 : GoTo Ret72
			Case 73 : GoTo Ret73
			Case 74 : GoTo Ret74
			Case 75 : GoTo Ret75
			Case 76 : GoTo Ret76
			Case 77 : GoTo Ret77
			Case 78 : GoTo Ret78
		End Select
	End Function
End Module
