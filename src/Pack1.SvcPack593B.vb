Imports ADODB
Imports VBLibrary


Partial Module Pack1

	''' <summary>
	''' Runs one upgrade pack. It creates each missing ESO_ table, rebuilds ESO_CAD_TRABALHADOR when
	''' it lacks nrReciboContr, and last runs the ALTER on idEventoContr. Each block only builds nSQL,
	''' pushes its resume number and jumps to executaSQL, which executes the statement and jumps
	''' back. The result is an empty string when the end is reached, or the error text when the user
	''' declines to continue.
	''' </summary>
	Public Function fSvcPack593B() As String

		' Counts the statements that reach executaSQL in this run, starting from zero. Multiplied
		' by nPercentual, it gives the progress figure. A table that already exists adds nothing,
		' so on a rerun the count stays below 21 and the bar moves in fewer, equal steps.
		Dim nContador As Short
		Dim nPercentual As Double
		' Each executed statement moves the bar by 100 / 21, about 4.76 points: one share for each
		' resume number from 1 to 21. After three statements the bar shows 3 * 4.76 = 14.29. If a
		' block is added, both this divisor and the Case list have to grow for the shares to still
		' add up to 100.
		nPercentual = 100 / 21
		' Holds the resume point of the block whose statement is running. On the normal path each
		' Push is matched by exactly one Pop in executaSQL, so the stack never holds more than one
		' number.
		Dim nVetor As New Stack(Of Integer)

		' The handler is set before InicializaVariaveis, so that routine's errors also reach
		' TrataErro. At that point vProc and nSQL are still empty, so the message shows no step or
		' statement.
		On Error GoTo TrataErro

		' Holds the text of the statement whose block is active. executaSQL runs it and reads it
		' again to find a table name, and TrataErro prints it. The first nSQL line of each block
		' is a plain assignment rather than an append, so no text from an earlier statement is
		' carried into the next one.
		Dim nSQL As String = ""
		' In executaSQL, nPos1 gets the position where the CREATE prefix starts and nPos2 the
		' position of the first opening parenthesis. The table name is the text between the end of
		' the prefix and nPos2.
		Dim nPos1 As Short
		Dim nPos2 As Short
		' The step label, shown both by CR_SetProgresso and in the error message. Each CREATE
		' block and the ALTER block set it before building nSQL. A failure while the column list
		' is being built is therefore already labelled with the table that block creates.
		Dim vProc As String = ""
		' Receives the table name cut out of a CREATE statement in executaSQL. It is passed to
		' sSetPermiteStrNula and is not read anywhere else.
		Dim nTabela As String = ""
		' Filled only in TrataErro. The same text is both shown to the user and, when the user
		' declines to continue, returned as the function's result.
		Dim vMsgErro As String = ""

		Dim vInc As String = ""
		' In the ALTER at L19, vAlt and vAP are appended right after the table name, and vFP after
		' the column definition. Whatever InicializaVariaveis stores in these three therefore
		' becomes the words of that clause.
		Dim vAlt As String = ""
		Dim vAP As String = ""
		Dim vFP As String = ""


		' The four strings are passed in here. Only the ALTER at L19 reads them afterwards.
		CRRotinas.InicializaVariaveis(vAlt, vInc, vAP, vFP)


		' The tables up to S1080 are keyed by DataGeracao, HoraGeracao, CodEmpresa and NroFilial,
		' plus in most cases the item's own code. Each generation is kept as a separate row
		' instead of replacing the previous one. This table has no item code, so it holds one row
		' per company and branch per generation moment.
		If CRRotinas.fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") = False Then
			' This is set before the first fTpDado call. An error raised while the column list is
			' built is then reported under this table's step rather than the previous one.
			vProc = "Criando ESO_S1000_TAB_EMPREGADOR"
			' mTableComplemento goes between CREATE and TABLE in every statement, and executaSQL
			' searches for the same text to find the table name.
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1000_TAB_EMPREGADOR ("
			' No commas are written between columns or before the Constraint clause, so the text
			' fTpDado returns has to carry the separator. The third argument is True for every key
			' column in every table; keep it True for any column added to a Primary Key.
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			' HoraGeracao sits next to DataGeracao in the key. Two generations on the same date
			' with different HoraGeracao values give two separate rows for the same company and
			' branch, not a key clash.
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' Operacao through dtFimValidade form a run of fourteen columns. Every table up to
			' S1080 repeats that run in the same order with the same fTpDado arguments, so a
			' change to one of these columns belongs in all eight blocks.
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			' The validity columns take the same fTpDado arguments as DataGeracao. The pair
			' dtIniNovaValidadeAlt and dtFimNovaValidadeAlt near the end of the list repeats that
			' shape, and every table up to S1080 carries both pairs.
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nomeRazao " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "classTrib " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "natJuridica " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "cnaePreponderante " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "indCooperativa " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indConstrutora " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "aliqRat " & CRRotinas.fTpDado(3, 0, False)
			' fap and aliqRatAjustada use a different first argument from aliqRat. The same three
			' columns, with these exact arguments, appear again in the S1060 and S1080 tables.
			nSQL = nSQL & "fap " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "aliqRatAjustada " & CRRotinas.fTpDado(7, 0, False)
			' Process references come in pairs with arguments (10, 1) and (10, 50): here for Rat
			' and Fap, in the S1010 table for CP, IRRF, FGTS and SIND, and in S1070 as tpProcesso
			' and nrProcesso.
			nSQL = nSQL & "tpProcessoRat " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoRat " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "tpProcessoFap " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoFap " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "siglaMin " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nrCertificado " & CRRotinas.fTpDado(10, 40, False)
			nSQL = nSQL & "dtEmissaoCertificado " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtVenctoCertificado " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrProtRenovacao " & CRRotinas.fTpDado(10, 40, False)
			nSQL = nSQL & "dtProtRenovacao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtDou " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "pagDou " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nomeContato " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "cpfContato " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "foneFixoContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "foneCelularContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "faxContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "emailContato " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "banco " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "agencia " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpContaBancaria " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrContaBancaria " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "utilizaFinanciamento " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "debitoAutomatico " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "avisosSMS " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "agendaRecolhimento " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "cnpjSoftwareHouse " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeRazaoSH " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nomeContatoSH " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "telefoneSH " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "codMunicipioSH " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "ufSH " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "emailSH " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "indAcordoIsencaoMulta " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSocioOstensivo " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "indSituacaoEspecial " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			' Each block gives its key its own constraint name. A new table needs a name of its
			' own, because databases that scope constraint names to the schema, Oracle among them,
			' reject a second CREATE that reuses one.
			nSQL = nSQL & "Constraint PK_ESO_S1000 "
			' The key list is written without the closing parenthesis of the column list. The If
			' that follows supplies it, so that the Oracle index clause can still go inside the
			' parenthesis.
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial)"
			' With mClasseBD = 1 the Oracle tablespace clauses are added. USING INDEX belongs to
			' the key constraint and must come before the closing parenthesis. The data TABLESPACE
			' clause follows that parenthesis.
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				' For any other mClasseBD, only the bare closing parenthesis is added.
				' mTableComplemento is then the only part of the statement that depends on the
				' database class.
				nSQL = nSQL & ")"
			End If
			' Pushing 1 makes executaSQL come back to L0, the label right after this block.
			nVetor.Push(1)
			' The block is skipped when the table exists, so rerunning the pack creates only what
			' is missing.
			GoTo proximo
		End If
' L0 is reached in two ways: by falling through when ESO_S1000 already exists, and by Case 1 after
' executaSQL has run the CREATE. Code placed at a label runs on both paths.
L0:

		' CodRubrica extends the generation key, so each item gets its own row per generation.
		If CRRotinas.fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") = False Then
			vProc = "Criando ESO_S1010_TAB_RUBRICA"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1010_TAB_RUBRICA ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' CodRubrica takes the same fTpDado arguments as NroFilial, not the wider item codes
			' used by the lotação, cargo and jornada tables.
			nSQL = nSQL & "CodRubrica " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "descRubrica " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "natRubrica " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indProvDesc " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "codIncidCP " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codIncidIRRF " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codIncidFGTS " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codIncidSIND " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "repDSR " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "repDecTerceiro " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "repFerias " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "repRescisao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "fatorRubrica " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "tpProcessoCP " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoCP " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "extDecisaoCP " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "tpProcessoIRRF " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoIRRF " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "tpProcessoFGTS " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoFGTS " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "tpProcessoSIND " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcessoSIND " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1010 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodRubrica)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			' Every CREATE block ends with the same three steps: push a resume number, jump to
			' proximo, then come back to the label that follows. The number has to match a Case in
			' executaSQL.
			nVetor.Push(2)
			GoTo proximo
		End If
L1:

		' Both codLotacao and idChvLotacao are key columns, so two rows may share a codLotacao if
		' idChvLotacao differs.
		If CRRotinas.fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") = False Then
			vProc = "Criando ESO_S1020_TAB_LOTACAO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1020_TAB_LOTACAO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' codLotacao takes the same arguments as the codLotacao column of ESO_CAD_TRABALHADOR.
			' Both columns are therefore declared alike.
			nSQL = nSQL & "codLotacao " & CRRotinas.fTpDado(10, 30, True)
			nSQL = nSQL & "idChvLotacao " & CRRotinas.fTpDado(10, 17, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "descLotacao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "tpLotacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "tpInscEstab " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrInscEstab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpLogradouro " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "descLogradouro " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrLogradouro " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "complemento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "bairro " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "cep " & CRRotinas.fTpDado(10, 8, False)
			nSQL = nSQL & "codMunicipio " & CRRotinas.fTpDado(10, 7, False)
			nSQL = nSQL & "uf " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "fpas " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "codTerceiros " & CRRotinas.fTpDado(10, 7, False)
			nSQL = nSQL & "tpInscContratante " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrInscContratante " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscProprietario " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrInscProprietario " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1020 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codLotacao, idChvLotacao)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(3)
			GoTo proximo
		End If
L2:

		' This block comes before S1030. The table blocks do not depend on each other, so their
		' order only sets the order of the progress messages and of any error prompts.
		If CRRotinas.fSeJaExisteTabela("ESO_S1060_TAB_ESTABELECIMENTO") = False Then
			vProc = "Criando ESO_S1060_TAB_ESTABELECIMENTO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1060_TAB_ESTABELECIMENTO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' IdentEstabelecimento and idChvEstabelecimento play the same role in this key that
			' codLotacao and idChvLotacao play in the S1020 key: two item columns added to the
			' generation columns.
			nSQL = nSQL & "IdentEstabelecimento " & CRRotinas.fTpDado(10, 15, True)
			nSQL = nSQL & "idChvEstabelecimento " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "tpInscEstab " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrInscEstab " & CRRotinas.fTpDado(10, 20, False)
			' CodGPS and DenominacaoGPS appear here and in the S1080 table with the same
			' arguments.
			nSQL = nSQL & "CodGPS " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "DenominacaoGPS " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "fpas " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "codTerceiros " & CRRotinas.fTpDado(10, 7, False)
			nSQL = nSQL & "cnaePreponderante " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "aliqRat " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "fap " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "aliqRatAjustada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "indSubstPatronalObra " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1060 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentEstabelecimento, idChvEstabelecimento)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(4)
			GoTo proximo
		End If
L3:

		' The Primary Key names CodCargo while the column is declared codCargo. Under the standard
		' rule for unquoted identifiers, both names refer to the same column.
		If CRRotinas.fSeJaExisteTabela("ESO_S1030_TAB_CARGO") = False Then
			vProc = "Criando ESO_S1030_TAB_CARGO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1030_TAB_CARGO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' codCargo takes the same arguments as the codCargo column of ESO_CAD_TRABALHADOR, so
			' the two columns are declared alike.
			nSQL = nSQL & "codCargo " & CRRotinas.fTpDado(10, 30, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "descCargo " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "codCBO " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1030 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodCargo)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(5)
			GoTo proximo
		End If
L4:

		' The interval columns come in start and end pairs: the base pair, then Ad1 to Ad4. A
		' sixth interval needs both columns of a new pair.
		If CRRotinas.fSeJaExisteTabela("ESO_S1050_TAB_HORARIO") = False Then
			vProc = "Criando ESO_S1050_TAB_HORARIO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1050_TAB_HORARIO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' codJornada takes the same arguments as each codJornada column of
			' ESO_CAD_TRABALHADOR, such as codJornadaSegSextaJP and codJornadaTFlx.
			nSQL = nSQL & "codJornada " & CRRotinas.fTpDado(10, 30, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "descJornada " & CRRotinas.fTpDado(10, 100, False)
			' CodHorario is not in the key. A jornada therefore holds one horário per generation
			' row, and storing a second one needs a second codJornada.
			nSQL = nSQL & "CodHorario " & CRRotinas.fTpDado(10, 8, False)
			nSQL = nSQL & "descHorario " & CRRotinas.fTpDado(10, 100, False)
			' horaEntrada, horaSaida and all ten interval columns share the arguments (10, 4). A
			' new interval pair should use the same arguments.
			nSQL = nSQL & "horaEntrada " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "horaSaida " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "durJornada " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "tpJornada " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "descTpJornada " & CRRotinas.fTpDado(10, 100, False)
			' tpIntervalo and durIntervalo are single columns. The Ad1 to Ad4 pairs have times
			' only and no type or duration of their own.
			nSQL = nSQL & "tpIntervalo " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "durIntervalo " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "inicioIntervalo " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "terminoIntervalo " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "inicioIntervaloAd1 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "terminoIntervaloAd1 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "inicioIntervaloAd2 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "terminoIntervaloAd2 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "inicioIntervaloAd3 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "terminoIntervaloAd3 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "inicioIntervaloAd4 " & CRRotinas.fTpDado(10, 4, False)
			nSQL = nSQL & "terminoIntervaloAd4 " & CRRotinas.fTpDado(10, 4, False)
			' deltaEntrada and deltaSaida follow the interval pairs. A new interval pair inserted
			' before them changes only the column order, not the key.
			nSQL = nSQL & "deltaEntrada " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "deltaSaida " & CRRotinas.fTpDado(3, 0, False)

			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1050 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codJornada)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(6)
			GoTo proximo
		End If
L5:

		' IdentProcesso and idChvProcesso are both in the key, on top of the generation columns.
		If CRRotinas.fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") = False Then
			vProc = "Criando ESO_S1070_TAB_PROCESSO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1070_TAB_PROCESSO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IdentProcesso " & CRRotinas.fTpDado(10, 51, True)
			nSQL = nSQL & "idChvProcesso " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			' tpProcesso and nrProcesso take the same arguments as the process pairs in the S1000
			' and S1010 tables.
			nSQL = nSQL & "tpProcesso " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nrProcesso " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "indDecisao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtDecisao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "indDeposito " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "ufVara " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "codMunicipio " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "idVara " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "indAuditoria " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1070 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentProcesso, idChvProcesso)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(7)
			GoTo proximo
		End If
L6:

		' IdentOperPortuario is the only key column added to the generation columns.
		If CRRotinas.fSeJaExisteTabela("ESO_S1080_TAB_OPERPORTUARIO") = False Then
			vProc = "Criando ESO_S1080_TAB_OPERPORTUARIO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1080_TAB_OPERPORTUARIO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' IdentOperPortuario has the same width as IdentEstabelecimento. It is this table's
			' only item column in the key.
			nSQL = nSQL & "IdentOperPortuario " & CRRotinas.fTpDado(10, 15, True)
			nSQL = nSQL & "Operacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtIniValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimValidade " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrInscOperPortuario " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "CodGPS " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "DenominacaoGPS " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "aliqRat " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "fap " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "aliqRatAjustada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "dtIniNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtFimNovaValidadeAlt " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "Constraint PK_ESO_S1080 "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentOperPortuario)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(8)
			GoTo proximo
		End If
' L7 is the last label in the generation-keyed group. Case 8 brings control here after the S1080
' CREATE, and the monthly tables start right below.
L7:
		' From here on the tables are keyed by CodEmpresa, Competencia and NroFilial instead of
		' generation date and time. indApuracao and perApuracao are also key columns, so a company
		' and branch have one row per period.
		If CRRotinas.fSeJaExisteTabela("ESO_S1100_MENSAL_ABERTURA") = False Then
			vProc = "Criando ESO_S1100_MENSAL_ABERTURA"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1100_MENSAL_ABERTURA ("
			' In every monthly table the first three columns are CodEmpresa, Competencia and
			' NroFilial, all in the key, and the key list starts with them in that order.
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' IdentAbertura is a key column only in this table. The other monthly tables put
			' registration columns and invoice or party columns in that place.
			nSQL = nSQL & "IdentAbertura " & CRRotinas.fTpDado(10, 50, True)
			' The monthly tables have no Operacao column. IndExportacao and Exportado come right
			' after the leading key columns.
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			' indRetificacao and nrRecibo appear in every monthly table and in
			' ESO_CAD_TRABALHADOR. nrRecibo takes the same arguments as nrReciboContr in the
			' worker table.
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			' indApuracao and perApuracao are declared in the middle of the list but take True.
			' Their place in the key comes from the Primary Key clause, not from where the column
			' is declared.
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeResponsavel " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "cpfResponsavel " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "telefone " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "fax " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "email " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "infoApurGrauRisco " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indApurAliqFap " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "Constraint PK_ESO_S1100 " ' notar "idEventoContr " não faz mais parte da PK
			' The key order here is CodEmpresa, Competencia, NroFilial, IdentAbertura,
			' indApuracao, perApuracao. It differs from the declaration order, and the index
			' follows this list.
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, IdentAbertura, indApuracao,perApuracao)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(9)
			GoTo proximo
		End If

' L8 is reached by falling through when ESO_S1100 exists, or by Case 9 after its CREATE.
L8:
		' The key has ten columns: the period columns, InscricaoEmp, InscricaoTom, cnpjPrestador,
		' serieNF and numDoctoNF. Two rows with the same invoice series and number can coexist
		' only if one of the other key columns differs.
		If CRRotinas.fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM") = False Then
			vProc = "Criando ESO_S1310_MENSAL_SERV_TOM"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1310_MENSAL_SERV_TOM ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			' InscricaoEmp is a key column in each of the remaining monthly tables, always
			' directly after perApuracao in the key list.
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoTom " & CRRotinas.fTpDado(3, 0, False)
			' tpInscricaoTom and nrInscricaoTom stay outside the key. Only InscricaoTom takes
			' part, so two rows for the same period cannot be told apart by the type and number
			' columns alone.
			nSQL = nSQL & "nrInscricaoTom " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoTom " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "cnpjPrestador " & CRRotinas.fTpDado(10, 20, True)
			' nomePrestador takes True, yet it is not in the Primary Key clause below. The key is
			' set by that clause alone, so a third argument of True does not by itself make a
			' column part of it.
			nSQL = nSQL & "nomePrestador " & CRRotinas.fTpDado(10, 60, True)
			nSQL = nSQL & "vlrBrutoPrest " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "VlrBaseRetencaoPrest " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoPrest " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrAdicionalPrest " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "VlrNaoRetidoPrest " & CRRotinas.fTpDado(7, 0, False)
			' serieNF and numDoctoNF are the last two key columns. Together with the party columns
			' they let one invoice number occur once per prestador and tomador in a period.
			nSQL = nSQL & "serieNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "numDoctoNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "dtEmissaoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtPagtoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "tpServico " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "indObra " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrCno " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrBaseRetencao " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBruto " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoApurada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoSubEmpreitada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencao " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrAdicional " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "nrProcJud " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrNaoRetido " & CRRotinas.fTpDado(7, 0, False)
			' TpInscrProprietario takes (3, 5) where tpInscricaoTom takes (3, 0). The same (3, 5)
			' form is used for TpInscrProprietario in the S1320, S1330 and S1340 tables.
			nSQL = nSQL & "TpInscrProprietario " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "NrInscrProprietario " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "Constraint PK_ESO_S1310 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoTom,cnpjPrestador,serieNF,numDoctoNF)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(10)
			GoTo proximo
		End If
L9:

		' The key has the same shape as the S1310 table, with InscricaoPrest and
		' InscricaoContratante as the party columns.
		If CRRotinas.fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST") = False Then
			vProc = "Criando ESO_S1320_MENSAL_SERV_PREST"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1320_MENSAL_SERV_PREST ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			' tpInscricaoPrest and nrInscricaoPrest are outside the key, and InscricaoPrest is
			' inside it. The contratante columns below follow the same split.
			nSQL = nSQL & "tpInscricaoPrest " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoPrest " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoPrest " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscContratante " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscContratante " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoContratante " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "nomeContratante " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "vlrBrutoContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "VlrServicosContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseRetencaoContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrAdicionalContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrNaoRetidoContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "serieNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "numDoctoNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "dtEmissaoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtPagtoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "tpServico " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "indObra " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrCno " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrBruto " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicos " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrDeducoes " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseRetencao " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoApurada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencaoSubEmpreitada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetencao " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrAdicional " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServico25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "nrProcJud " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrNaoRetido " & CRRotinas.fTpDado(7, 0, False)
			' cnpjSubempreiteiro and vlrRetidoSubempreitada exist only in this table among the
			' monthly ones.
			nSQL = nSQL & "cnpjSubempreiteiro " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrRetidoSubempreitada " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "TpInscrProprietario " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "NrInscrProprietario " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "Constraint PK_ESO_S1320 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoPrest,InscricaoContratante,serieNF,numDoctoNF)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(11)
			GoTo proximo
		End If
' L10 is reached by falling through when ESO_S1320 exists, or by Case 11 after its CREATE.
L10:

		' cnpjCooperativa takes the place that cnpjPrestador holds in the S1310 key.
		' nomeCooperativa stays outside the key.
		If CRRotinas.fSeJaExisteTabela("ESO_S1330_MENSAL_SERV_TOM_COOP") = False Then
			vProc = "Criando ESO_S1330_MENSAL_SERV_TOM_COOP"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1330_MENSAL_SERV_TOM_COOP ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoTom " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoTom " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoTom " & CRRotinas.fTpDado(10, 20, True)
			' cnpjCooperativa takes True and is in the key. nomeCooperativa takes False, unlike
			' nomePrestador in S1310.
			nSQL = nSQL & "cnpjCooperativa " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "nomeCooperativa " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "serieNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "numDoctoNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "dtEmissaoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtPagtoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "indObra " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrCno " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrBruto " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrMatEquip " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicos " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrDeducoes " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrAdicional " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicosCE15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicosCE20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicosCE25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoopAtC " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoopAtC15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoopAtC20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoopAtC25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "TpInscrProprietario " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "NrInscrProprietario " & CRRotinas.fTpDado(10, 20, False)
			' Three incidence groups follow, numbered 1, 2 and 9. Each one is an incidencia column
			' plus a total and the 15, 20 and 25 variants of vlrBaseCoop, all with the same
			' arguments. Another group would repeat those five columns under a new number.
			nSQL = nSQL & "incidencia1 " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrBaseCoop1Tot " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop1Tot15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop1Tot20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop1Tot25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "incidencia2 " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrBaseCoop2Tot " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop2Tot15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop2Tot20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop2Tot25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "incidencia9 " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrBaseCoop9Tot " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop9Tot15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop9Tot20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop9Tot25 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "Constraint PK_ESO_S1330 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoTom,cnpjCooperativa,serieNF,numDoctoNF)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(12)
			GoTo proximo
		End If
L11:

		' The key matches the S1320 table: InscricaoPrest and InscricaoContratante plus the
		' invoice series and number.
		If CRRotinas.fSeJaExisteTabela("ESO_S1340_MENSAL_SRV_PRST_COOP") = False Then
			vProc = "Criando ESO_S1340_MENSAL_SRV_PRST_COOP"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1340_MENSAL_SRV_PRST_COOP ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoPrest " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoPrest " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoPrest " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscContratante " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscContratante " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoContratante " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "nomeContratante " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "vlrBrutoContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoopContr " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "serieNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "numDoctoNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "dtEmissaoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtPagtoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "indObra " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrCno " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrBruto " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrMatEquip " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicos " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrDeducoes " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBaseCoop " & CRRotinas.fTpDado(7, 0, False)
			' This table names its split columns vlrServicos15 to vlrServicos25. S1310 and S1320
			' use vlrServico15 to vlrServico25, and S1330 uses vlrServicosCE15 to vlrServicosCE25,
			' so queries must use the name each table declares.
			nSQL = nSQL & "vlrServicos15 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicos20 " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrServicos25 " & CRRotinas.fTpDado(7, 0, False)

			nSQL = nSQL & "TpInscrProprietario " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "NrInscrProprietario " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "Constraint PK_ESO_S1340 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoPrest,InscricaoContratante,serieNF,numDoctoNF)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(13)
			GoTo proximo
		End If
L12:

		' InscricaoAdq and InscricaoProdutor are the party columns in the key, followed by the
		' invoice series and number.
		If CRRotinas.fSeJaExisteTabela("ESO_S1350_MENSAL_AQS_PRODUCAO") = False Then
			vProc = "Criando ESO_S1350_MENSAL_AQS_PRODUCAO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1350_MENSAL_AQS_PRODUCAO ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoAdq " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoAdq " & CRRotinas.fTpDado(10, 20, False)
			' InscricaoAdq and InscricaoProdutor are the two party key columns. Their type and
			' number columns stay outside the key.
			nSQL = nSQL & "InscricaoAdq " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscProdutor " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscProdutor " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoProdutor " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "nomeProdutor " & CRRotinas.fTpDado(10, 60, False)
			' indAquisicao is not in the key. Acquisitions of different kinds that share the same
			' parties and invoice therefore use a single row.
			nSQL = nSQL & "indAquisicao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrTotalAquisicaoAdq " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrBrutoProd " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrContribDescPRProd " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrGilratDescPRProd " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrSenarDescPRProd " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "serieNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "numDoctoNF " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "dtEmissaoNF " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "vlrBruto " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrContribDescPR " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrGilratDescPR " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrSenarDescPR " & CRRotinas.fTpDado(7, 0, False)
			' nrProcJud is 50 wide here, against 20 in the S1310 and S1320 tables.
			nSQL = nSQL & "nrProcJud " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "Constraint PK_ESO_S1350 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoAdq,InscricaoProdutor,serieNF,numDoctoNF)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(14)
			GoTo proximo
		End If
L13:

		' Unlike the other monthly tables, serieNF and numDoctoNF are not in this key. There is
		' one row per period and set of registrations, so amounts for several invoices must fit in
		' one row.
		If CRRotinas.fSeJaExisteTabela("ESO_S1360_MENSAL_COM_PRODUCAO") = False Then
			vProc = "Criando ESO_S1360_MENSAL_COM_PRODUCAO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1360_MENSAL_COM_PRODUCAO ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoProd " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoProd " & CRRotinas.fTpDado(10, 20, False)
			' InscricaoProd and InscricaoAdquirente are the party key columns. This table has no
			' invoice columns at all.
			nSQL = nSQL & "InscricaoProd " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscAdquirente " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscAdquirente " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoAdquirente " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "nomeAdquirente " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "indComercializacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrTotalComercializacaoProd " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrComercializacao " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetidoProdRural " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "Constraint PK_ESO_S1360 "
			' The key has eight columns, two fewer than the tables with invoice series and number.
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoProd,InscricaoAdquirente)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(15)
			GoTo proximo
		End If
L14:
		' InscricaoAgente and InscricaoOrigDest are the party key columns. The received and made
		' transfers share that single row.
		If CRRotinas.fSeJaExisteTabela("ESO_S1370_MENSAL_RECURSO_CLUBE") = False Then
			vProc = "Criando ESO_S1370_MENSAL_RECURSO_CLUBE"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_S1370_MENSAL_RECURSO_CLUBE ("
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "Competencia " & CRRotinas.fTpDado(4, 0, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "indApuracao " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "perApuracao " & CRRotinas.fTpDado(10, 6, True)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoEmp " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoAgente " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoAgente " & CRRotinas.fTpDado(10, 20, False)
			' InscricaoAgente and InscricaoOrigDest take True and are in the key. The type and
			' number columns around them do not.
			nSQL = nSQL & "InscricaoAgente " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "tpInscricaoOrigDest " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoOrigDest " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "InscricaoOrigDest " & CRRotinas.fTpDado(10, 20, True)
			nSQL = nSQL & "cnpjEmpOrigemRecurso " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeEmpOrigemRecurso " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "tpRepasseRecebido " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtRepasseRecebido " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "vlrRepasseRecebido " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetRepRecebido " & CRRotinas.fTpDado(7, 0, False)
			' tpInscricaoRepassado takes (3, 5), like the TpInscrProprietario columns, while the
			' other registration types in this table take (3, 0).
			nSQL = nSQL & "tpInscricaoRepassado " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "nrInscricaoRepassado " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "vlrTotalRepasse " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "cnpjAssocDesportiva " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeAssocDesportiva " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "tpRepasseEfetuado " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtRepasseEfetuado " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "vlrRepasseEfetuado " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "vlrRetRepEfetuado " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "Constraint PK_ESO_S1370 "
			nSQL = nSQL & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoEmp,InscricaoAgente,InscricaoOrigDest)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(16)
			GoTo proximo
		End If
L15:

		' A worker table that exists without nrReciboContr, which the layout created below
		' carries, is dropped rather than altered, and every row in it is discarded. This check has
		' to come before the next block, which then finds the table missing and creates it again
		' in the same run.
		If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
			' The column check is nested inside the table check, so fSeJaExisteColuna is only
			' asked about a table that exists. An existing table that already has nrReciboContr is
			' left as it is.
			If CRRotinas.fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "nrReciboContr") = False Then
				' vProc is not set for this statement. The progress label and any error message
				' show whatever step label the previous block left.
				nSQL = "DROP TABLE ESO_CAD_TRABALHADOR"
				' Case 17 resumes at L16, the create check. That check now finds the table gone,
				' and the same run rebuilds it with the full layout.
				nVetor.Push(17)
				GoTo proximo
			End If
		End If
L16:

		' This runs after the drop check so that a table just dropped is recreated straight away.
		' If the drop failed and the user chose to continue, the table still exists and this block
		' is skipped.
		If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR") = False Then
			vProc = "Criando ESO_CAD_TRABALHADOR"
			' ChaveAlteracao is 250 wide here and in _DEP and _ASO, against 100 in the tables up
			' to S1080.
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_CAD_TRABALHADOR ("
			' The worker key starts with the same four generation columns as the tables up to
			' S1080, followed by chvIdentificacao.
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			' cpfTrab, nisTrab, CodPessoa and matricula are outside the key. Two rows in the same
			' generation may share a CPF or matricula as long as chvIdentificacao differs.
			nSQL = nSQL & "cpfTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nisTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, False)
			' chvIdentificacao takes True and is the only key column declared after non-key
			' columns in this table. The DEP and ASO tables repeat it with the same arguments.
			nSQL = nSQL & "chvIdentificacao " & CRRotinas.fTpDado(10, 50, True)
			nSQL = nSQL & "matricula " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "ESTipoCategoria " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "ESTipoVinculo " & CRRotinas.fTpDado(3, 0, False)
			' These three dates are ordinary columns, separate from the DataGeracao key. The same
			' three are repeated with a Contr suffix further down.
			nSQL = nSQL & "DtInicioIntervGeracao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "DtFinalIntervGeracao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "DtGeracao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "IndExportacao " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Exportado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "Evento " & CRRotinas.fTpDado(10, 6, False)
			nSQL = nSQL & "versao " & CRRotinas.fTpDado(10, 11, False)
			nSQL = nSQL & "idEvento " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrRecibo " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "tpAmb " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "procEmi " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indSegmento " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "verProc " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpInscricao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricao " & CRRotinas.fTpDado(10, 20, False)

			' The personal data block runs from nomeTrab to the contact columns. None of these
			' columns is in the key.
			nSQL = nSQL & "nomeTrab " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "sexo " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "racaCor " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "estadoCivil " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "grauInstrucao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtNascto " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codMunicipioNascto " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "ufNascto " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "paisNascto " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "paisNacionalidade " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "nomeMae " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nomePai " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrCtps " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "serieCtps " & CRRotinas.fTpDado(10, 15, False)
			nSQL = nSQL & "ufCtps " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "nrRIC " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "orgaoEmissorRIC " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtExpedicaoRIC " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrRG " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "orgaoEmissorRG " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtExpedicaoRG " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrRNE " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "orgaoEmissorRNE " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtExpedicaoRNE " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrOC " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "orgaoEmissorOC " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtExpedicaoOC " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtValidadeOC " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "nrCNH " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "orgaoEmissorCNH " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtExpedicaoCNH " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtValidadeCNH " & CRRotinas.fTpDado(8, 0, False)
			' Addresses come in two groups: EndBR columns for an address in the country and EndExt
			' columns for one abroad. Each group has its own set of widths.
			nSQL = nSQL & "tpLogradouroEndBR " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "descLogradouroEndBR " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrLogradouroEndBR " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "complementoEndBR " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "bairroEndBR " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "cepEndBR " & CRRotinas.fTpDado(10, 8, False)
			nSQL = nSQL & "codMunicipioEndBR " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "ufEndBR " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "paisResidenciaEndExt " & CRRotinas.fTpDado(10, 5, False)
			nSQL = nSQL & "descLogradouroEndExt " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrLogradouroEndExt " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "complementoEndExt " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "bairroEndExt " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "nomeCidadeEndExt " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "codPostalEndExt " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "residenciaCasaPropria " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "recursoFGTS " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "dtChegadaEstrang " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "dtNaturalizacaoEstrang " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "casadoBrEstrang " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "filhosBrEstrang " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "bancoInfBancarias " & CRRotinas.fTpDado(10, 5, False)
			nSQL = nSQL & "agenciaInfBancarias " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "tpContaBancariaInfBancarias " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrContaBancariaInfBancarias " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "defMotoraInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "defVisualInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "defAuditivaInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "defMentalInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "defIntelectualInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "reabilitacaoInfoDefic " & CRRotinas.fTpDado(10, 1, False)
			' ObservacaoInfoDefic and observacaoEmprAnterior are the two 255-wide columns, the
			' widest text in this table.
			nSQL = nSQL & "ObservacaoInfoDefic " & CRRotinas.fTpDado(10, 255, False)
			nSQL = nSQL & "trabAposentado " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "fonePrincipalContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "foneAlternativoContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "emaiPrincipalContato " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "emaiAlternativoContato " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "indAdmissao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtAdmissao " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "tpAdmissao " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "indPrimeiroEmprego " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "tpRegimeTrab " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "tpRegimePrev " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "tpRegimeJor " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "natAtividade " & CRRotinas.fTpDado(3, 0, False)
			' codCateg takes (10, 3). The category columns of the TSV groups below take the same
			' arguments.
			nSQL = nSQL & "codCateg " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "codCargo " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codFuncao " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codCBO " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "mesDataBase " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrSalFixo " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "unidSalFixo " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "vlrSalVariavel " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "unidSalVariavel " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "descSalVariavel " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "tpContrato " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtTermino " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "motivoContratacaoTemp " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "cpfTrabSubstituidoTemp " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "matricTrabSubstituidoTemp " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpInscricaoLocTrab " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "nrInscricaoLocTrab " & CRRotinas.fTpDado(10, 20, False)
			' codLotacao here takes the same arguments as the codLotacao key column of
			' ESO_S1020_TAB_LOTACAO.
			nSQL = nSQL & "codLotacao " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "descComplementarLocTrab " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "qtdHorasJP " & CRRotinas.fTpDado(3, 0, False)
			' Every codJornada column from here to codJornadaJE takes (10, 30), the same as the
			' codJornada key of ESO_S1050_TAB_HORARIO.
			nSQL = nSQL & "codJornadaSegSextaJP " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaSabJP " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "qtdHorasTF " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codJornadaSegTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaTerTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaQuaTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaQuiTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaSexTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaSabTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaDomTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codJornadaDiaVarTFix " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "turnoTFlx " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codJornadaTFlx " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "tpEscalaJE " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "qtdHorasJE " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "codJornadaJE " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "cnpjSindTrabalhador " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nrProcJudAlvJud " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "optanteFGTS " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtOpcaoFGTS " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "cnpjEmpregadorAnterior " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtInicioVinculoEmprAnterior " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "matriculaEmpregadorAnterior " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "observacaoEmprAnterior " & CRRotinas.fTpDado(10, 255, False)
			nSQL = nSQL & "cnpjCedente " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "matriculaCedente " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "dtAdmissaoCedente " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "infoOnusCedente " & CRRotinas.fTpDado(3, 0, False)

			' The TSV columns form groups, each marked by a suffix: TrabAvulso, CI, SPIC, DS and
			' ES. A column added to one group should carry that group's suffix.
			nSQL = nSQL & "dtInicioTSVTrabAvulso " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codCategTSVTrabAvulso " & CRRotinas.fTpDado(10, 3, False)
			' optanteFgtsTSVTrabAvulso takes (3, 5), while the optanteFgts columns of the CI and
			' DS groups take (3, 0).
			nSQL = nSQL & "optanteFgtsTSVTrabAvulso " & CRRotinas.fTpDado(3, 5, False)
			nSQL = nSQL & "dtOpcaoFgtsTSVTrabAvulso " & CRRotinas.fTpDado(8, 0, False)

			nSQL = nSQL & "codCategTSVCI " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "dtInicioTSVCI " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codCargoTSVCI " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codFuncaoTSVCI " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codCBOTSVCI " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "vlrSalFixoTSVCI " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "unidSalFixoTSVCI " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "descSalVariavelTSVCI " & CRRotinas.fTpDado(10, 100, False)
			nSQL = nSQL & "optanteFgtsTSVCI " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtOpcaoFgtsTSVCI " & CRRotinas.fTpDado(8, 0, False)

			nSQL = nSQL & "dtInicioTSVSPIC " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codCategTSVSPIC " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "codCargoTSVSPIC " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codFuncaoTSVSPIC " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "codCBOTSVSPIC " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "vlrSalFixoTSVSPIC " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "unidSalFixoTSVSPIC " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "descSalVariavelTSVSPIC " & CRRotinas.fTpDado(10, 100, False)

			nSQL = nSQL & "dtInicioTSVDS " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codCategTSVDS " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "codCategOrigemTSVDS " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "cnpjOrigemTSVDS " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "dtAdmissaoOrigemTSVDS " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "matricOrigemTSVDS " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "optanteFgtsTSVDS " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "dtOpcaoFgtsTSVDS " & CRRotinas.fTpDado(8, 0, False)

			nSQL = nSQL & "dtInicioTSVES " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "codCategTSVES " & CRRotinas.fTpDado(10, 3, False)
			nSQL = nSQL & "natEstagioTSVES " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "nivEstagioTSVES " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "areaAtuacaoTSVES " & CRRotinas.fTpDado(10, 50, False)
			nSQL = nSQL & "nrApoliceTSVES " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "vlrBolsaTSVES " & CRRotinas.fTpDado(7, 0, False)
			nSQL = nSQL & "dtPrevistoTerminoTSVES " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "cnpjInstEnsinoTSVES " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeRazaoInstEnsTSVES " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "descLogradouroInstEnsTSVES " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrLogradouroInstEnsTSVES " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "bairroInstEnsTSVES " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "cepInstEnsTSVES " & CRRotinas.fTpDado(10, 8, False)
			nSQL = nSQL & "codMunicipioInstEnsTSVES " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "ufInstEnsTSVES " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "cnpjAgIntTSVES " & CRRotinas.fTpDado(10, 20, False)

			nSQL = nSQL & "nomeRazaoAgIntTSVES " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "descLogradouroAgIntTSVES " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "nrLogradouroAgIntTSVES " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "bairroAgIntTSVES " & CRRotinas.fTpDado(10, 60, False)
			nSQL = nSQL & "cepAgIntTSVES " & CRRotinas.fTpDado(10, 8, False)
			nSQL = nSQL & "codMunicipioAgIntTSVES " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "ufAgIntTSVES " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "cpfCoordenadorTSVES " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nomeCoordenadorTSVES " & CRRotinas.fTpDado(10, 80, False)

			' The Contr group repeats the generation and event columns above with a Contr suffix:
			' the interval dates, DtGeracao, IndExportacao, Exportado, Evento, idEvento,
			' indRetificacao and nrRecibo.
			nSQL = nSQL & "DtInicioIntervGeracaoContr " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "DtFinalIntervGeracaoContr " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "DtGeracaoContr " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "IndExportacaoContr " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "ExportadoContr " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "EventoContr " & CRRotinas.fTpDado(10, 6, False)
			' idEventoContr is the column the step at L19 checks for. Because it is listed here, a
			' table created in this run already has it, and the ALTER runs right after.
			nSQL = nSQL & "idEventoContr " & CRRotinas.fTpDado(10, 30, False)
			nSQL = nSQL & "indRetificacaoContr " & CRRotinas.fTpDado(3, 0, False)
			' nrReciboContr is the column the check at L15 looks for. If it were left out of this
			' list, every later run would find it missing and drop the table again, along with its
			' rows.
			nSQL = nSQL & "nrReciboContr " & CRRotinas.fTpDado(10, 15, False)

			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 250, False)
			' PK_ESO_CATRA is the constraint name for this table. DEP and ASO use PK_ESO_CATRADEP
			' and PK_ESO_CATRAASO, so all three names stay distinct.
			nSQL = nSQL & "Constraint PK_ESO_CATRA "
			' chvIdentificacao is declared in lower case and named ChvIdentificacao here. Both
			' resolve to the same column under the standard rule for unquoted identifiers.
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"

			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(18)
			GoTo proximo
		End If
' L17 is reached after the worker table was created, or by falling through when it already
' existed.
L17:

		' No foreign keys are declared on any of these tables. Dropping ESO_CAD_TRABALHADOR above
		' therefore leaves the rows of _DEP and _ASO in place. Those tables repeat its key columns
		' DataGeracao, HoraGeracao, CodEmpresa, NroFilial and chvIdentificacao.
		If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP") = False Then
			vProc = "Criando ESO_CAD_TRABALHADOR_DEP"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_DEP ("
			' The DEP table starts with the same nine columns as ESO_CAD_TRABALHADOR, DataGeracao
			' through matricula, with the same arguments. Its rows line up with a worker row on
			' DataGeracao, HoraGeracao, CodEmpresa, NroFilial and chvIdentificacao.
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "cpfTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nisTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, False)
			nSQL = nSQL & "chvIdentificacao " & CRRotinas.fTpDado(10, 50, True)
			nSQL = nSQL & "matricula " & CRRotinas.fTpDado(10, 30, False)
			' NroDependente extends the worker key, so each dependent of a worker gets its own row
			' per generation.
			nSQL = nSQL & "NroDependente " & CRRotinas.fTpDado(3, 0, True)
			' The dependent's own data follows NroDependente. dtNascto here belongs to the
			' dependent, although it has the same name as the worker's birth date column.
			nSQL = nSQL & "nomeDep " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "tpDep " & CRRotinas.fTpDado(10, 2, False)
			nSQL = nSQL & "dtNascto " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "cpfDep " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "depIRRF " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "depSF " & CRRotinas.fTpDado(10, 1, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 250, False)
			nSQL = nSQL & "Constraint PK_ESO_CATRADEP "
			' The key is the worker key plus NroDependente, so a worker can have one row per
			' dependent number in each generation.
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, NroDependente)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			nVetor.Push(19)
			GoTo proximo
		End If
' L18 is reached after the DEP CREATE through Case 19, or by falling through when the DEP table
' already exists.
L18:

		' Like every table in this pack except ESO_CAD_TRABALHADOR, this one is only checked for
		' existence. An existing ESO_CAD_TRABALHADOR_ASO keeps whatever columns it already has.
		If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ASO") = False Then
			vProc = "Criando ESO_CAD_TRABALHADOR_ASO"
			nSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_ASO ("
			nSQL = nSQL & "DataGeracao " & CRRotinas.fTpDado(8, 0, True)
			nSQL = nSQL & "HoraGeracao " & CRRotinas.fTpDado(10, 8, True)
			nSQL = nSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True)
			nSQL = nSQL & "NroFilial " & CRRotinas.fTpDado(3, 0, True)
			nSQL = nSQL & "cpfTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nisTrab " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, False)
			nSQL = nSQL & "chvIdentificacao " & CRRotinas.fTpDado(10, 50, True)
			nSQL = nSQL & "matricula " & CRRotinas.fTpDado(10, 30, False)
			' chvIdentificacaoASO extends the worker key, so a worker can hold several rows per
			' generation, one for each value of that column.
			nSQL = nSQL & "chvIdentificacaoASO " & CRRotinas.fTpDado(10, 30, True)
			nSQL = nSQL & "dtAso " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "tpAso " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "resultadoAso " & CRRotinas.fTpDado(3, 0, False)
			' CodMedico takes the same arguments as CodPessoa. The doctor's name, phone and CRM
			' are stored directly in each row.
			nSQL = nSQL & "CodMedico " & CRRotinas.fTpDado(4, 0, False)
			nSQL = nSQL & "nomeMedico " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "foneContato " & CRRotinas.fTpDado(10, 20, False)
			nSQL = nSQL & "nrCRM " & CRRotinas.fTpDado(10, 10, False)
			' ufCRM takes True but is not in the Primary Key clause. Only that clause decides the
			' key.
			nSQL = nSQL & "ufCRM " & CRRotinas.fTpDado(10, 2, True)
			nSQL = nSQL & "codExame " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "dtExame " & CRRotinas.fTpDado(8, 0, False)
			nSQL = nSQL & "descExame " & CRRotinas.fTpDado(10, 80, False)
			nSQL = nSQL & "CodGrupoRisco " & CRRotinas.fTpDado(3, 0, False)
			nSQL = nSQL & "CodRisco " & CRRotinas.fTpDado(3, 0, False)
			' DenominacaoRisco also takes True without being in the key list. Like ufCRM, it stays
			' outside the key.
			nSQL = nSQL & "DenominacaoRisco " & CRRotinas.fTpDado(10, 80, True)
			nSQL = nSQL & "CodAgente " & CRRotinas.fTpDado(10, 10, False)
			nSQL = nSQL & "ChaveAlteracao " & CRRotinas.fTpDado(10, 250, False)
			nSQL = nSQL & "Constraint PK_ESO_CATRAASO "
			nSQL = nSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, chvIdentificacaoASO)"
			If CRRotinas.mClasseBD = 1 Then
				nSQL = nSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				nSQL = nSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				nSQL = nSQL & ")"
			End If
			' This is the last push from a CREATE block. Case 20 resumes at L19, the ALTER step.
			nVetor.Push(20)
			GoTo proximo
		End If
' L19 is reached after the ASO CREATE, or by falling through when the ASO table already existed.
L19:

		' This runs only when idEventoContr already exists. That includes a table created earlier
		' in this run, since the CREATE above lists that column. The words around the column name
		' come from vAlt, vAP and vFP, which InicializaVariaveis filled at
		' the start, so the exact statement depends on that routine.
		If CRRotinas.fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "idEventoContr") Then
			' This label replaces the one left by the ASO block, or by an earlier block if ASO was
			' skipped. An ALTER failure is then reported under this step.
			vProc = "Alterando ESO_CAD_TRABALHADOR"
			' This line inserts no space after the table name. Any separator before the clause
			' words has to come from vAlt itself.
			nSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & vAlt & vAP
			' This is the only call that passes a fourth argument to fTpDado; every CREATE line
			' uses the three-argument form.
			nSQL = nSQL & "idEventoContr " & CRRotinas.fTpDado(10, 30, False, 2)
			' vFP follows the column text directly. With vAlt and vAP it completes the statement,
			' so the statement is only as complete as the three strings InicializaVariaveis
			' supplied.
			nSQL = nSQL & vFP
			' No GoTo follows: proximo is the next label, so control falls into executaSQL. Code
			' placed between End If and proximo would run on this path only, because the Else
			' branch jumps straight to compacto.
			nVetor.Push(21)
		Else
			' With no column to alter, the pack ends without executing another statement.
			GoTo compacto
		End If
' Every CREATE block and the DROP block jump here, and the ALTER block falls through to here. The
' only job of this label is to pass control on to executaSQL.
proximo:
		' executaSQL sits after Sair and TrataErro, past the Exit Function. This jump is the only
		' way into it.
		GoTo executaSQL

' compacto is reached from two places: the Else at L19 when there is no idEventoContr column, and
' Case 21 after the ALTER has been executed.
compacto:
		' Progress reaches 100 only on this path, after the last statement has been run or
		' skipped.
		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		' An empty string tells the caller the pack reached its end.
		fSvcPack593B = ""

' Sair is the only exit point that closes the progress display. Both the normal path and the
' user's No answer pass through CR_Termina before leaving.
Sair:
		' Reached both by falling through from compacto and by Resume Sair from TrataErro, so the
		' progress display is closed either way.
		CRRotinas.oProg.CR_Termina()
		' Without this line, control would run on into TrataErro with no active error and then
		' into executaSQL.
		Exit Function

' Any runtime error from the On Error line onward comes here, including the one raised on an empty
' stack. If a failure happens while nSQL is being built, Resume Next moves on to the next line of
' that block, so the text of that line is missing from the statement that is then executed.
TrataErro:
		' mensagem de erro
		vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProc & vbNewLine & nSQL
		' The message shows the error number and description, the step label and the full
		' statement. Answering No abandons every statement not yet run.
		If VB6Methods.MsgBox6(vMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resume Next restarts at the statement after the one that failed. When Execute fails,
			' the code after it still pops the pending number, so the upgrade carries on and only
			' the failed statement is lost. A table that was not created stays missing, and the
			' next run tries it again because every block checks for its table first.
			Resume Next
		End If
		' Only the No answer returns text. Every run that reaches compacto returns an empty
		' string, even after errors the user chose to skip, so callers cannot tell a skipped
		' statement from success.
		fSvcPack593B = vMsgErro
		' Resume Sair clears the error and still runs CR_Termina, so the progress display is also
		' closed when the user aborts.
		Resume Sair

' The order here is: AtualizaPostgres, Execute, the null-string setting for a new table, the
' counter and progress update, then the Pop that picks the return label. Resume Next after a
' failed Execute picks up with the mClasseBD check.
executaSQL:
		'PARTE COMUM A TODOS OS PACKS

		CRRotinas.AtualizaPostgres(nSQL)

		' No transaction is opened here. Tables created before a failure stay in place, and the
		' existence checks skip them on the next run.
		CRRotinas.mHdlADO.Execute(nSQL)

		' This applies only when mClasseBD = 0, and the InStr test limits it to CREATE statements,
		' so the DROP and ALTER statements never reach sSetPermiteStrNula.
		If CRRotinas.mClasseBD = 0 Then
			' The search text has to be built exactly as the CREATE lines build it, including
			' mTableComplemento. Otherwise InStr returns 0 and sSetPermiteStrNula is never called
			' for the new table.
			nPos1 = InStr(nSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			' If treats any nonzero position as True. Every CREATE statement here begins with the
			' prefix, so nPos1 is 1 for a CREATE and 0 for the DROP and the ALTER.
			If nPos1 Then
				' nPos2 is the first "(" in the whole statement. For the CREATE statements built
				' here, the table name sits between the end of the prefix and this parenthesis.
				nPos2 = InStr(nSQL, "(")
				' With a prefix P characters long and nPos1 = 1, "ESO_S1030_TAB_CARGO" is preceded
				' by one space and followed by " (". The "(" is therefore at 1 + P + 21. Mid
				' starts at 1 + P and takes (1 + P + 21) - 1 - P = 21 characters, and Trim leaves
				' ESO_S1030_TAB_CARGO.
				nTabela = Trim(Mid(nSQL, nPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), nPos2 - nPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				' This runs only after Execute has returned without error, so it always refers to
				' a table created in this pass through executaSQL.
				CRRotinas.sSetPermiteStrNula(nTabela)
			End If
		End If
		' Counts every statement executed, including failed ones the user skipped with Yes. There
		' are at most 21 per run, one per resume number, so Short cannot overflow.
		nContador = nContador + 1
		' nPos1 only receives the return value here. Nothing reads it before the next CREATE check
		' overwrites it.
		nPos1 = CRRotinas.oProg.CR_SetProgresso(vProc, nContador * nPercentual)
		' Lets the form repaint the progress and process pending input between statements. Event
		' handlers can run at this point while the upgrade is only partly done.
		VB6Methods.DoEvents6()

		' VB.NET has no GoSub, so the stack holds the return point instead. Error 3 is the "Return
		' without GoSub" number. Raising it sends an empty stack to TrataErro instead of letting
		' Pop throw on an empty Stack.
		If nVetor.Count = 0 Then Err.Raise(3)
		' Each number pushed before a GoTo proximo picks the label right after the block that
		' pushed it: n resumes at L(n-1), and 21 ends at compacto. The pushed numbers, the labels
		' and these cases have to change together when a block is added or removed. A number with
		' no case falls out of the Select and the function ends with no return value set, never
		' reaching compacto, Sair or CR_Termina.
		Select Case nVetor.Pop()
			' Cases 1 to 16 and 18 to 20 follow CREATE blocks, 17 follows the DROP, and 21 follows
			' the ALTER. Each case target is the label placed right after the block that pushed
			' that number.
			Case 1 : GoTo L0
			Case 2 : GoTo L1
			Case 3 : GoTo L2
			Case 4 : GoTo L3
			Case 5 : GoTo L4
			Case 6 : GoTo L5
			Case 7 : GoTo L6
			Case 8 : GoTo L7
			Case 9 : GoTo L8
			Case 10 : GoTo L9
			Case 11 : GoTo L10
			Case 12 : GoTo L11
			Case 13 : GoTo L12
			Case 14 : GoTo L13
			Case 15 : GoTo L14
			Case 16 : GoTo L15
			' After the DROP, control goes to L16, so the recreate check runs straight away rather
			' than on the next run.
			Case 17 : GoTo L16
			Case 18 : GoTo L17
			Case 19 : GoTo L18
			Case 20 : GoTo L19
			' Only the ALTER pushes 21. This case is therefore the only route from executaSQL to
			' compacto.
			Case 21 : GoTo compacto
		End Select

	End Function

End Module
