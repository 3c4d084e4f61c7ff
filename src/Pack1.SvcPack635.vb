' Applies schema update 635 in seventeen steps, run in fixed order: twelve create tables and five
' add columns to SAU_CIPA, SAU_CIPA_MEMBRO and CARGOCIP. Each step runs only when
' fSeJaExisteTabela or fSeJaExisteColuna reports its object missing. A step that has work builds
' its statement in vSql, pushes its own number onto cStack and jumps to the shared ExecutaSQL
' block. That block runs the statement, advances the progress window in oProg, pops the number and
' jumps to the label of the next step; the last step leads to fimFunction, which closes the
' window. Errors go to TrataErro, where the user either resumes or ends the run with the error
' text as the result; a clean run never assigns the result, so it returns Nothing.
Partial Module Pack1

	
	Public Function fSvcPack635() As String
		Dim vSql As String
		' Return address for ExecutaSQL: a step pushes its own number just before jumping there,
		' and the pop afterwards picks the label of the next step. It holds at most one entry at a
		' time.
		Dim cStack As New Stack(Of Integer)

		On Error GoTo TrataErro

		vSql = ""

		Dim iPosAnt, iPosAtu As Short
		Dim mNomeTabela As String = ""
		Dim mProcesso As String = ""
		' Text shown to the user and returned when an error ends the run. It is built in TrataErro
		' from the error, mProcesso and the failing vSql.
		Dim mMsgErro As String = ""

		Dim mAlt As String = ""

		' mInc, mAP and mFP start empty and are filled by InicializaVariaveis. The ALTER
		' statements below wrap their column lists in them, so they must be set before the first
		' ALTER is built.
		Dim mInc As String = ""
		Dim mAP As String = ""
		Dim mFP As String = ""


		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 635"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With

		' One step of the bar per statement: 100 / 17 is about 5.88. The bar moves only when a
		' statement actually runs, so a run that executes 3 statements ends near 17.6 before the
		' window closes.
		Dim pPasso As Double = 100 / 17
		Dim pCont As Short = 0
		oProg.CR_SetProgresso("Verificação", pPasso * 1)
		' Lets pending window messages be handled so the progress window repaints before the first
		' database check.
		VBLibrary.VB6Methods.DoEvents6()

		' When mClasseBD is 1, every CREATE below appends tablespace clauses built from gsTSDADOS
		' and gsTSINDEX, so both must be known before any step runs.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			mProcesso = "Solicitação Tablespaces"
			' Shown modally (first argument 1), so execution waits here until the dialog closes
			' and has set gfTSStatus.
			SPTablespace.Show(1, Nothing)

			If gfTSStatus = False Then
				' Ends before any statement runs. The message is the result, and the progress
				' window is closed here because fimFunction is skipped.
				fSvcPack635 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		InicializaVariaveis(mAlt, mInc, mAP, mFP)

		' All CREATE blocks share one shape: the column list, then a named primary key, then
		' tablespace clauses only when mClasseBD is 1. The columns that pass True as the third
		' argument to fTpDado are exactly the primary-key columns, so keep the two in step when
		' changing a key.
		If fSeJaExisteTabela("SAU_CAD_ATIV_ELEIT") = False Then
			mProcesso = "Criando SAU_CAD_ATIV_ELEIT"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CAD_ATIV_ELEIT ("
			vSql = vSql & "sceCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "sceCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "sceNomeAtividade " & fTpDado(10, 70)
			vSql = vSql & "sceHabilitado " & fTpDado(3)

			vSql = vSql & "Constraint PK_CADATIVELEI "
			vSql = vSql & "Primary Key(sceCodEmpresa, sceCodAtividade)"
			' With mClasseBD 1, the closing parenthesis comes after the USING INDEX clause, so the
			' index tablespace sits inside the column list and the data tablespace follows the
			' table. Any other value just closes the list.
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			' Number 1 makes ExecutaSQL continue at SAU_CAD_ATIV_SIPAT. Each later block pushes
			' its own number the same way, and that number must match the Case that leads to the
			' next label.
			cStack.Push(1)
			GoTo ExecutaSQL
		End If
' Each label is the point where the previous step resumes, whether or not that step ran a
' statement.
SAU_CAD_ATIV_SIPAT:

		If fSeJaExisteTabela("SAU_CAD_ATIV_SIPAT") = False Then
			mProcesso = "Criando SAU_CAD_ATIV_SIPAT"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CAD_ATIV_SIPAT ("
			vSql = vSql & "sasCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "sasCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "sasNomeAtividade " & fTpDado(10, 70)
			vSql = vSql & "sasHabilitado " & fTpDado(3)

			vSql = vSql & "Constraint PK_CADATIVSIPAT "
			vSql = vSql & "Primary Key(sasCodEmpresa, sasCodAtividade)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(2)
			GoTo ExecutaSQL
		End If
SAU_CAD_ATIV_CIPA:

		If fSeJaExisteTabela("SAU_CAD_ATIV_CIPA") = False Then
			mProcesso = "Criando SAU_CAD_ATIV_CIPA"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CAD_ATIV_CIPA ("
			vSql = vSql & "sccCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "sccCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "sccNomeAtividade " & fTpDado(10, 70)
			vSql = vSql & "sccHabilitado " & fTpDado(3)

			vSql = vSql & "Constraint PK_CADATIVCIPA "
			vSql = vSql & "Primary Key(sccCodEmpresa, sccCodAtividade)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(3)
			GoTo ExecutaSQL
		End If
SAU_CIPA_CodAnteriorCIPA:

		' Only cipCodAnteriorCIPA is checked, yet all three columns are added together. If that
		' one column already exists, none of the three is added.
		If fSeJaExisteColuna("SAU_CIPA", "cipCodAnteriorCIPA") = False Then
			mProcesso = "Alterando SAU_CIPA"
			vSql = "ALTER TABLE SAU_CIPA" & mInc & mAP

			' In each ALTER column list, earlier columns pass 3 as the fourth argument to fTpDado
			' and the last column passes 4. Single-column ALTERs pass 4.
			vSql = vSql & "cipCodAnteriorCIPA " & fTpDado(10, 8, , 3)
			vSql = vSql & "cipVotosBrancos " & fTpDado(4, , , 3)

			vSql = vSql & "cipVotosNulos " & fTpDado(4, , , 4)

			vSql = vSql & mFP

			cStack.Push(4)
			GoTo ExecutaSQL
		End If
SAU_CIPA_MEMBRO_Votacao:

		' Only cipVotos is checked; cipSituacao is added with it in the same statement.
		If fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipVotos") = False Then
			mProcesso = "Alterando SAU_CIPA_MEMBRO"
			vSql = "ALTER TABLE SAU_CIPA_MEMBRO" & mInc & mAP

			vSql = vSql & "cipVotos " & fTpDado(4, , , 3)
			vSql = vSql & "cipSituacao " & fTpDado(3, , , 4)

			vSql = vSql & mFP

			cStack.Push(5)
			GoTo ExecutaSQL
		End If
SAU_CIPA_EMPREGADOR_RESP:

		If fSeJaExisteTabela("SAU_CIPA_EMPREGADOR_RESP") = False Then
			mProcesso = "Criando SAU_CIPA_EMPREGADOR_RESP"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_EMPREGADOR_RESP ("
			vSql = vSql & "crpCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "crpNroFilial " & fTpDado(3, , True)
			vSql = vSql & "crpDataInicio " & fTpDado(8, , True)
			vSql = vSql & "crpCodPessoaResp " & fTpDado(4)
			vSql = vSql & "crpNomeResp " & fTpDado(10, 70)
			vSql = vSql & "crpCargoResp " & fTpDado(10, 70)

			vSql = vSql & "Constraint PK_CIEMPRESP "
			vSql = vSql & "Primary Key(crpCodEmpresa, crpNroFilial, crpDataInicio)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(6)
			GoTo ExecutaSQL
		End If
SAU_CAD_ATIV_COMIS_ELEITORAL:

		If fSeJaExisteTabela("SAU_CIPA_COMIS_ELEIT") = False Then
			mProcesso = "Criando SAU_CIPA_COMIS_ELEIT"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_COMIS_ELEIT ("
			vSql = vSql & "cceCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "cceCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "cceNroSeq " & fTpDado(3, , True)
			vSql = vSql & "cceCodPessoa " & fTpDado(4)
			vSql = vSql & "cceNomeIntegrante " & fTpDado(10, 70)
			vSql = vSql & "cceCodCargoComissao " & fTpDado(3)
			vSql = vSql & "cceNomeCargoComissao " & fTpDado(10, 70)

			vSql = vSql & "Constraint PK_CICOMELE "
			vSql = vSql & "Primary Key(cceCodEmpresa, cceCodCIPA, cceNroSeq)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(7)
			GoTo ExecutaSQL
		End If
SAU_CIPA_ATIV_PROC_ELEIT:

		If fSeJaExisteTabela("SAU_CIPA_ATIV_PROC_ELEIT") = False Then
			mProcesso = "Criando SAU_CIPA_ATIV_PROC_ELEIT"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_ATIV_PROC_ELEIT ("
			vSql = vSql & "caeCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "caeCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "caeCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "caeDataPrevInicio " & fTpDado(8)
			vSql = vSql & "caeDataPrevFinal " & fTpDado(8)
			vSql = vSql & "caeAtivRealizada " & fTpDado(3)

			vSql = vSql & "Constraint PK_CIATPRELE "
			vSql = vSql & "Primary Key(caeCodEmpresa, caeCodCIPA, caeCodAtividade)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(8)
			GoTo ExecutaSQL
		End If
SAU_CIPA_REUNIAO_ORD:

		If fSeJaExisteTabela("SAU_CIPA_REUNIAO_ORD") = False Then
			mProcesso = "Criando SAU_CIPA_REUNIAO_ORD"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_REUNIAO_ORD ("
			vSql = vSql & "croCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "croCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "croDataReuniao " & fTpDado(8, , True)
			vSql = vSql & "croHoraReuniao " & fTpDado(10, 4)
			vSql = vSql & "croDataReuniaoEfetiva " & fTpDado(8)
			vSql = vSql & "croReuniaoRealizada " & fTpDado(3)
			vSql = vSql & "croNroReuniao " & fTpDado(3)
			vSql = vSql & "croDescricao " & fTpDado(10, 70)
			vSql = vSql & "croLocal " & fTpDado(10, 250)
			vSql = vSql & "croAssunto1 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto2 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto3 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto4 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto5 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto6 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto7 " & fTpDado(10, 250)
			vSql = vSql & "croAssunto8 " & fTpDado(10, 250)

			vSql = vSql & "Constraint PK_CIREUORD "
			vSql = vSql & "Primary Key(croCodEmpresa, croCodCIPA, croDataReuniao)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(9)
			GoTo ExecutaSQL
		End If
SAU_CIPA_REUNIAO_ORD_ATA:

		If fSeJaExisteTabela("SAU_CIPA_REUNIAO_ORD_ATA") = False Then
			mProcesso = "Criando SAU_CIPA_REUNIAO_ORD_ATA"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_REUNIAO_ORD_ATA ("
			vSql = vSql & "craCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "craCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "craDataReuniao " & fTpDado(8, , True)
			vSql = vSql & "craNroSeql " & fTpDado(3, , True)
			vSql = vSql & "craTextoAta " & fTpDado(10, 250)

			vSql = vSql & "Constraint PK_CIREUORDATA "
			vSql = vSql & "Primary Key(craCodEmpresa, craCodCIPA, craDataReuniao, craNroSeql)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(10)
			GoTo ExecutaSQL
		End If
SAU_CIPA_SIPAT:

		If fSeJaExisteTabela("SAU_CIPA_SIPAT") = False Then
			mProcesso = "Criando SAU_CIPA_SIPAT"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_SIPAT ("
			vSql = vSql & "csiCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "csiCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "csiCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "csiDataRealizacao " & fTpDado(8)
			vSql = vSql & "csiHoraRealizacao " & fTpDado(10, 4)
			vSql = vSql & "csiLocal " & fTpDado(10, 250)
			vSql = vSql & "csiCustoAtividade " & fTpDado(7)

			vSql = vSql & "Constraint PK_CISIPAT "
			vSql = vSql & "Primary Key(csiCodEmpresa, csiCodCIPA, csiCodAtividade)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(11)
			GoTo ExecutaSQL
		End If
SAU_CIPA_REUNIAO_CONVOC:

		If fSeJaExisteTabela("SAU_CIPA_REUNIAO_CONVOC") = False Then
			mProcesso = "Criando SAU_CIPA_REUNIAO_CONVOC"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_REUNIAO_CONVOC ("
			vSql = vSql & "crcCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "crcCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "crcDataReuniao " & fTpDado(8, , True)
			vSql = vSql & "crcCodPessoa " & fTpDado(4, , True)
			vSql = vSql & "crcPresenca " & fTpDado(3)
			vSql = vSql & "crcIndJustificativa " & fTpDado(3)
			vSql = vSql & "crcObsJustificativa1 " & fTpDado(10, 250)
			vSql = vSql & "crcObsJustificativa2 " & fTpDado(10, 250)
			vSql = vSql & "crcObsJustificativa3 " & fTpDado(10, 250)
			vSql = vSql & "crcObsJustificativa4 " & fTpDado(10, 250)

			vSql = vSql & "Constraint PK_CIREUCONV "
			vSql = vSql & "Primary Key(crcCodEmpresa, crcCodCIPA, crcDataReuniao, crcCodPessoa)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(12)
			GoTo ExecutaSQL
		End If
SAU_CIPA_REUNIAO_EXTR_ATA:

		If fSeJaExisteTabela("SAU_CIPA_REUNIAO_EXTR_ATA") = False Then
			mProcesso = "Criando SAU_CIPA_REUNIAO_EXTR_ATA"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_REUNIAO_EXTR_ATA ("
			vSql = vSql & "creCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "creCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "creDataReuniao " & fTpDado(8, , True)
			vSql = vSql & "creNroSeql " & fTpDado(3, , True)
			vSql = vSql & "creTextoAta " & fTpDado(10, 250)

			vSql = vSql & "Constraint PK_CIREUEXTATA "
			vSql = vSql & "Primary Key(creCodEmpresa, creCodCIPA, creDataReuniao, creNroSeql)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(13)
			GoTo ExecutaSQL
		End If
SAU_CIPA_ATIVIDADES:

		If fSeJaExisteTabela("SAU_CIPA_ATIVIDADES") = False Then
			mProcesso = "Criando SAU_CIPA_ATIVIDADES"

			vSql = "CREATE " & mTableComplemento & " TABLE SAU_CIPA_ATIVIDADES ("
			vSql = vSql & "csaCodEmpresa " & fTpDado(10, 3, True)
			vSql = vSql & "csaCodCIPA " & fTpDado(10, 8, True)
			vSql = vSql & "csaCodAtividade " & fTpDado(3, , True)
			vSql = vSql & "csaDataRegistro " & fTpDado(8)
			' csaDataPrevisao is part of the primary key below, so the same activity can be stored
			' once per planned date.
			vSql = vSql & "csaDataPrevisao " & fTpDado(8, , True)
			vSql = vSql & "csaHoraPrevisao " & fTpDado(10, 4)
			vSql = vSql & "csaDataRealizacao " & fTpDado(8)
			vSql = vSql & "csaHoraRealizacao " & fTpDado(10, 4)
			vSql = vSql & "csaLocal " & fTpDado(10, 250)
			vSql = vSql & "csaCustoAtividade " & fTpDado(7)
			vSql = vSql & "csaObs1 " & fTpDado(10, 250)
			vSql = vSql & "csaObs2 " & fTpDado(10, 250)
			vSql = vSql & "csaObs3 " & fTpDado(10, 250)
			vSql = vSql & "csaObs4 " & fTpDado(10, 250)
			vSql = vSql & "csaEntraPauta " & fTpDado(3)
			vSql = vSql & "csaAtividadeConcluida " & fTpDado(3)
			vSql = vSql & "csaCodPessoa " & fTpDado(4)

			vSql = vSql & "Constraint PK_CIATIVIDADE "
			vSql = vSql & "Primary Key(csaCodEmpresa, csaCodCIPA, csaCodAtividade, csaDataPrevisao)"
			If mClasseBD = 1 Then
				vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
				vSql = vSql & ") TABLESPACE " & gsTSDADOS
			Else
				vSql = vSql & ")"
			End If

			cStack.Push(14)
			GoTo ExecutaSQL
		End If
SAU_CIPA_DATA_VOTACAO:

		' Separate from the SAU_CIPA step above, so this column is added even where the three
		' earlier SAU_CIPA columns already exist.
		If fSeJaExisteColuna("SAU_CIPA", "cipDataVotacao") = False Then
			mProcesso = "Alterando SAU_CIPA"
			vSql = "ALTER TABLE SAU_CIPA" & mInc & mAP

			vSql = vSql & "cipDataVotacao " & fTpDado(8, , , 4)

			vSql = vSql & mFP

			cStack.Push(15)
			GoTo ExecutaSQL
		End If
SAU_CIPA_MEMBRO_nCodSeq:

		If fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipNroSeq") = False Then
			mProcesso = "Alterando SAU_CIPA_MEMBRO"
			vSql = "ALTER TABLE SAU_CIPA_MEMBRO" & mInc & mAP

			vSql = vSql & "cipNroSeq " & fTpDado(4, , , 4)

			vSql = vSql & mFP

			cStack.Push(16)
			GoTo ExecutaSQL
		End If
SAU_CARGOSIPA_COD_RAIS:

		If fSeJaExisteColuna("CARGOCIP", "cadCodRAIS") = False Then
			mProcesso = "Alterando CARGOCIP"
			vSql = "ALTER TABLE CARGOCIP " & mInc & mAP

			vSql = vSql & "cadCodRAIS " & fTpDado(10, 2, , 4)

			vSql = vSql & mFP

			cStack.Push(17)
			' Number 17 maps to fimFunction, which ends the run after the last statement.
			GoTo ExecutaSQL
		End If

' Normal exit for all paths, including a refused error: the progress window is always closed here
' before leaving.
fimFunction:
		oProg.CR_Termina()
		Exit Function

TrataErro:
		' Error number, description, the current step name and the failing statement, so the
		' message shows which of the seventeen steps broke.
		mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
			"Processo: " & mProcesso & vbCrLf & _
			vSql

		If VBLibrary.VB6Methods.MsgBox6(mMsgErro & "!Continua atualização?", _
					MsgBoxStyle.YesNo, _
					"Confirmação") = MsgBoxResult.Yes Then
			' Yes continues with the statement after the one that failed. For a failure in
			' mHdlADO.Execute, that means the rest of ExecutaSQL runs and the step sequence goes
			' on to the next label.
			Resume Next
		End If

		' No makes the error text the result and jumps to fimFunction to close the progress
		' window.
		fSvcPack635 = mMsgErro
		Resume fimFunction

ExecutaSQL:
		' The same vSql goes to AtualizaPostgres and then to mHdlADO.Execute, in that order, for
		' every step.
		AtualizaPostgres(vSql)
		mHdlADO.Execute(vSql)

		' Only when mClasseBD is 0. The table name is cut from CREATE statements and passed to
		' sSetPermiteStrNula; ALTER statements do not contain the prefix, so InStr gives 0 and
		' they are skipped.
		If mClasseBD = 0 Then
			iPosAnt = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
			If iPosAnt <> 0 Then
				iPosAtu = InStr(vSql, "(")
				' Takes the text between the prefix and the first "(" and trims it. For example,
				' with the prefix starting at 1, 13 characters long, and "(" at 30, Mid reads 16
				' characters from position 14, and Trim leaves the table name.
				mNomeTabela = Trim(Mid(vSql, iPosAnt + Len("CREATE " & mTableComplemento & " TABLE"), iPosAtu - iPosAnt - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(mNomeTabela)
			End If
		End If
		' Progress grows by pPasso (100 / 17) for each executed statement, so it stays within
		' 100.
		pCont = pCont + 1
		' Counts only executed statements. iPosAnt just receives the return value here; it is
		' reassigned before the next name extraction.
		iPosAnt = oProg.CR_SetProgresso(mProcesso, pCont * pPasso)
		VBLibrary.VB6Methods.DoEvents6()

		If cStack.Count = 0 Then
			' An empty stack means ExecutaSQL was reached without a step pushing a return number.
			' Raising an error sends control to TrataErro instead of the Select Case.
			Err.Raise(3)
		End If

		' Each Case n jumps to the label right after the block that pushed n. A number with no
		' Case falls out of the Select and leaves the function without closing the progress
		' window.
		Select Case cStack.Pop()
			Case 1 : GoTo SAU_CAD_ATIV_SIPAT
			Case 2 : GoTo SAU_CAD_ATIV_CIPA
			Case 3 : GoTo SAU_CIPA_CodAnteriorCIPA
			Case 4 : GoTo SAU_CIPA_MEMBRO_Votacao
			Case 5 : GoTo SAU_CIPA_EMPREGADOR_RESP
			Case 6 : GoTo SAU_CAD_ATIV_COMIS_ELEITORAL
			Case 7 : GoTo SAU_CIPA_ATIV_PROC_ELEIT
			Case 8 : GoTo SAU_CIPA_REUNIAO_ORD
			Case 9 : GoTo SAU_CIPA_REUNIAO_ORD_ATA
			Case 10 : GoTo SAU_CIPA_SIPAT
			Case 11 : GoTo SAU_CIPA_REUNIAO_CONVOC
			Case 12 : GoTo SAU_CIPA_REUNIAO_EXTR_ATA
			Case 13 : GoTo SAU_CIPA_ATIVIDADES
			Case 14 : GoTo SAU_CIPA_DATA_VOTACAO
			Case 15 : GoTo SAU_CIPA_MEMBRO_nCodSeq
			Case 16 : GoTo SAU_CARGOSIPA_COD_RAIS
			Case 17 : GoTo fimFunction
		End Select

	End Function
End Module
