' Applies database update 781: it adds and alters columns, creates tables, moves evaluation
' settings out of ADC_PARAM into the new ADC_TIPO_FICHAS table, rekeys WEB_PROGRAMACAO_FERIAS, and
' finally records the update in SIS_CONTROLE_SERVICO. Most steps are guarded by a table or column
' existence check, so a rerun skips the parts already applied. Every statement goes through
' Executa with the same progress variables, and other update functions are chained in at fixed
' points, where a non-empty returned string ends this run at Fim. Any runtime error lands in
' TrataErro, which lets the user resume with the next statement or abort with the error text as
' the result.
Imports VBLibrary.VB6Methods

Partial Module Pack2
	''' <summary>
	''' Returns an empty string when every step finished, or an error or abort message otherwise;
	''' callers can treat any non-empty result as failure.
	''' </summary>
	Public Function fSvcPack781() As String
		Dim hdlStack As New Stack(Of Integer)
		' From here on any runtime error jumps to TrataErro, which can resume at the statement
		' after the failing one, so later steps may run after an earlier one failed.
		On Error GoTo TrataErro

		Dim sSql As String = ""
		Dim sTabela As String = ""
		Dim sTabAux As String = ""
		Dim sMsgErro As String = ""

		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""

		Dim iCont As Short
		Dim dPercent As Double


		Dim oRs As ADODB.Recordset

		'======================================================
		With oProg
			' The progress window is set up before any work: not global, not interruptible, with
			' the titles shown while tables are updated.
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 781"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		'======================================================

		dPercent = 100
		' Assigning False to a Short stores 0, so the counter handed to Executa starts at zero.
		iCont = False

		' A single progress stage is reported at 100 percent; DoEvents6 then lets the window
		' repaint before the long run of statements.
		oProg.CR_SetProgresso("Verificação", dPercent)
		DoEvents6()

		'#####################################################################################################################################################

		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sTabela = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack781 = "Tablespaces não informadas!"
				' This early exit skips Fim, so the progress window has to be closed here as well.
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		' Fills the four fragments used to build ALTER TABLE statements: sInc or sAlt follows the
		' table name to add or to change columns, and sAP and sFP wrap the column definitions.
		InicializaVariaveis(sAlt, sInc, sAP, sFP)


		'#####################################################################################################################################################

		fSvcPack781 = fSvcPack791()
		If fSvcPack781 <> "" Then GoTo Fim

		'#####################################################################################################################################################

		If Not fSeJaExisteColuna("CES_CARGO", "ElegivelAvalCompet") Then
			sTabela = "Alterando CES_CARGO"
			sSql = "ALTER TABLE CES_CARGO" & sInc & sAP
			sSql = sSql & "ElegivelAvalCompet " & fTpDado(3, 0, False, 3)
			sSql = sSql & "ElegivelAvalMetas " & fTpDado(3, 0, False, 4)
			sSql = sSql & sFP

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			If fRetornaCst() <> "CST0004" Then
				sSql = "UPDATE CES_CARGO SET ElegivelAvalCompet = 1, ElegivelAvalMetas = 1"

				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
			End If
		End If

		'#####################################################################################################################################################

		If Not fSeJaExisteTabela("ADC_TIPO_FICHAS") Then
			sTabela = "Criando ADC_TIPO_FICHAS"
			' mTableComplemento is placed between CREATE and TABLE, so its text decides the kind
			' of table created for every new table in this update.
			sSql = "CREATE " & mTableComplemento & " TABLE ADC_TIPO_FICHAS ("
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "Edicao " & fTpDado(10, 10, True, 0)
			sSql = sSql & "TipoAvaliacao " & fTpDado(3, 0, True, 0)
			sSql = sSql & "TipoFicha " & fTpDado(3, 0, True, 0)
			sSql = sSql & "NroEixo " & fTpDado(3, 0, False, 0)
			sSql = sSql & "NomeAvaliacao " & fTpDado(10, 70, False, 0)
			sSql = sSql & "PermiteIndividual " & fTpDado(3, 0, False, 0)
			sSql = sSql & "UsaConsensual " & fTpDado(3, 0, False, 0)
			sSql = sSql & "PesoTotal " & fTpDado(7, 0, False, 0)
			sSql = sSql & "TipoPeso " & fTpDado(3, 0, False, 0)
			sSql = sSql & "DataIniInclusao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataFimInclusao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataIniRevisao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataFimRevisao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataIniTabulacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataFimTabulacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "PermiteAlterarResposta " & fTpDado(3, 0, False, 0)
			sSql = sSql & "PermiteAvaliacaoExtra " & fTpDado(3, 0, False, 0)
			sSql = sSql & "TextoAbertura01 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoAbertura02 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoFim01 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoFim02 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Q1 " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Q2 " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Q3 " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Q4 " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Finalizada " & fTpDado(3, 0, False, 0)
			sSql = sSql & "QtdMinMetas " & fTpDado(3, 0, False, 0)
			sSql = sSql & "QtdMaxMetas " & fTpDado(3, 0, False, 0)
			sSql = sSql & "CodGrupoTendencias " & fTpDado(4, 0, False, 0)
			sSql = sSql & "TempoMinAdmissao " & fTpDado(3, 0, False, 0)
			sSql = sSql & "UsaGrupoConceitos " & fTpDado(3, 0, False, 0)
			sSql = sSql & "NotificaAvaliador " & fTpDado(3, 0, False, 0)
			' The column fragments are joined with no separator here, so the CONSTRAINT clause
			' relies on the text from fTpDado to close each column definition.
			sSql = sSql & " CONSTRAINT PK_ADCTIPOFICHAS"
			sSql = sSql & " PRIMARY KEY (CodEmpresa, Edicao, TipoAvaliacao, TipoFicha)"

			' For class 1 the key index and the table get their own tablespaces, and the closing
			' parenthesis moves before the TABLESPACE clause; other classes just close the column
			' list.
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			'' selecionando as fichas de metas
			If fRetornaCst() <> "CST0004" Then
				' Copies the old settings: each ADC_PARAM row becomes one or two ADC_TIPO_FICHAS
				' rows, read in key order.
				sSql = "SELECT * FROM ADC_PARAM "
				sSql = sSql & "ORDER BY CodEmpresa ASC, Edicao ASC, TipoAvaliacao ASC"

				oRs = mHdlADO.Execute(sSql, , 0)
				Do While Not oRs.EOF
					Dim iNroUsa As Short
					' Pass 0 always inserts; pass 1 inserts only when UsaFichaMetas is 1. VB Or
					' does not short-circuit, so UsaFichaMetas is read on both passes. Example: a
					' row with UsaFichaMetas = 1 yields TipoFicha 1 and 2, one with 0 yields only
					' TipoFicha 1.
					For iNroUsa = 0 To 1
						If iNroUsa = 0 Or (oRs.Fields("UsaFichaMetas").Value = 1 And iNroUsa = 1) Then
							sSql = "INSERT INTO ADC_TIPO_FICHAS ("
							sSql = sSql & "CodEmpresa, "
							sSql = sSql & "Edicao, "
							sSql = sSql & "TipoAvaliacao, "
							sSql = sSql & "TipoFicha, "
							sSql = sSql & "NroEixo, "
							sSql = sSql & "NomeAvaliacao, "
							sSql = sSql & "PermiteIndividual, "
							sSql = sSql & "UsaConsensual, "
							sSql = sSql & "PesoTotal, "
							sSql = sSql & "TipoPeso, "
							sSql = sSql & "DataIniInclusao, "
							sSql = sSql & "DataFimInclusao, "
							sSql = sSql & "DataIniRevisao, "
							sSql = sSql & "DataFimRevisao, "
							sSql = sSql & "DataIniTabulacao, "
							sSql = sSql & "DataFimTabulacao, "
							sSql = sSql & "PermiteAlterarResposta, "
							sSql = sSql & "PermiteAvaliacaoExtra, "
							sSql = sSql & "TextoAbertura01, "
							sSql = sSql & "TextoAbertura02, "
							sSql = sSql & "TextoFim01, "
							sSql = sSql & "TextoFim02, "
							sSql = sSql & "Q1, "
							sSql = sSql & "Q2, "
							sSql = sSql & "Q3, "
							sSql = sSql & "Q4, "
							sSql = sSql & "Finalizada, "
							sSql = sSql & "QtdMinMetas, "
							sSql = sSql & "QtdMaxMetas, "
							sSql = sSql & "CodGrupoTendencias, "
							sSql = sSql & "TempoMinAdmissao, "
							sSql = sSql & "UsaGrupoConceitos, "
							sSql = sSql & "NotificaAvaliador "
							sSql = sSql & ") VALUES ("
							' Appending "" turns a null field into an empty string, and single
							' quotes are doubled before the value is quoted, so D'Agua is written
							' as 'D''Agua'.
							sSql = sSql & "'" & Replace(oRs.Fields("CodEmpresa").Value & "", "'", "''") & "',"
							sSql = sSql & "'" & Replace(oRs.Fields("Edicao").Value & "", "'", "''") & "',"
							' TipoAvaliacao goes into the statement unquoted, as a number.
							sSql = sSql & oRs.Fields("TipoAvaliacao").Value & ", "
							' TipoFicha and NroEixo both get the pass number plus one, so the new
							' key column only ever holds 1 or 2 for migrated rows.
							sSql = sSql & iNroUsa + 1 & ", "
							sSql = sSql & iNroUsa + 1 & ", "
							sSql = sSql & "'" & Replace(oRs.Fields("NomeAvaliacao").Value & "", "'", "''") & "',"
							' Numeric fields go through CR_fDesformatVlr and are spliced in
							' without quotes.
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("PermiteIndividual").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("UsaConsensual").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("PesoTotal").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("TipoPeso").Value) & ", "
							' Each date is first formatted as dd/mm/yyyy, then CR_fFormatDataEdit
							' turns it into the date literal for the current database class.
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataIniInclusao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataFimInclusao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataIniRevisao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataFimRevisao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataIniTabulacao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataFimTabulacao").Value, "dd/mm/yyyy"), mClasseBD, "") & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("PermiteAlterarResposta").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("PermiteAvaliacaoExtra").Value) & ", "
							sSql = sSql & "'" & Replace(oRs.Fields("TextoAbertura01").Value & "", "'", "''") & "',"
							sSql = sSql & "'" & Replace(oRs.Fields("TextoAbertura02").Value & "", "'", "''") & "',"
							sSql = sSql & "'" & Replace(oRs.Fields("TextoFim01").Value & "", "'", "''") & "',"
							sSql = sSql & "'" & Replace(oRs.Fields("TextoFim02").Value & "", "'", "''") & "',"
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Q1").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Q2").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Q3").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Q4").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Finalizada").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("QtdMinMetas").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("QtdMaxMetas").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("CodGrupoTendencias").Value) & ", "
							sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("TempoMinAdmissao").Value) & ","

							If fRetornaCst() = "CST0004" Then
								sSql = sSql & If(iNroUsa = 0, "1", "0")
							Else
								sSql = sSql & "1"
							End If
							' NotificaAvaliador is written as 0 for every migrated row.
							sSql = sSql & ", 0"
							sSql = sSql & ")"

							Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
						End If
					Next
					' The recordset is advanced only after both passes, so each source row is read
					' for one or two inserts.
					oRs.MoveNext()
				Loop
				sFechaRecordset769(oRs)
			End If

			' Existing ADC_FICHA_TAB rows are deleted only for CST0004 and only while ADC_PARAM
			' still has its old columns, that is, during the same run that creates
			' ADC_TIPO_FICHAS.
			If fRetornaCst() = "CST0004" And fSeJaExisteColuna("ADC_PARAM", "TipoAvaliacao") Then
				sSql = "DELETE FROM ADC_FICHA_TAB"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
			End If

			' The copied columns are dropped from ADC_PARAM only after the copy above; this block
			' sits inside the creation of ADC_TIPO_FICHAS, so it runs only in the pass that
			' creates that table.
			If fSeJaExisteColuna("ADC_PARAM", "TipoAvaliacao") Then
				sTabela = "Atualizando ADC_PARAM"
				' For classes 4 and 1 the primary key is dropped before any column is removed and
				' is rebuilt at the end on CodEmpresa and Edicao only; other classes do not touch
				' the key here.
				If mClasseBD = 4 Or mClasseBD = 1 Then
					sSql = "ALTER TABLE ADC_PARAM DROP PRIMARY KEY"
					Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
				End If

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TipoAvaliacao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN PermiteIndividual"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN UsaConsensual"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TipoPeso"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataIniInclusao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataFimInclusao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataIniRevisao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataFimRevisao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataIniTabulacao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN DataFimTabulacao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN PermiteAlterarResposta"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN PermiteAvaliacaoExtra"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TextoAbertura01"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TextoAbertura02"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TextoFim01"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TextoFim02"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN Q1"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN Q2"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN Q3"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN Q4"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN QtdMinMetas"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN QtdMaxMetas"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE ADC_PARAM DROP COLUMN TempoMinAdmissao"
				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				' The new key name PK_ADCPARAM1 is used for the rebuilt key.
				If mClasseBD = 4 Or mClasseBD = 1 Then
					sSql = "ALTER TABLE ADC_PARAM ADD CONSTRAINT "
					sSql = sSql & "PK_ADCPARAM1 PRIMARY KEY (CodEmpresa, Edicao)"
					Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
				End If
			End If
		End If

		'#####################################################################################################################################################

		If Not fSeJaExisteColuna("ADC_COMPETENCIA_ITEM", "Desativada") Then
			' The new column is added and then every existing row is set to 0, so no row is left
			' null.
			sTabela = "Atualizando ADC_COMPETENCIA_ITEM"
			sSql = "ALTER TABLE ADC_COMPETENCIA_ITEM " & sInc & sAP
			sSql = sSql & "Desativada " & fTpDado(3, 0, False, 4)
			sSql = sSql & sFP

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			sSql = "UPDATE ADC_COMPETENCIA_ITEM Set Desativada = 0"
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'' Verificando o campo DataCriacao
		If Not fSeJaExisteColuna("ADC_COMPETENCIA_ITEM", "DataCriacao") Then
			sTabela = "Atualizando ADC_COMPETENCIA_ITEM"
			sSql = "ALTER TABLE ADC_COMPETENCIA_ITEM " & sInc & sAP
			sSql = sSql & "DataCriacao " & fTpDado(8, 0, False, 4)
			sSql = sSql & sFP

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			' Existing items get the current date and time as their creation date; Now is passed
			' straight to CR_fFormatDataEdit, without the dd/mm/yyyy formatting used for the other
			' dates.
			sSql = "UPDATE ADC_COMPETENCIA_ITEM Set DataCriacao = " & oLib.CR_fFormatDataEdit(Now(), mClasseBD, "")
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'#####################################################################################################################################################

		'' ADC_FICHA_TAB
		'' Verificando a coluna   PercentAting
		If Not fSeJaExisteColuna("ADC_FICHA_TAB", "PercentAting") Then
			' Both percentage columns are added in one ALTER and then zeroed by two separate
			' UPDATEs.
			sTabela = "Atualizando ADC_FICHA_TAB"
			sSql = "ALTER TABLE ADC_FICHA_TAB " & sInc & sAP
			sSql = sSql & "PercentAting " & fTpDado(7, 0, False, 3)
			sSql = sSql & "PercentAtingConsensual " & fTpDado(7, 0, False, 4)
			sSql = sSql & sFP

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			sSql = "UPDATE ADC_FICHA_TAB Set PercentAting = 0"
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			sSql = "UPDATE ADC_FICHA_TAB Set PercentAtingConsensual = 0"
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'' ADC_FICHA_TAB
		'' Verificando a coluna   Justificativa
		If Not fSeJaExisteColuna("ADC_FICHA_TAB", "Justificativa") Then
			sTabela = "Atualizando ADC_FICHA_TAB"
			sSql = "ALTER TABLE ADC_FICHA_TAB " & sInc & sAP
			sSql = sSql & "Justificativa " & fTpDado(10, 250, False, 4)
			sSql = sSql & sFP

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			' Existing rows get an empty justification instead of staying null.
			sSql = "UPDATE ADC_FICHA_TAB Set Justificativa = ''"
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'' ADC_FICHA_TAB
		'' Alterando conteúdo do Campo CodConceitoSel e CodConceitoSelConsensual
		If fSeJaExisteColuna("ADC_FICHA_TAB", "CodConceitoSel") Then
			' Guarded only by the column existing, so both definitions are reapplied with sAlt
			' each time this update runs.
			sTabela = "Alterando ADC_FICHA_TAB"
			sSql = "ALTER TABLE ADC_FICHA_TAB" & sAlt & sAP
			sSql = sSql & "CodConceitoSel " & fTpDado(4, 0, False, 2)
			sSql = sSql & sFP
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			sSql = "ALTER TABLE ADC_FICHA_TAB" & sAlt & sAP
			sSql = sSql & "CodConceitoSelConsensual " & fTpDado(4, 0, False, 2)
			sSql = sSql & sFP
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'#####################################################################################################################################################

		If Not fSeJaExisteTabela("ADC_FICHA_TAB_COMPLEM") Then
			' The nine key columns make each complement entry unique per edition, identification
			' key, competence item, evaluated person, evaluator, evaluator type, complement type
			' and sequence number.
			sTabela = "Criando ADC_FICHA_TAB_COMPLEM"
			sSql = "CREATE " & mTableComplemento & " TABLE ADC_FICHA_TAB_COMPLEM ("
			sSql = sSql & "Edicao " & fTpDado(10, 10, True, 0)
			sSql = sSql & "ChvIdentificacao " & fTpDado(10, 250, True, 0)
			sSql = sSql & "CodCompetencia " & fTpDado(10, 30, True, 0)
			sSql = sSql & "CodItemCompet " & fTpDado(10, 8, True, 0)
			sSql = sSql & "CodAvaliado " & fTpDado(4, 0, True, 0)
			sSql = sSql & "CodAvaliador " & fTpDado(4, 0, True, 0)
			sSql = sSql & "TipoAvaliador " & fTpDado(3, 0, True, 0)
			sSql = sSql & "TipoComplemento " & fTpDado(3, 0, True, 0)
			sSql = sSql & "NroSequencial " & fTpDado(3, 0, True, 0)
			sSql = sSql & "Conteudo01 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Conteudo02 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Conteudo03 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Conteudo04 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "DataInclusao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "PrazoConclusao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataConclusao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Status " & fTpDado(3, 0, False, 0)
			sSql = sSql & " CONSTRAINT PK_ADCTABC"
			sSql = sSql & " PRIMARY KEY (Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, CodAvaliado, CodAvaliador, TipoAvaliador, TipoComplemento, NroSequencial)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		If Not fSeJaExisteTabela("WEB_ADC_COMPETENCIA_ITEM") Then
			' The table is created with PesoItem already in it; the later PesoItem check only adds
			' the column to tables made before this definition.
			sTabela = "Criando WEB_ADC_COMPETENCIA_ITEM"
			sSql = "CREATE " & mTableComplemento & " TABLE WEB_ADC_COMPETENCIA_ITEM ("
			sSql = sSql & "CodRequisitante " & fTpDado(4, 0, True, 0)
			sSql = sSql & "CodCompetencia " & fTpDado(10, 30, True, 0)
			sSql = sSql & "CodItem " & fTpDado(10, 8, True, 0)
			sSql = sSql & "Denominacao " & fTpDado(10, 70, False, 0)
			sSql = sSql & "Descricao01 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Descricao02 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Descricao03 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Descricao04 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Descricao05 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Descricao06 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "CodGrupoConceitos " & fTpDado(10, 8, False, 0)
			sSql = sSql & "DataSolicitacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DataAprovacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Situacao " & fTpDado(3, 0, False, 0)
			sSql = sSql & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "CodAprovador " & fTpDado(4, 0, False, 0)
			sSql = sSql & "PesoItem " & fTpDado(7, 0, False, 0)
			sSql = sSql & " CONSTRAINT PK_WCOMPIAV"
			sSql = sSql & " PRIMARY KEY (CodRequisitante, CodCompetencia, CodItem)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If

			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		'#####################################################################################################################################################
		If Not fSeJaExisteColuna("ADC_TIPO_FICHAS", "NotificaAvaliador") Then
			' ADC_TIPO_FICHAS created above already has this column, so this step only changes
			' tables that existed before it, setting the new column to 0.
			sTabela = "Alterando ADC_TIPO_FICHAS"
			sSql = "ALTER TABLE ADC_TIPO_FICHAS" & sInc & sAP
			sSql = sSql & "NotificaAvaliador " & fTpDado(3, 0, False, 4)
			sSql = sSql & sFP
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			sSql = "UPDATE ADC_TIPO_FICHAS Set NotificaAvaliador = 0"
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If
		'#####################################################################################################################################################

		If Not fSeJaExisteColuna("WEB_ADC_COMPETENCIA_ITEM", "PesoItem") Then
			sTabela = "Alterando WEB_ADC_COMPETENCIA_ITEM"
			sSql = "ALTER TABLE WEB_ADC_COMPETENCIA_ITEM" & sInc & sAP
			sSql = sSql & "PesoItem " & fTpDado(7, 0, False, 4)
			sSql = sSql & sFP
			Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
		End If

		' Update 734 runs when WEB_MENU_PORTAL is absent, so the query right after always has its
		' table.
		If Not fSeJaExisteTabela("WEB_MENU_PORTAL") Then
			fSvcPack781 = fSvcPack734()
			If fSvcPack781 <> "" Then GoTo Fim
		End If

		' When menu entry 10002 is not found, update 748 is run.
		sSql = "select * from WEB_MENU_PORTAL where wmpcodmenu = 10002"
		oRs = mHdlADO.Execute(sSql, , 0)

		If oRs.EOF Then
			fSvcPack748()
		End If
		sFechaRecordset769(oRs)


		' Update 769 runs only when WEB_APROVACAO_STATUS exists without NroReq, so the holiday
		' block below can rely on that column.
		If fSeJaExisteTabela("WEB_APROVACAO_STATUS") Then

			If Not fSeJaExisteColuna("WEB_APROVACAO_STATUS", "NroReq") Then

				fSvcPack781 = fSvcPack769()
				If fSvcPack781 <> "" Then GoTo Fim
			End If
		End If

		'' Notas 777
		'' Programação Férias
		If fSeJaExisteColuna("WEB_APROVACAO_STATUS", "NroReq") Then
			' The holiday block runs once: it requires NroReq and stops being applied after
			' prfNroSequencial exists.
			If Not fSeJaExisteColuna("WEB_PROGRAMACAO_FERIAS", "prfNroSequencial") Then
				sTabela = "Alterando WEB_PROGRAMACAO_FERIAS"
				' The old key must go before the key columns change; classes 4 and 1 drop it as
				' PRIMARY KEY, the others by its constraint name.
				sSql = "ALTER TABLE WEB_PROGRAMACAO_FERIAS DROP CONSTRAINT PK_WPROGFER"

				If mClasseBD = 4 Or mClasseBD = 1 Then
					sSql = "ALTER TABLE WEB_PROGRAMACAO_FERIAS DROP PRIMARY KEY"
				End If

				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				sSql = "ALTER TABLE WEB_PROGRAMACAO_FERIAS" & sInc & sAP
				' The new key column is added with a default of 1 so existing rows get a value.
				sSql = sSql & "prfNroSequencial " & fTpDado(3, 0, True, 4) & " DEFAULT(1)"
				sSql = sSql & sFP

				' The default clause is rewritten per class. Class 4 writes DEFAULT 1. Class 1
				' swaps the order: if the column text is "<type> NOT NULL DEFAULT(1)", the first
				' Replace gives "<type> DEFAULT 1 DEFAULT(1)" and the second "<type> DEFAULT 1 NOT
				' NULL".
				Select Case mClasseBD

					Case 4
						sSql = Replace(sSql, "DEFAULT(1)", "DEFAULT 1")

					Case 1
						sSql = Replace(sSql, "NOT NULL", "DEFAULT 1")
						sSql = Replace(sSql, "DEFAULT(1)", "NOT NULL")

				End Select

				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				' Each approval row of routine 11 with NroReq 0 is copied with NroReq 1, and the
				' originals are deleted only after all copies, so the copy loop reads every source
				' row.
				sSql = "Select * from web_aprovacao_status where Rotina = 11 and NroReq = 0"

				oRs = mHdlADO.Execute(sSql, , 0)

				Do While Not oRs.EOF
					sSql = "INSERT INTO WEB_APROVACAO_STATUS ("
					sSql = sSql & "Rotina,"
					sSql = sSql & "Nivel,"
					sSql = sSql & "CodPessoaRequis, "
					sSql = sSql & "CodPessoaRequisitado, "
					sSql = sSql & "DataEnvio, "
					sSql = sSql & "CodPessoaAprov, "
					sSql = sSql & "DataAprov, "
					sSql = sSql & "Notificacao, "
					sSql = sSql & "NroReq"
					sSql = sSql & ") VALUES ("
					' Rotina, Nivel and both requester codes go in unformatted; the two dates and
					' the remaining numbers use the same conversions as the migration above.
					sSql = sSql & oRs.Fields("Rotina").Value & ","
					sSql = sSql & oRs.Fields("Nivel").Value & ","
					sSql = sSql & oRs.Fields("CodPessoaRequis").Value & ","
					sSql = sSql & oRs.Fields("CodPessoaRequisitado").Value & ","
					sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataEnvio").Value, "dd/mm/yyyy"), mClasseBD, "") & ","
					sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("CodPessoaAprov").Value) & ","
					sSql = sSql & oLib.CR_fFormatDataEdit(Format6(oRs.Fields("DataAprov").Value, "dd/mm/yyyy"), mClasseBD, "") & ","
					sSql = sSql & oLib.CR_fDesformatVlr(oRs.Fields("Notificacao").Value) & ", "
					sSql = sSql & 1

					sSql = sSql & ")"

					Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)
					oRs.MoveNext()
				Loop
				sFechaRecordset769(oRs)

				sSql = "delete from web_aprovacao_status where Rotina = 11 and NroReq = 0"

				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

				' The key is rebuilt with prfNroSequencial added, under the new name PK_WPROGFER1.
				sSql = "ALTER TABLE WEB_PROGRAMACAO_FERIAS ADD CONSTRAINT "
				sSql = sSql & "PK_WPROGFER1 PRIMARY KEY (prfCodPessoa, prfInicPerAquisitivo, prfNroPeriodoGozo, prfNroSequencial)"

				Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

			End If
		End If

		' Updates 841 and 842 run last, each able to end this update with its message.
		fSvcPack781 = fSvcPack841()
		If fSvcPack781 <> "" Then GoTo Fim

		''notas 818
		fSvcPack781 = fSvcPack842()
		If fSvcPack781 <> "" Then GoTo Fim

		' Any earlier record of this update is removed before the insert, so rerunning leaves a
		' single row for version 7770, service 781.
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 781"
		Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

		' The VALUES list has no column names, so it depends on SIS_CONTROLE_SERVICO's column
		' order: version text, service number, then today's date.
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & ",781"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today(), "dd/mm/yyyy"), mClasseBD, "")
		sSql = sSql & ")"
		Executa(sSql, sTabAux, iCont, sTabela, dPercent, 0)

		' The empty string reports success to the caller.
		fSvcPack781 = ""
Fim:
		' Every path through Fim, including aborts from the error handler and failed chained
		' updates, closes the progress window here.
		oProg.CR_Termina()
		Exit Function

TrataErro:
		' The message holds the error number and text, the last step label set in sTabela and the
		' last SQL built; steps that do not set sTabela show the label of an earlier step.
		sMsgErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sTabela & vbNewLine & sSql
		' Yes resumes at the statement after the failing one, skipping only that statement; No
		' returns the message and leaves through Fim.
		If MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		Else
			fSvcPack781 = sMsgErro
			Resume Fim
		End If
	End Function

End Module
