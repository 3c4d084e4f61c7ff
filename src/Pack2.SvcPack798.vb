' Upgrades the database schema for service pack 798, then records the pack in
' SIS_CONTROLE_SERVICO. fSvcPack798 checks each table or column the pack needs and, for whatever
' is missing or outdated, builds a CREATE, ALTER, DROP or CREATE INDEX statement. Every statement
' goes through one shared block, ExecutarSQL, reached by GoTo after the step pushes its own number
' on mPilhaRetorno. ExecutarSQL runs the statement, advances the progress bar and pops that number
' to jump to the label just below the step, so the steps run strictly from top to bottom. A step
' whose check finds nothing to do falls through to that label and is not counted. Errors go to
' TrataErro, where the user either skips the failing statement and continues or stops with the
' error text as the result.
Imports ADODB
Imports CRLib80
Imports VBLibrary

Partial Module Pack2
	' fTpDado type codes.
	Private Const ServerString As Short = 10
	Private Const ServerDate As Short = 8
	''' <summary>
	''' ServerDecimal is passed only for tnrCargaHorariaDec, durTreiCap and intensidConcentracao,
	''' each time with size 0.
	''' </summary>
	Private Const ServerDecimal As Short = 7
	Private Const ServerInt16 As Short = 3
	''' <summary>
	''' ServerInt32 is passed only for CodPessoa columns, always with size 0. Every other
	''' whole-number column uses ServerInt16.
	''' </summary>
	Private Const ServerInt32 As Short = 4

	''' <summary>
	''' Runs the upgrade once from top to bottom and returns one of three strings. It is empty when
	''' the final control-table insert was reached. It is "Tablespaces não informadas!" when the
	''' tablespace dialog leaves gfTSStatus False. Otherwise it is the message built in TrataErro,
	''' when the user chose to stop after an error. A run in which the user answered Yes to every
	''' error prompt still ends with the empty result.
	''' </summary>
	Function fSvcPack798() As String
		' Acts as a return address for the shared ExecutarSQL block. Each step pushes one number
		' just before GoTo ExecutarSQL, and ExecutarSQL pops it right after running the statement,
		' so between steps the stack is empty. The Select at the end maps the number to the label
		' that follows the step. Example: the PROCDIAG step pushes 1, and Case 1 sends control to
		' ID_INDEX_0, directly under that step.
		Dim mPilhaRetorno As New Stack(Of Integer)
		' The handler covers the whole function. Failures in the existence checks, in ExecutarSQL,
		' in the TREINAM_NR load loop and in the final control-table writes all land in TrataErro.
		On Error GoTo TrataErro

		' variáveis para tratamento do progresso ----------------------------
		Dim mProximaEtapa As Short
		' mTextoEtapa names the current step. It is used as the progress caption and as the
		' "Processo:" line of an error message. The DROP steps and the two control-table
		' statements never set it, so while one of them runs, both places show the caption of the
		' last step that did.
		Dim mTextoEtapa As String = ""
		Dim mMensagemErro As String = ""

		' mSQL holds the current step's statement until ExecutarSQL runs it. TrataErro puts it
		' into the error message, so the prompt shows the exact text that failed. The TREINAM_NR
		' load reuses it for its SELECT and for each UPDATE.
		Dim mSQL As String = ""

		' Used only in the Access branch of ExecutarSQL, to cut the new table's name out of a
		' CREATE TABLE statement.
		Dim mPos1, mPos2 As Short
		Dim mNomeTabela As String = ""

		' These four pieces are passed to InicializaVariaveis before any statement is built, and
		' are only read afterwards. Every ALTER below is "ALTER TABLE name", then mInc (or mAlt
		' when an existing column is restated) and mAP, then the column definitions, then mFP.
		Dim mAlt As String = ""
		Dim mInc As String = ""
		Dim mAP As String = ""
		Dim mFP As String = ""

		' Inicializar variaveis de tela utilizadas no processamento
		oProg.CR_iAtivaGlobal = False
		oProg.CR_iPermiteInterromper = False
		oProg.CR_iTituloJanela = "Atualização 798"
		oProg.CR_iTituloProcesso = "Atualizando tabelas..."

		'Inicializar a barra de progresso
		Dim mProgressoMax As Double
		' mProgressoPos counts statements that actually went through ExecutarSQL, not step
		' numbers, so skipped steps leave the bar short of 100. Example: if only the two
		' SIS_CONTROLE_SERVICO statements run, the bar goes to CShort(1 × 1.4706) = 1. It then
		' goes to CShort(2 × 1.4706) = CShort(2.94) = 3, and the run ends there.
		Dim mProgressoPos As Short
		' The first call passes one share (mProgressoMax * 1). After that, each executed statement
		' passes mProgressoMax (100 / 68) times its running count. The 68 numbered steps run at most
		' once each, so the value peaks at 100.
		mProgressoMax = 100 / 68
		mProgressoPos = 0

		' CShort rounds 1.47 to 1, so the bar opens at 1 under the caption "Verificação" before
		' any check runs.
		oProg.CR_SetProgresso("Verificação", CShort(mProgressoMax * 1))

		' DoEvents6 lets the window process pending messages, so the first progress value is
		' painted before the table and column checks begin.
		VB6Methods.DoEvents6()

		' Executar solicitação de espaço em disco (tablespaces) ------------------

		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			mTextoEtapa = "Solicitação Tablespaces"
			' Show with style 1 waits until the dialog closes, so gfTSStatus is read only after
			' the user is done with it.
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				' This exit happens before any statement is built or run, so the database is
				' untouched and no control row is written. CR_Termina closes the progress window
				' before leaving.
				fSvcPack798 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		'----------------------------------------------
		' Declarando variaveis utilizadas nos campos
		' Acrescentados para Saúde Ocupacional 2018
		'----------------------------------------------
		Call InicializaVariaveis(mAlt, _
		mInc, _
		mAP, _
		mFP _
		)

		' Criar nova tabela PROCDIAG
		If Not fSeJaExisteTabela("PROCDIAG") Then
			' Each create step has the same shape. The existence check decides; then the caption
			' and statement are set, the step number is pushed, and control jumps to ExecutarSQL.
			' ExecutarSQL comes back to the label right under the step. When the table already
			' exists, the body is skipped and control falls through to that same label, with
			' nothing counted on the progress bar.
			mTextoEtapa = "Criando PROCDIAG"
			mSQL = "CREATE " & mTableComplemento & " TABLE PROCDIAG ("
			' In this statement True is passed for cadCodDetAssunto, the only column named in the
			' primary key. The other CREATE statements below likewise pass True exactly for their
			' key columns. Nothing is placed between fTpDado's text and the next column name, so
			' the separator between definitions has to come from fTpDado.
			mSQL = mSQL & "cadCodDetAssunto " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "cadDenominacao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "cadReserva " & fTpDado(ServerString, 20, False, 0)
			' The constraint clause follows the last column definition directly, relying on the
			' same separator. The column list is closed only by the parenthesis appended below.
			mSQL = mSQL & "Constraint PK_PROCDIAG "
			mSQL = mSQL & "Primary Key(cadCodDetAssunto)"
			' For class 1, the USING INDEX TABLESPACE clause belongs to the primary key
			' constraint, so it must come before the parenthesis that closes the column list. The
			' table's own TABLESPACE clause comes after that parenthesis. Other classes just close
			' the list.
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 1 leads back to ID_INDEX_0 through Case 1 of the Select at the end of
			' ExecutarSQL.
			mPilhaRetorno.Push(1)
			GoTo ExecutarSQL
		End If
ID_INDEX_0:

		' Criar nova tabela ATPEINES
		If Not fSeJaExisteTabela("ATPEINES") Then
			' ATPEINES, TRCAEXSI and PRPLADOC are built exactly like PROCDIAG: same three columns,
			' same one-column key, same tablespace handling. Only the table name, the constraint
			' name and the pushed number differ.
			mTextoEtapa = "Criando ATPEINES"
			mSQL = "CREATE " & mTableComplemento & " TABLE ATPEINES ("
			mSQL = mSQL & "cadCodDetAssunto " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "cadDenominacao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "cadReserva " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "Constraint PK_ATPEINES "
			mSQL = mSQL & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(2)
			GoTo ExecutarSQL
		End If
ID_INDEX_1:

		' Criar nova tabela TRCAEXSI
		If Not fSeJaExisteTabela("TRCAEXSI") Then
			mTextoEtapa = "Criando TRCAEXSI"
			mSQL = "CREATE " & mTableComplemento & " TABLE TRCAEXSI ("
			mSQL = mSQL & "cadCodDetAssunto " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "cadDenominacao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "cadReserva " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "Constraint PK_ATRCAEXSI "
			mSQL = mSQL & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(3)
			GoTo ExecutarSQL
		End If
ID_INDEX_2:

		' Criar nova tabela PRPLADOC
		If Not fSeJaExisteTabela("PRPLADOC") Then
			mTextoEtapa = "Criando PRPLADOC"
			mSQL = "CREATE " & mTableComplemento & " TABLE PRPLADOC ("
			mSQL = mSQL & "cadCodDetAssunto " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "cadDenominacao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "cadReserva " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "Constraint PK_PRPLADOC "
			mSQL = mSQL & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(4)
			GoTo ExecutarSQL
		End If
ID_INDEX_3:

		' Criar nova tabela GPS_PROGPLNDOC
		If Not fSeJaExisteTabela("GPS_PROGPLNDOC") Then
			mTextoEtapa = "Criando GPS_PROGPLNDOC"
			mSQL = "CREATE " & mTableComplemento & " TABLE GPS_PROGPLNDOC ("
			mSQL = mSQL & "gppCodEmpresa " & fTpDado(ServerString, 3, True, 0)
			' Numeric types pass 0 as the size here and everywhere else. The exceptions are
			' utilizacaoEPI, utilizacaoEPC and tpEpiEpc further down, which pass 5 with
			' ServerInt16.
			mSQL = mSQL & "gppCodGPS " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "gppCodPrPlDoc " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "gppHabilitado " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "gppdtIniProg " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "Constraint PK_GPPRPLDC "
			' The key is the three columns passed True above, so each row is unique per
			' combination of gppCodEmpresa, gppCodGPS and gppCodPrPlDoc.
			mSQL = mSQL & "Primary Key(gppCodEmpresa, gppCodGPS, gppCodPrPlDoc)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(5)
			GoTo ExecutarSQL
		End If
ID_INDEX_4:

		' Criar nova tabela ESO_S1005_TAB_ESTAB_PRGSST
		If Not fSeJaExisteTabela("ESO_S1005_TAB_ESTAB_PRGSST") Then
			mTextoEtapa = "Criando ESO_S1005_TAB_ESTAB_PRGSST"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1005_TAB_ESTAB_PRGSST ("
			' The key begins with the generation date and time, so the same company, branch,
			' establishment and program can appear once for each generation. The eight columns
			' passed True are the eight listed in the key.
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "IdentEstabelecimento " & fTpDado(ServerString, 15, True, 0)
			mSQL = mSQL & "idChvEstabelecimento " & fTpDado(ServerString, 20, True, 0)
			mSQL = mSQL & "Operacao " & fTpDado(ServerString, 1, True, 0)
			mSQL = mSQL & "progSST " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "dtIniProg " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_S1005SST "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentEstabelecimento, idChvEstabelecimento, Operacao, progSST)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(6)
			GoTo ExecutarSQL
		End If
ID_INDEX_5:

		'-----------------------------------------------------------------------
		' Adicionar nova coluna na tabela SAU_LOT_CARGO_RISCO
		' para limitar o Tamanho da Variável slrGerDescrAmbiente e Inclusão de Novas Colunas
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescrAmbiente5") Then
			' An ALTER step is guarded by one marker column only, here slrGerDescrAmbiente5, the
			' first column the statement adds. When the marker is present the whole statement is
			' skipped. So this step adds the twenty columns together in one statement, or not at
			' all.
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO"
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP
			' In every ALTER that adds more than one column, the fourth fTpDado argument is 3 for
			' each column but the last, and 4 for the last, as in slrGerDescrAmbiente24 below. A
			' column appended to such a list must take 4, and the previous last column must change
			' to 3.
			mSQL = mSQL & "slrGerDescrAmbiente5 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente6 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente7 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente8 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente9 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente10 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente11 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente12 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente13 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente14 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente15 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente16 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente17 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente18 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente19 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente20 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente21 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente22 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente23 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "slrGerDescrAmbiente24 " & fTpDado(ServerString, 250, False, 4)
			' Every ALTER ends with mFP, after the last column.
			mSQL = mSQL & mFP
			' Step 7 returns to ID_INDEX_6 just below, which leads into the ESO_S1065_TAB_EQP_PROT
			' checks.
			mPilhaRetorno.Push(7)
			GoTo ExecutarSQL
		End If
ID_INDEX_6:

		'-----------------------------------------------------------------------
		' Inclusão da TABELA ESO_S1065_TAB_EQP_PROT
		'-----------------------------------------------------------------------
		If fSeJaExisteTabela("ESO_S1065_TAB_EQP_PROT") Then
			' A table that exists without NmEquip is dropped. The create step right after it then
			' finds no table and builds it again with the full current column list, and rows held
			' in the dropped table are gone. A table that already has NmEquip is kept as it is.
			If Not fSeJaExisteColuna("ESO_S1065_TAB_EQP_PROT", "NmEquip") Then
				mSQL = "DROP TABLE ESO_S1065_TAB_EQP_PROT"
				' Step 8 returns to ID_INDEX_7, so the create check below runs straight after the
				' drop.
				mPilhaRetorno.Push(8)
				GoTo ExecutarSQL
			End If
		End If
ID_INDEX_7:

		' This check runs whether or not the drop executed. Unlike the plain create steps, its
		' Else jumps past the index step below, so that step is reached only through the return of
		' step 9.
		If Not fSeJaExisteTabela("ESO_S1065_TAB_EQP_PROT") Then
			mTextoEtapa = "Criando ESO_S1065_TAB_EQP_PROT"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1065_TAB_EQP_PROT ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "codEP " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "Operacao " & fTpDado(ServerString, 1, True, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "versao " & fTpDado(ServerString, 11, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "indSegmento " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "dtIniValidade " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "dtFimValidade " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "NmEquip " & fTpDado(ServerString, 100, False, 0)
			mSQL = mSQL & "tpEP " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "descEP1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descEP2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descEP3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descEP4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "caEPI " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "dtIniNovaValidadeAlt " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "dtFimNovaValidadeAlt " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 100, False, 0)
			mSQL = mSQL & "nroRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_S1065 "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodEP, Operacao)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 9 returns through Case 9 to ID_INDEX_8, which is the index step itself. So
			' IDX_S1065 is created immediately after this table is created here, and at no other
			' time.
			mPilhaRetorno.Push(9)
			GoTo ExecutarSQL
		Else
			' When the table already existed, whether kept because it had NmEquip or because the
			' drop did not take effect, no index statement is issued for it.
			GoTo ID_INDEX_9
		End If

		' Tabela ESO_S1065_TAB_EQP_PROT
ID_INDEX_8:
		mTextoEtapa = "Criando Indice ID de ESO_S1065_TAB_EQP_PROT"
		' The index covers IdEvento. For class 1 it is placed in the index tablespace; other
		' classes use the plain statement. Step 10 then returns to ID_INDEX_9.
		mSQL = "CREATE INDEX IDX_S1065 ON ESO_S1065_TAB_EQP_PROT(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(10)
		GoTo ExecutarSQL
ID_INDEX_9:

		'-----------------------------------------------------------------------
		' Adicionar nova coluna na tabela ESO_SAU_LOT_CARGO_RISCO
		' para limitar o Tamanho da Variável emrDescrAmbiente5
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrDescrAmbiente5") Then
			mTextoEtapa = "Alterando ESO_SAU_LOT_CARGO_RISCO"
			' Twenty description columns go in one statement, guarded by a single marker, with the
			' last one passing 4. Step 11 returns to ID_INDEX_10.
			mSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "emrDescrAmbiente4 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente5 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente6 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente7 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente8 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente9 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente10 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente11 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente12 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente13 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente14 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente15 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente16 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente17 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente18 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente19 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente20 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente21 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente22 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "emrDescrAmbiente23 " & fTpDado(ServerString, 250, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(11)
			GoTo ExecutarSQL
		End If
ID_INDEX_10:

		'-----------------------------------------------------------------------
		' Inclusão da TABELA ESO_S1060_TAB_AMB_TRABALHO
		'-----------------------------------------------------------------------
		If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
			' Same drop-and-recreate rule as for ESO_S1065_TAB_EQP_PROT, with DescrAmbiente4 as
			' the marker. A table without it is dropped at step 12 and rebuilt by the create step
			' below.
			If Not fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "DescrAmbiente4") Then
				mSQL = "DROP TABLE ESO_S1060_TAB_AMB_TRABALHO"
				mPilhaRetorno.Push(12)
				GoTo ExecutarSQL
			End If
		End If
ID_INDEX_11:

		If Not fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
			mTextoEtapa = "Criando ESO_S1060_TAB_AMB_TRABALHO"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1060_TAB_AMB_TRABALHO ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "IdentAmbiente " & fTpDado(ServerString, 20, True, 0)
			mSQL = mSQL & "Operacao " & fTpDado(ServerString, 1, True, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "versao " & fTpDado(ServerString, 11, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "dtIniValidade " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "dtFimValidade " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "tpInscAmbiente " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscAmbiente " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "DescrAmbiente0 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente5 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente6 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente7 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente8 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente9 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente10 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente11 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente12 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente13 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente14 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente15 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente16 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente17 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente18 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente19 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente20 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente21 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente22 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "DescrAmbiente23 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "localAmbiente " & fTpDado(ServerInt16, 0, False, 0)
			' codFatorRisco is the only key column declared after the descriptive columns. It is
			' passed True and closes the eight-column key below.
			mSQL = mSQL & "codFatorRisco " & fTpDado(ServerString, 20, True, 0)
			mSQL = mSQL & "CodGrupoRisco " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "CodRisco " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "DenominacaoRisco " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "nroRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "dtIniNovaValidadeAlt " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "dtFimNovaValidadeAlt " & fTpDado(ServerString, 7, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 200, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_S1060 "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodAmbiente, IdentAmbiente,Operacao,codFatorRisco)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 13 returns to ID_INDEX_12, the index step for IDX_S1060. When the table already
			' existed, the Else goes to ID_INDEX_13 and no index statement is issued.
			mPilhaRetorno.Push(13)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_13
		End If

		' Tabela ESO_S1060_TAB_AMB_TRABALHO
ID_INDEX_12:
		mTextoEtapa = "Criando Indice ID de ESO_S1060_TAB_AMB_TRABALHO"
		mSQL = "CREATE INDEX IDX_S1060 ON ESO_S1060_TAB_AMB_TRABALHO(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(14)
		GoTo ExecutarSQL
ID_INDEX_13:

		'------------------------------------------------------------------------------------------------
		' Adicionar no Final do HIST_ACIDTRAB_DOENCA_OCUP
		'------------------------------------------------------------------------------------------------
		If Not fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacTpESInscLocal") Then
			mTextoEtapa = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
			' Adds three columns under the marker hacTpESInscLocal. Step 15 returns to
			' ID_INDEX_14, which leads into the restatement of hacEspLocAcid.
			mSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & mInc & mAP
			mSQL = mSQL & "hacTpESInscLocal " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "hacNrESInscLocal " & fTpDado(ServerString, 20, False, 3)
			mSQL = mSQL & "hacCodESAmbLocal " & fTpDado(ServerString, 50, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(15)
			GoTo ExecutarSQL
		End If
ID_INDEX_14:

		' Unlike the add steps, this one runs whenever hacEspLocAcid already exists, so it repeats
		' on every run of the pack. It uses mAlt instead of mInc to
		' restate the existing column as 255 characters.
		If fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacEspLocAcid") Then
			mTextoEtapa = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
			mSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & mAlt & mAP
			' This one-column statement passes 2 as the fourth fTpDado argument, as does the
			' smdNIS add further down. The other one-column adds pass 4.
			mSQL = mSQL & "hacEspLocAcid " & fTpDado(ServerString, 255, False, 2)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(16)
			GoTo ExecutarSQL
		End If
ID_INDEX_15:

		'------------------------------------------------------------------------------------------------
		' Adicionar nova coluna Em RGL_HIST_EXM_CAGED
		'------------------------------------------------------------------------------------------------
		If Not fSeJaExisteColuna("RGL_HIST_EXM_CAGED", "rheCodSeqlExame") Then
			mTextoEtapa = "Alterando RGL_HIST_EXM_CAGED"
			' rheCodSeqlExame and rheNmMedico are added together, guarded by the first of them.
			' Step 17 returns to ID_INDEX_16.
			mSQL = "ALTER TABLE RGL_HIST_EXM_CAGED" & mInc & mAP
			mSQL = mSQL & "rheCodSeqlExame " & fTpDado(ServerString, 20, False, 3)
			mSQL = mSQL & "rheNmMedico " & fTpDado(ServerString, 70, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(17)
			GoTo ExecutarSQL
		End If
ID_INDEX_16:

		'-----------------------------------------------------------------------
		' Inclusão da TABELA ESO_ACID_TRABALHO
		'-----------------------------------------------------------------------
		If fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
			' A table lacking codAmbLocal is dropped at step 18. The next step recreates it with
			' the full layout, which includes codAmbLocal.
			If Not fSeJaExisteColuna("ESO_ACID_TRABALHO", "codAmbLocal") Then
				mSQL = "DROP TABLE ESO_ACID_TRABALHO"
				mPilhaRetorno.Push(18)
				GoTo ExecutarSQL
			End If
		End If
ID_INDEX_17:

		If Not fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
			mTextoEtapa = "Criando ESO_ACID_TRABALHO"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRABALHO ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			' CodPessoa is the only ServerInt32 column here and is not part of the key, which uses
			' chvIdentificacao instead.
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "DtOcorrencia " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "ESTipoCategoria " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "ESTipoVinculo " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "indRetificacao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeTrab " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "codCateg " & fTpDado(ServerString, 3, False, 0)
			mSQL = mSQL & "dtNascto " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "codCargo " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "dtAcidente " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "horaAcidente " & fTpDado(ServerString, 4, False, 0)
			mSQL = mSQL & "horasTrabAntesAcidente " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "tpAcidente " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "tpCat " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "indCatParcial " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "indCatObito " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "dtObito " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "indComunicPolicia " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "codSitGeradora " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "iniciatCAT " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "observacaoCAT " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacaoCAT1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacaoCAT2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacaoCAT3 " & fTpDado(ServerString, 249, False, 0)
			mSQL = mSQL & "tpLocal " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "descLocal " & fTpDado(ServerString, 255, False, 0)
			mSQL = mSQL & "descLogradouro " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "nrLogradouroLocal " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "codMunicipio " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "uf " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "tpInscLocal " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscLocal " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "codAmbLocal " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "paisLocalAcid " & fTpDado(ServerString, 3, False, 0)
			mSQL = mSQL & "codPostalLocalAcid " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "codCNES " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "dtAtendimento " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "hrAtendimento " & fTpDado(ServerString, 4, False, 0)
			mSQL = mSQL & "indInternacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "durTratamento " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "indAfastamento " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "dscLesao " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "descLesao1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descLesao2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descLesao3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "descLesao4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "diagProvavel1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "diagProvavel2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "diagProvavel3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "diagProvavel4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "codCID " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "observacao1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "nomeMedico " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "ideOC " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrCRM " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "ufCRM " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "dtCatOrigem " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "nrCatOrigem " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "nrReciboRetorno " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_ACTRA "
			' The six key columns are the six passed True above: the four generation and company
			' columns plus chvIdentificacao and DtOcorrencia.
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 19 goes to ID_INDEX_18 to create IDX_S2210. An existing table takes the Else
			' below and skips that index.
			mPilhaRetorno.Push(19)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_19
		End If

		' Tabela ESO_ACID_TRABALHO
ID_INDEX_18:
		mTextoEtapa = "Criando Indice ID de ESO_ACID_TRABALHO"
		mSQL = "CREATE INDEX IDX_S2210 ON ESO_ACID_TRABALHO(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(20)
		GoTo ExecutarSQL
ID_INDEX_19:

		'------------------------------------------------------------------------------------------------
		' Adicionar no Final do EXAME_MEDICO_PESSOA
		'------------------------------------------------------------------------------------------------
		If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expObsProcMedTerap1") Then
			mTextoEtapa = "Alterando EXAME_MEDICO_PESSOA"
			' Three observation columns are added together under the marker expObsProcMedTerap1.
			' Step 21 returns to ID_INDEX_20.
			mSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & mInc & mAP
			mSQL = mSQL & "expObsProcMedTerap1 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "expObsProcMedTerap2 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "expObsProcMedTerap3 " & fTpDado(ServerString, 250, False, 4)
			mSQL = mSQL & mFP
			mSQL = mSQL
			mPilhaRetorno.Push(21)
			GoTo ExecutarSQL
		End If
ID_INDEX_20:

		'------------------------------------------------------------------------------------------------
		' Adicionar no Final do SAU_MEDICO
		'------------------------------------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_MEDICO", "smdNIS") Then
			mTextoEtapa = "Alterando SAU_MEDICO"
			' smdNIS is added alone as a 255-character column. Step 22 returns to ID_INDEX_21.
			mSQL = "ALTER TABLE SAU_MEDICO" & mInc & mAP
			mSQL = mSQL & "smdNIS " & fTpDado(ServerString, 255, False, 2)
			mSQL = mSQL & mFP
			mSQL = mSQL
			mPilhaRetorno.Push(22)
			GoTo ExecutarSQL
		End If
ID_INDEX_21:

		'-----------------------------------------------------------------------
		' Inclusão da TABELA ESO_MONIT_SAU_TRAB
		'-----------------------------------------------------------------------
		If fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
			' Dropping ESO_MONIT_SAU_TRAB for lacking codCateg also takes
			' ESO_MONIT_SAU_TRAB_EXAMES with it. Step 23 returns to ID_INDEX_22, which drops the
			' exams table, and both are then rebuilt by the two create steps below. When the table
			' is kept or absent, both Else branches jump to ID_INDEX_23, so the exams table is
			' dropped only together with ESO_MONIT_SAU_TRAB.
			If Not fSeJaExisteColuna("ESO_MONIT_SAU_TRAB", "codCateg") Then
				mSQL = "DROP TABLE ESO_MONIT_SAU_TRAB"
				mPilhaRetorno.Push(23)
				GoTo ExecutarSQL
			Else
				GoTo ID_INDEX_23
			End If
		Else
			GoTo ID_INDEX_23
		End If

		' Tabela ESO_MONIT_SAU_TRAB
ID_INDEX_22:
		' Step 24 returns to ID_INDEX_23, the create check for ESO_MONIT_SAU_TRAB.
		mSQL = "DROP TABLE ESO_MONIT_SAU_TRAB_EXAMES"
		mPilhaRetorno.Push(24)
		GoTo ExecutarSQL
ID_INDEX_23:

		If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
			mTextoEtapa = "Criando ESO_MONIT_SAU_TRAB"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "ESTipoCategoria " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "ESTipoVinculo " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "indRetificacao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeTrab " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "codCateg " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "tpExame " & fTpDado(ServerInt16, 0, False, 0)
			' dtASO and tpASO are passed True. Together with the generation, company and
			' chvIdentificacao columns, they make up the seven-column key.
			mSQL = mSQL & "dtASO " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "tpASO " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "resultadoASO " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nisResponsavelMonit " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "cpfResponsavelMonit " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeResponsavelMonit " & fTpDado(ServerString, 70, False, 0)
			mSQL = mSQL & "nrCRMRespMonit " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "ufCRMRespMonit " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "cpfMedicoAso " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisMedicoAso " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeMedico " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "nrCRM " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "ufCRM " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "dtExameTox " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "cnpjLabTox " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "codSeqlExameTox " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeMedTox " & fTpDado(ServerString, 70, False, 0)
			mSQL = mSQL & "nrCRMTox " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "ufCRMTox " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "nrReciboRetorno " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_MST "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 25 returns to ID_INDEX_24 to create IDX_S2220. The Else skips the index for a
			' table that already existed.
			mPilhaRetorno.Push(25)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_25
		End If

		' Tabela ESO_MONIT_SAU_TRAB
ID_INDEX_24:
		mTextoEtapa = "Criando Indice ID de ESO_MONIT_SAU_TRAB"
		mSQL = "CREATE INDEX IDX_S2220 ON ESO_MONIT_SAU_TRAB(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(26)
		GoTo ExecutarSQL
ID_INDEX_25:

		'-----------------------------------------------------------------------
		' Inclusão da TABELA ESO_MONIT_SAU_TRAB_EXAMES
		'-----------------------------------------------------------------------
		If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then
			' The exams table repeats the key of ESO_MONIT_SAU_TRAB and adds codExame. It gets no
			' IdEvento index, and step 27 returns to ID_INDEX_26.
			mTextoEtapa = "Criando ESO_MONIT_SAU_TRAB_EXAMES"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB_EXAMES ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "dtASO " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "tpASO " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "codExame " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "dtExame " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "descExame " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "procRealizado " & fTpDado(ServerString, 10, False, 0)
			mSQL = mSQL & "obsProc " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "obsProc1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "obsProc2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "obsProc3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "ordemExame " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "indResultado " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_MSTEXM "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtASO, tpASO,codExame)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(27)
			GoTo ExecutarSQL
		End If
ID_INDEX_26:

		'-----------------------------------------------------------------------------------------------
		' Adicionar Colunas ao Final de SAU_CAD_RISCO
		'-----------------------------------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsTpAval") Then
			mTextoEtapa = "Alterando SAU_CAD_RISCO"
			' SAU_CAD_RISCO gets srsTpAval and srsUnMed together under the first of them. Step 28
			' returns to ID_INDEX_27.
			mSQL = "ALTER TABLE SAU_CAD_RISCO" & mInc & mAP
			mSQL = mSQL & "srsTpAval " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "srsUnMed " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(28)
			GoTo ExecutarSQL
		End If
ID_INDEX_27:

		'-----------------------------------------------------------------------
		' Adiciona o Campo slrGerIntensConcentrVlr Em SAU_LOT_CARGO_RISCO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerIntensConcentrVlr") Then
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO"
			' From here through step 36, each one-column add has its own check and its own
			' statement. So SAU_LOT_CARGO_RISCO, its _PESS and equipment tables, and the ESO_
			' tables each receive these columns independently of one another. Each passes
			' ServerInt16 with 4.
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "slrGerIntensConcentrVlr " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(29)
			GoTo ExecutarSQL
		End If
ID_INDEX_28:

		'-----------------------------------------------------------------------
		' Adiciona o Campo slrHierarquiaMedProtColetiva Em SAU_LOT_CARGO_RISCO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrHierarquiaMedProtColetiva") Then
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO"
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "slrHierarquiaMedProtColetiva " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(30)
			GoTo ExecutarSQL
		End If
ID_INDEX_29:

		'-----------------------------------------------------------------------
		' Adiciona o Campo slrGerIntensConcentrVlr Em SAU_LOT_CARGO_RISCO_PESS
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_PESS", "slrGerIntensConcentrVlr") Then
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO_PESS"
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_PESS" & mInc & mAP
			mSQL = mSQL & "slrGerIntensConcentrVlr " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(31)
			GoTo ExecutarSQL
		End If
ID_INDEX_30:

		'-----------------------------------------------------------------------
		' Adiciona o Campo sreESReqEPIManutencao em SAU_LOT_CARGO_RISCO_EQUIP
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP", "sreESReqEPIManutencao") Then
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO_EQUIP"
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP" & mInc & mAP
			mSQL = mSQL & "sreESReqEPIManutencao " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(32)
			GoTo ExecutarSQL
		End If
ID_INDEX_31:

		'-----------------------------------------------------------------------
		' Adiciona o Campo sreESReqEPIManutencao em SAU_LOT_CARGO_RISCO_EQUIP_PESS
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP_PESS", "sreESReqEPIManutencao") Then
			mTextoEtapa = "Alterando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
			mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS" & mInc & mAP
			mSQL = mSQL & "sreESReqEPIManutencao " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(33)
			GoTo ExecutarSQL
		End If
ID_INDEX_32:

		'-----------------------------------------------------------------------
		' Adiciona o Campo emeESReqEPIManutencao em ESO_SAU_LOT_CARGO_RISCO_EPI
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO_EPI", "emeESReqEPIManutencao") Then
			mTextoEtapa = "Alterando ESO_SAU_LOT_CARGO_RISCO_EPI"
			mSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO_EPI" & mInc & mAP
			mSQL = mSQL & "emeESReqEPIManutencao " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(34)
			GoTo ExecutarSQL
		End If
ID_INDEX_33:

		'-----------------------------------------------------------------------
		' Adiciona o Campo emrIntConcVlr em ESO_SAU_LOT_CARGO_RISCO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrIntConcVlr") Then
			mTextoEtapa = "Alterando ESO_SAU_LOT_CARGO_RISCO"
			mSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "emrIntConcVlr " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(35)
			GoTo ExecutarSQL
		End If
ID_INDEX_34:

		'-----------------------------------------------------------------------
		' Adiciona o Campo emrHierarquiaMedProtColetiva em ESO_SAU_LOT_CARGO_RISCO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrHierarquiaMedProtColetiva") Then
			mTextoEtapa = "Alterando ESO_SAU_LOT_CARGO_RISCO"
			mSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "emrHierarquiaMedProtColetiva " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(36)
			GoTo ExecutarSQL
		End If
ID_INDEX_35:

		' Verifica se existe coluna emrinsalubridade em ESO_SAU_LOT_CARGO_RISCO
		If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrinsalubridade") Then
			mTextoEtapa = "Alterando ESO_SAU_LOT_CARGO_RISCO"
			' Three columns under the marker emrinsalubridade, separate from the two one-column
			' adds to the same table just above. Step 37 returns to ID_INDEX_36.
			mSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & mInc & mAP
			mSQL = mSQL & "emrinsalubridade " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "emrpericulosidade " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "emraposentEsp " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(37)
			GoTo ExecutarSQL
		End If
ID_INDEX_36:

		'-----------------------------------------------------------------------
		' Inclusão da Tabela RGL_ATV_PEINAP_INDIV
		'-----------------------------------------------------------------------
		If Not fSeJaExisteTabela("RGL_ATV_PEINAP_INDIV") Then
			mTextoEtapa = "Criando RGL_ATV_PEINAP_INDIV"
			' The key is CodPessoa, CodCargo and CodAtvPeInAp, the three columns passed True. Step
			' 38 returns to ID_INDEX_37.
			mSQL = "CREATE " & mTableComplemento & " TABLE RGL_ATV_PEINAP_INDIV ("
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, True, 0)
			mSQL = mSQL & "CodCargo " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodAtvPeInAp " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "DtVinculacao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "Habilitado " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "Constraint PK_ATV_PIA_IND "
			mSQL = mSQL & "Primary Key(CodPessoa,CodCargo,CodAtvPeInAp)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(38)
			GoTo ExecutarSQL
		End If
ID_INDEX_37:

		'-----------------------------------------------------------------------------------------------
		' Criar nova tabela CES_CARGO_ATV_PEINAP
		'-----------------------------------------------------------------------------------------------
		If Not fSeJaExisteTabela("CES_CARGO_ATV_PEINAP") Then
			mTextoEtapa = "Criando CES_CARGO_ATV_PEINAP"
			' The five columns passed True form the key, with CodLotacao sized at 17. Step 39
			' returns to ID_INDEX_38.
			mSQL = "CREATE " & mTableComplemento & " TABLE CES_CARGO_ATV_PEINAP ("
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "CodLotacao " & fTpDado(ServerString, 17, True, 0)
			mSQL = mSQL & "CodCargo " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodAtvPeInAp " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "DtVinculacao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "Habilitado " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "Constraint PK_CRATPEINAP "
			mSQL = mSQL & "Primary Key(Codempresa,NroFilial,CodLotacao,CodCargo,CodAtvPeInAp)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(39)
			GoTo ExecutarSQL
		End If
ID_INDEX_38:

		' Criar nova tabela SAU_REG_AMB_OBS
		If Not fSeJaExisteTabela("SAU_REG_AMB_OBS") Then
			mTextoEtapa = "Criando SAU_REG_AMB_OBS"
			' The key is company, branch and sequence number; eight 250-character text columns
			' follow. Step 40 returns to ID_INDEX_39.
			mSQL = "CREATE " & mTableComplemento & " TABLE SAU_REG_AMB_OBS ("
			mSQL = mSQL & "sraCodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "sraNroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "sraNroSeql " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "srametErg1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "srametErg2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "srametErg3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "srametErg4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "sraObs1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "sraObs2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "sraObs3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "sraObs4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_SRGAMOBS "
			mSQL = mSQL & "Primary Key(sraCodEmpresa,sraNroFilial,sraNroSeql)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(40)
			GoTo ExecutarSQL
		End If
ID_INDEX_39:

		'-----------------------------------------------------------------------
		' Adiciona o Campo scrTpProfis em SAU_PERFIL_PROF_RESP
		' 		e os Campos scrdscOC, scrCPF e scrHabilitado Em SAU_PERFIL_PROF_RESP
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("SAU_PERFIL_PROF_RESP", "scrTpProfis") Then
			mTextoEtapa = "Alterando SAU_PERFIL_PROF_RESP"
			' Four columns are added together under scrTpProfis, the first of them. Step 41
			' returns to ID_INDEX_40.
			mSQL = "ALTER TABLE SAU_PERFIL_PROF_RESP" & mInc & mAP
			mSQL = mSQL & "scrTpProfis " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "scrdscOC " & fTpDado(ServerString, 50, False, 3)
			mSQL = mSQL & "scrCPF " & fTpDado(ServerString, 20, False, 3)
			mSQL = mSQL & "scrHabilitado " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(41)
			GoTo ExecutarSQL
		End If
ID_INDEX_40:

		'-----------------------------------------------------------------------
		' Adiciona o Campo ddiCodCBO em TRN_DADO_INSTRUTOR
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("TRN_DADO_INSTRUTOR", "ddiCodCBO") Then
			mTextoEtapa = "Alterando TRN_DADO_INSTRUTOR"
			' ddiCodCBO here and itrformProf below are one-column adds with their own markers.
			' Steps 42 and 43 return to ID_INDEX_41 and ID_INDEX_42.
			mSQL = "ALTER TABLE TRN_DADO_INSTRUTOR" & mInc & mAP
			mSQL = mSQL & "ddiCodCBO " & fTpDado(ServerString, 10, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(42)
			GoTo ExecutarSQL
		End If
ID_INDEX_41:

		'-----------------------------------------------------------------------
		' Adiciona o Campo itrformProf em TRN_INSTRUTOR
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("TRN_INSTRUTOR", "itrformProf") Then
			mTextoEtapa = "Alterando TRN_INSTRUTOR"
			mSQL = "ALTER TABLE TRN_INSTRUTOR" & mInc & mAP
			mSQL = mSQL & "itrformProf " & fTpDado(ServerString, 255, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(43)
			GoTo ExecutarSQL
		End If
ID_INDEX_42:

		'-----------------------------------------------------------------------
		' Adicionar Colunas ao final da tabela TREINAM_NR
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("TREINAM_NR", "tnrcodTreiCap") Then
			mTextoEtapa = "Alterando TREINAM_NR"
			' Adding these columns is the only way into the data load. Step 44 returns through
			' Case 44 to ID_Carga_TREINAM_NR instead of a numbered label. When tnrcodTreiCap
			' already exists, the Else jumps to ID_INDEX_44, so the copy into tnrCargaHorariaDec
			' runs only in the run that creates that column.
			mSQL = "ALTER TABLE TREINAM_NR" & mInc & mAP
			mSQL = mSQL & "tnrcodTreiCap " & fTpDado(ServerString, 10, False, 3)
			' tnrCargaHorariaDec is the ServerDecimal column that the load below fills from
			' tnrCargaHoraria.
			mSQL = mSQL & "tnrCargaHorariaDec " & fTpDado(ServerDecimal, 0, False, 3)
			mSQL = mSQL & "tnrmodTreiCap " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "tnrtpTreiCap " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "tnrObservacao1 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "tnrObservacao2 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "tnrObservacao3 " & fTpDado(ServerString, 250, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(44)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_44
		End If

		' Carga Tabela TREINAM_NR
ID_Carga_TREINAM_NR:
		mSQL = "SELECT * FROM TREINAM_NR"
		' Although declared here, mCarga stays in scope to the end of the function. The exit block
		' at SaidaPack2 passes it to sFechaRecordset769 on every exit, including runs where this
		' load was skipped and mCarga was never assigned.
		Dim mCarga As Recordset
		' The SELECT and the UPDATEs run directly on mHdlADO rather than through ExecutarSQL. So
		' they push nothing, are not handed to AtualizaPostgres and do not move the progress bar.
		' After the loop, control falls through to ID_INDEX_44.
		mCarga = mHdlADO.Execute(mSQL, , 0)

		While Not mCarga.EOF
			' Prefixing "0" turns an empty text value into "0" before Val reads it, and leaves
			' numbers intact. Example: "12" becomes "012", which Val reads as 12, and "1.5"
			' becomes "01.5", read as 1.5.
			mSQL = "UPDATE TREINAM_NR set tnrCargaHorariaDec = " & Val(0 & mCarga.Fields("tnrCargaHoraria").Value)
			' Each row is addressed by its own tnrCodPessoa and tnrNroSequencial, concatenated
			' into the statement as they come from the recordset.
			mSQL = mSQL & " WHERE tnrCodPessoa = " & mCarga.Fields("tnrCodPessoa").Value
			mSQL = mSQL & " AND tnrNroSequencial = " & mCarga.Fields("tnrNroSequencial").Value
			' A failing UPDATE goes to TrataErro. Answering Yes resumes at MoveNext, so the load
			' goes on with the next row, and the failed row does not get the copied value.
			mHdlADO.Execute(mSQL)
			mCarga.MoveNext()
		End While
		' The recordset is closed here after the last row. It is passed to sFechaRecordset769
		' again in the exit block.
		sFechaRecordset769(mCarga)
ID_INDEX_44:

		'-----------------------------------------------------------------------
		' Adiciona o Campo tnrCodInstrutor1, tnrCodInstrutor2, tnrCodInstrutor3, tnrCodInstrutor4 e tnrCodInstrutor5 em TREINAM_NR
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("TREINAM_NR", "tnrCodInstrutor1") Then
			mTextoEtapa = "Alterando TREINAM_NR"
			' Five 8-character instructor code columns are added together under tnrCodInstrutor1.
			' Step 45 returns through Case 45 to ID_INDEX_45, the first label whose number equals
			' its step.
			mSQL = "ALTER TABLE TREINAM_NR" & mInc & mAP
			mSQL = mSQL & "tnrCodInstrutor1 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "tnrCodInstrutor2 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "tnrCodInstrutor3 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "tnrCodInstrutor4 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "tnrCodInstrutor5 " & fTpDado(ServerString, 8, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(45)
			GoTo ExecutarSQL
		End If
ID_INDEX_45:

		'-----------------------------------------------------------------------
		' Adicionar Colunas ao Final de CRL_CURSO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("CRL_CURSO", "codTreiCap") Then
			mTextoEtapa = "Alterando CRL_CURSO"
			' CRL_CURSO gets two separate adds, each with its own marker: codTreiCap here,
			' CodInstrutor1 next. Either group can be added in a run where the other already
			' exists.
			mSQL = "ALTER TABLE CRL_CURSO" & mInc & mAP
			mSQL = mSQL & "codTreiCap " & fTpDado(ServerString, 10, False, 3)
			mSQL = mSQL & "modTreiCap " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "tpTreiCap " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "Observacao1 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "Observacao2 " & fTpDado(ServerString, 250, False, 3)
			mSQL = mSQL & "Observacao3 " & fTpDado(ServerString, 250, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(46)
			GoTo ExecutarSQL
		End If
ID_INDEX_46:

		'-----------------------------------------------------------------------
		' Adicionar Colunas ao Final de CRL_CURSO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("CRL_CURSO", "CodInstrutor1") Then
			mTextoEtapa = "Alterando CRL_CURSO"
			mSQL = "ALTER TABLE CRL_CURSO" & mInc & mAP
			mSQL = mSQL & "CodInstrutor1 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "CodInstrutor2 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "CodInstrutor3 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "CodInstrutor4 " & fTpDado(ServerString, 8, False, 3)
			mSQL = mSQL & "CodInstrutor5 " & fTpDado(ServerString, 8, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(47)
			GoTo ExecutarSQL
		End If
ID_INDEX_47:

		'-----------------------------------------------------------------------
		' Adiciona o Campo crscodTreiCap em TRN_CURSO
		'-----------------------------------------------------------------------
		If Not fSeJaExisteColuna("TRN_CURSO", "crscodTreiCap") Then
			mTextoEtapa = "Alterando TRN_CURSO"
			' Three columns are added to TRN_CURSO under crscodTreiCap. Step 48 returns to
			' ID_INDEX_48.
			mSQL = "ALTER TABLE TRN_CURSO" & mInc & mAP
			mSQL = mSQL & "crscodTreiCap " & fTpDado(ServerString, 10, False, 3)
			mSQL = mSQL & "crsmodTreiCap " & fTpDado(ServerInt16, 0, False, 3)
			mSQL = mSQL & "crstpTreiCap " & fTpDado(ServerInt16, 0, False, 4)
			mSQL = mSQL & mFP
			mPilhaRetorno.Push(48)
			GoTo ExecutarSQL
		End If
ID_INDEX_48:

		' Criar nova tabela ESO_S2245_TREI_CAP
		If Not fSeJaExisteTabela("ESO_S2245_TREI_CAP") Then
			mTextoEtapa = "Criando ESO_S2245_TREI_CAP"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2245_TREI_CAP ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "codTreiCap " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "dtTreiCap " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "indRetificacao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeTrab " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "codCateg " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "durTreiCap " & fTpDado(ServerDecimal, 0, False, 0)
			mSQL = mSQL & "modTreiCap " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "tpTreiCap " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "observacao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "nrReciboRetorno " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_S2245 "
			' The seven-column key ends with codTreiCap and dtTreiCap. Step 49 returns to
			' ID_INDEX_49, the index step for IDX_S2245; an existing table takes the Else to
			' ID_INDEX_50.
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, codTreiCap, dtTreiCap)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(49)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_50
		End If

		' Tabela ESO_S2245_TREI_CAP
ID_INDEX_49:
		mTextoEtapa = "Criando Indice ID de ESO_S2245_TREI_CAP"
		mSQL = "CREATE INDEX IDX_S2245 ON ESO_S2245_TREI_CAP(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(50)
		GoTo ExecutarSQL
ID_INDEX_50:

		' Criar nova tabela ESO_S2245_TREI_CAP_PROF
		If Not fSeJaExisteTabela("ESO_S2245_TREI_CAP_PROF") Then
			mTextoEtapa = "Criando ESO_S2245_TREI_CAP_PROF"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2245_TREI_CAP_PROF ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "codTreiCap " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "dtTreiCap " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "codInstrutor " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "cpfProf " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeProf " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "tpProf " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "formProf " & fTpDado(ServerString, 255, False, 0)
			mSQL = mSQL & "codCBO " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "Constraint PK_ESO_S2245_PROF "
			' Same key as ESO_S2245_TREI_CAP plus codInstrutor, with no index of its own. Step 51
			' returns to ID_INDEX_51.
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, codTreiCap, dtTreiCap, codInstrutor)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(51)
			GoTo ExecutarSQL
		End If
ID_INDEX_51:

		'----------------------------------------------------------------
		' Remover a tabela antiga ESO_COND_AMB_TRAB
		'----------------------------------------------------------------
		If fSeJaExisteTabela("ESO_COND_AMB_TRAB") Then
			' An ESO_COND_AMB_TRAB without CodCateg starts a chain of drops. This table goes at
			' step 52. ESO_COND_AMB_TRAB_ATIV, _RISCO, _EPI and _RESP follow unconditionally at
			' steps 53 to 56. Three more tables go at steps 57 to 59, each only where it exists. A
			' kept or absent table jumps straight to ID_INDEX_59, and none of the drops run.
			If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB", "CodCateg") Then
				mSQL = "DROP TABLE ESO_COND_AMB_TRAB"
				mPilhaRetorno.Push(52)
				GoTo ExecutarSQL
			Else
				GoTo ID_INDEX_59
			End If
		Else
			GoTo ID_INDEX_59
		End If

		' Tabela ESO_COND_AMB_TRAB
ID_INDEX_52:
		' Each drop in the chain pushes the number whose case leads to the label of the next drop.
		' So the chain runs in this order and ends at ID_INDEX_59.
		mSQL = "DROP TABLE ESO_COND_AMB_TRAB_ATIV"
		mPilhaRetorno.Push(53)
		GoTo ExecutarSQL

ID_INDEX_53:
		mSQL = "DROP TABLE ESO_COND_AMB_TRAB_RISCO"
		mPilhaRetorno.Push(54)
		GoTo ExecutarSQL

ID_INDEX_54:
		mSQL = "DROP TABLE ESO_COND_AMB_TRAB_EPI"
		mPilhaRetorno.Push(55)
		GoTo ExecutarSQL

ID_INDEX_55:
		mSQL = "DROP TABLE ESO_COND_AMB_TRAB_RESP"
		mPilhaRetorno.Push(56)
		GoTo ExecutarSQL

ID_INDEX_56:
		' These three drops have their own existence checks. A missing table skips the push and
		' ExecutarSQL, falls through to the next label and takes no progress step.
		If fSeJaExisteTabela("ESO_COND_INS_PER_APOS") Then
			mSQL = "DROP TABLE ESO_COND_INS_PER_APOS"
			mPilhaRetorno.Push(57)
			GoTo ExecutarSQL
		End If

ID_INDEX_57:
		If fSeJaExisteTabela("ESO_COND_INS_PER_RISCO") Then
			mSQL = "DROP TABLE ESO_COND_INS_PER_RISCO"
			mPilhaRetorno.Push(58)
			GoTo ExecutarSQL
		End If

ID_INDEX_58:
		If fSeJaExisteTabela("ESO_COND_APOS_RISCO") Then
			mSQL = "DROP TABLE ESO_COND_APOS_RISCO"
			mPilhaRetorno.Push(59)
			GoTo ExecutarSQL
		End If
ID_INDEX_59:

		' Criar Tabela Nova ESO_COND_AMB_TRAB
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodCateg " & fTpDado(ServerString, 3, False, 0)
			mSQL = mSQL & "ESTipoCategoria " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "ESTipoVinculo " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "DtGeracao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "IndExportacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Exportado " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "Evento " & fTpDado(ServerString, 6, False, 0)
			mSQL = mSQL & "idEvento " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "indRetificacao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrRecibo " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "tpAmb " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "procEmi " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "verProc " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "tpInscricao " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "nrInscricao " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nomeTrab " & fTpDado(ServerString, 80, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "dtIniCondicao " & fTpDado(ServerDate, 0, False, 0)
			mSQL = mSQL & "nrReciboRetorno " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMTR "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 60 returns to ID_INDEX_60, which creates IDX_S2240. An existing table takes the
			' Else to ID_INDEX_61 without an index statement.
			mPilhaRetorno.Push(60)
			GoTo ExecutarSQL
		Else
			GoTo ID_INDEX_61
		End If

		' Tabela ESO_COND_AMB_TRAB
ID_INDEX_60:
		mTextoEtapa = "Criando Indice ID de ESO_COND_AMB_TRAB"
		mSQL = "CREATE INDEX IDX_S2240 ON ESO_COND_AMB_TRAB(IdEvento)"
		If mClasseBD = 1 Then
			mSQL = mSQL & " TABLESPACE " & gsTSINDEX
		End If
		mPilhaRetorno.Push(61)
		GoTo ExecutarSQL
ID_INDEX_61:

		' Criar Tabela Nova ESO_COND_AMB_TRAB_ATIV
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_ATIV") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB_ATIV"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_ATIV ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			' nroSeql, passed True, extends the key of ESO_COND_AMB_TRAB. Several rows may
			' therefore share the same generation, company, chvIdentificacao and CodAmbiente.
			mSQL = mSQL & "nroSeql " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "dscAtivDes " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "dscAtivDes1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "dscAtivDes2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "dscAtivDes3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMAT "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, nroSeql)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(62)
			GoTo ExecutarSQL
		End If
ID_INDEX_62:

		' Criar nova tabela ESO_COND_AMB_TRAB_COD_ATIV
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_COD_ATIV") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB_COD_ATIV"
			' ESO_COND_AMB_TRAB_COD_ATIV is not in the drop chain above, so an existing copy is
			' kept even when the tables around it were rebuilt. Its key extends the parent key
			' with codAtiv.
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_COD_ATIV ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "codAtiv " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMCDAT "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAtiv)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(63)
			GoTo ExecutarSQL
		End If
ID_INDEX_63:

		' Criar Tabela Nova ESO_COND_AMB_TRAB_RISCO
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB_RISCO"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RISCO ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "CodGrupoRisco " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "CodRisco " & fTpDado(ServerInt16, 0, False, 0)
			' codAgente, passed True, is the column that extends this table's key beyond
			' CodAmbiente. CodGrupoRisco and CodRisco are not part of the key.
			mSQL = mSQL & "codAgente " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "tpAval " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "intensidConcentracao " & fTpDado(ServerDecimal, 0, False, 0)
			mSQL = mSQL & "unMed " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "tecMedicao " & fTpDado(ServerString, 100, False, 0)
			mSQL = mSQL & "insalubridade " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "periculosidade " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "aposentEsp " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "utilizacaoEPI " & fTpDado(ServerInt16, 5, False, 0)
			mSQL = mSQL & "utilizacaoEPC " & fTpDado(ServerInt16, 5, False, 0)
			mSQL = mSQL & "hierUso " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMRI "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(64)
			GoTo ExecutarSQL
		End If
ID_INDEX_64:

		' Criar Tabela Nova ESO_COND_AMB_TRAB_EPI
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB_EPI"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_EPI ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "CodGrupoRisco " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "CodRisco " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "codAgente " & fTpDado(ServerString, 10, True, 0)
			' The key repeats the one of ESO_COND_AMB_TRAB_RISCO and adds codEquipamento, so one
			' agent can have several equipment rows.
			mSQL = mSQL & "codEquipamento " & fTpDado(ServerString, 10, True, 0)
			mSQL = mSQL & "tpEpiEpc " & fTpDado(ServerInt16, 5, False, 0)
			mSQL = mSQL & "dscEpc " & fTpDado(ServerString, 70, False, 0)
			mSQL = mSQL & "eficaciaEpc " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "caEPI " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "eficaciaEpi " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "medProtecao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "condFuncionamento " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "prazoValidade " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "periodicTroca " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "higienizacao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "manutencao " & fTpDado(ServerString, 1, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMEP "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente, codEquipamento)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			mPilhaRetorno.Push(65)
			GoTo ExecutarSQL
		End If
ID_INDEX_65:

		' Criar Tabela Nova ESO_COND_AMB_TRAB_RESP
		If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_RESP") Then
			mTextoEtapa = "Criando ESO_COND_AMB_TRAB_RESP"
			mSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RESP ("
			mSQL = mSQL & "DataGeracao " & fTpDado(ServerDate, 0, True, 0)
			mSQL = mSQL & "HoraGeracao " & fTpDado(ServerString, 8, True, 0)
			mSQL = mSQL & "CodEmpresa " & fTpDado(ServerString, 3, True, 0)
			mSQL = mSQL & "NroFilial " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisTrab " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "CodPessoa " & fTpDado(ServerInt32, 0, False, 0)
			mSQL = mSQL & "chvIdentificacao " & fTpDado(ServerString, 50, True, 0)
			mSQL = mSQL & "matricula " & fTpDado(ServerString, 30, False, 0)
			mSQL = mSQL & "CodAmbiente " & fTpDado(ServerString, 50, True, 0)
			' Like the activities table, this one uses nroSeql as its last key column, allowing
			' several responsible rows per environment.
			mSQL = mSQL & "nroSeql " & fTpDado(ServerInt16, 0, True, 0)
			mSQL = mSQL & "cpfResp " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nisRespRegAmb " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "nmResp " & fTpDado(ServerString, 70, False, 0)
			mSQL = mSQL & "ideOC " & fTpDado(ServerInt16, 0, False, 0)
			mSQL = mSQL & "dscOC " & fTpDado(ServerString, 50, False, 0)
			mSQL = mSQL & "nrOcRegAmb " & fTpDado(ServerString, 20, False, 0)
			mSQL = mSQL & "ufOcRegAmb " & fTpDado(ServerString, 2, False, 0)
			mSQL = mSQL & "metErg1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "metErg2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "metErg3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "metErg4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao1 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao2 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao3 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "observacao4 " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "ChaveAlteracao " & fTpDado(ServerString, 250, False, 0)
			mSQL = mSQL & "Constraint PK_ESOCNAMRE "
			mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, nroSeql)"
			If mClasseBD = 1 Then
				mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
			Else
				mSQL = mSQL & ")"
			End If
			' Step 66 returns to ID_INDEX_66. The two control-table statements there run on every
			' pass through the function, however many schema steps ran before them.
			mPilhaRetorno.Push(66)
			GoTo ExecutarSQL
		End If
ID_INDEX_66:

		'----------------------------------------------------------------
		' Atualizando versão do BD para 798
		'----------------------------------------------------------------
		mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 798"
		' The control row is deleted before it is inserted. Running the pack again therefore
		' replaces the row for '7770' and 798 with one carrying the new date, instead of adding a
		' second row. If this delete fails and the user continues, the insert still runs.
		mPilhaRetorno.Push(67)
		GoTo ExecutarSQL
ID_INDEX_67:

		' The INSERT names no columns, so its three values go to the table's columns by position:
		' the version text, the service number and the date.
		mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
		mSQL = mSQL & " VALUES "
		mSQL = mSQL & "("
		mSQL = mSQL & "'7770'"
		mSQL = mSQL & ",798"
		' Today is first formatted as day, month and four-digit year by Format6. That text is
		' passed with mClasseBD to CR_fFormatDataEdit, and the result is concatenated as the third
		' value without further change.
		mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		mSQL = mSQL & ")"
		mPilhaRetorno.Push(68)
		' Step 68 is the only step whose case leads to SaidaPack, so reaching it is what produces
		' the empty result.
		GoTo ExecutarSQL

		'----------------------------------------------------------------
		'Saida da Função
		'----------------------------------------------------------------
SaidaPack:
		fSvcPack798 = ""
' TrataErro also resumes here when the user stops, skipping the empty-string assignment so the
' error text stays the result. Both paths then close mCarga and the progress window before
' leaving.
SaidaPack2:
		'Rotinas a serem executadas ao termino
		sFechaRecordset769(mCarga)
		oProg.CR_Termina()
		Exit Function

' Resume Next restarts at the statement after the failing one. For a failed mHdlADO.Execute in
' ExecutarSQL, that means the Access block and then the Pop, so the pushed step number still
' leads to the next label and the pack moves on. Any code added between Execute and the Pop also
' runs after a failure.
TrataErro:
		' The message has three lines: "(number)-description", then "Processo: " with the current
		' caption, then the current statement. For a failure in the TREINAM_NR load, the last line
		' is the UPDATE for the row in progress.
		mMensagemErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
		"Processo: " & mTextoEtapa & vbCrLf & _
		mSQL

		' The question is appended directly after the statement text. Yes resumes after the
		' failing statement. No makes the message the function's result and leaves through
		' SaidaPack2, so no later step runs.
		If VB6Methods.MsgBox6(mMensagemErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		Else
			fSvcPack798 = mMensagemErro
			Resume SaidaPack2
		End If

ExecutarSQL:
		' Each statement that goes through ExecutarSQL is first handed to AtualizaPostgres and
		' then executed on mHdlADO, in that order. The TREINAM_NR load does not pass through here.
		AtualizaPostgres(mSQL)
		mHdlADO.Execute(mSQL)

		' Adicionar no tratamento para Access
		If mClasseBD = 0 Then
			' Only CREATE TABLE statements contain this prefix. CREATE INDEX, ALTER, DROP, DELETE
			' and INSERT give 0 from InStr, which the If reads as False.
			mPos1 = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
			If mPos1 Then
				' With a prefix of length L found at position mPos1, Mid starts at mPos1 + L and
				' takes mPos2 − mPos1 − L characters. That is exactly the text between the prefix
				' and the parenthesis, which Trim reduces to the bare name, such as PROCDIAG.
				mPos2 = InStr(mSQL, "(")
				' The name is cut from the end of the prefix up to the first "(", which in these
				' statements opens the column list.
				mNomeTabela = Trim(Mid(mSQL, mPos1 + Len("CREATE " & mTableComplemento & " TABLE"), mPos2 - mPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
				' The name is handed to sSetPermiteStrNula right after the table is created, and
				' only for class 0. Tables created on other classes, and columns added by ALTER,
				' do not pass through it.
				Call sSetPermiteStrNula(mNomeTabela)
			End If
		End If

		'Proximo Etapa
		mProgressoPos = mProgressoPos + 1
		' Example: the 34th executed statement sends CShort(34 × 100 / 68) = 50 to the bar, with
		' the current mTextoEtapa as caption.
		mProximaEtapa = oProg.CR_SetProgresso(mTextoEtapa, CShort(mProgressoPos * mProgressoMax))
		' DoEvents6 lets the window repaint between statements.
		VB6Methods.DoEvents6()

		' An empty stack here means ExecutarSQL was entered without a pushed step. Raising error 3
		' sends control to TrataErro with the current statement in the message.
		If mPilhaRetorno.Count = 0 Then
			Err.Raise(3)
		End If

		' Pop both reads the step number and removes it. Up to step 43, Case n leads to
		' ID_INDEX_(n−1). Case 44 goes to ID_Carga_TREINAM_NR. From 45 to 67, Case n leads to
		' ID_INDEX_n, and 68 leads to SaidaPack. A new step needs a fresh number in its Push and a
		' matching Case here, naming the label just below that step.
		Select Case mPilhaRetorno.Pop()
			Case 1 : GoTo ID_INDEX_0
			Case 2 : GoTo ID_INDEX_1
			Case 3 : GoTo ID_INDEX_2
			Case 4 : GoTo ID_INDEX_3
			Case 5 : GoTo ID_INDEX_4
			Case 6 : GoTo ID_INDEX_5
			Case 7 : GoTo ID_INDEX_6
			Case 8 : GoTo ID_INDEX_7
			Case 9 : GoTo ID_INDEX_8
			Case 10 : GoTo ID_INDEX_9
			Case 11 : GoTo ID_INDEX_10
			Case 12 : GoTo ID_INDEX_11
			Case 13 : GoTo ID_INDEX_12
			Case 14 : GoTo ID_INDEX_13
			Case 15 : GoTo ID_INDEX_14
			Case 16 : GoTo ID_INDEX_15
			Case 17 : GoTo ID_INDEX_16
			Case 18 : GoTo ID_INDEX_17
			Case 19 : GoTo ID_INDEX_18
			Case 20 : GoTo ID_INDEX_19
			Case 21 : GoTo ID_INDEX_20
			Case 22 : GoTo ID_INDEX_21
			Case 23 : GoTo ID_INDEX_22
			Case 24 : GoTo ID_INDEX_23
			Case 25 : GoTo ID_INDEX_24
			Case 26 : GoTo ID_INDEX_25
			Case 27 : GoTo ID_INDEX_26
			Case 28 : GoTo ID_INDEX_27
			Case 29 : GoTo ID_INDEX_28
			Case 30 : GoTo ID_INDEX_29
			Case 31 : GoTo ID_INDEX_30
			Case 32 : GoTo ID_INDEX_31
			Case 33 : GoTo ID_INDEX_32
			Case 34 : GoTo ID_INDEX_33
			Case 35 : GoTo ID_INDEX_34
			Case 36 : GoTo ID_INDEX_35
			Case 37 : GoTo ID_INDEX_36
			Case 38 : GoTo ID_INDEX_37
			Case 39 : GoTo ID_INDEX_38
			Case 40 : GoTo ID_INDEX_39
			Case 41 : GoTo ID_INDEX_40
			Case 42 : GoTo ID_INDEX_41
			Case 43 : GoTo ID_INDEX_42
			Case 44 : GoTo ID_Carga_TREINAM_NR
			Case 45 : GoTo ID_INDEX_45
			Case 46 : GoTo ID_INDEX_46
			Case 47 : GoTo ID_INDEX_47
			Case 48 : GoTo ID_INDEX_48
			Case 49 : GoTo ID_INDEX_49
			Case 50 : GoTo ID_INDEX_50
			Case 51 : GoTo ID_INDEX_51
			Case 52 : GoTo ID_INDEX_52
			Case 53 : GoTo ID_INDEX_53
			Case 54 : GoTo ID_INDEX_54
			Case 55 : GoTo ID_INDEX_55
			Case 56 : GoTo ID_INDEX_56
			Case 57 : GoTo ID_INDEX_57
			Case 58 : GoTo ID_INDEX_58
			Case 59 : GoTo ID_INDEX_59
			Case 60 : GoTo ID_INDEX_60
			Case 61 : GoTo ID_INDEX_61
			Case 62 : GoTo ID_INDEX_62
			Case 63 : GoTo ID_INDEX_63
			Case 64 : GoTo ID_INDEX_64
			Case 65 : GoTo ID_INDEX_65
			Case 66 : GoTo ID_INDEX_66
			Case 67 : GoTo ID_INDEX_67
			Case 68 : GoTo SaidaPack
		End Select

	End Function

End Module
