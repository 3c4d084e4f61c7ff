' Removes every row whose TPAMB is not 1 from a fixed list of 43 event tables, together with the
' control, protocol and child rows tied to those rows, and then records service 800 as applied in
' SIS_CONTROLE_SERVICO. The steps run in one function: an optional tablespace prompt, then a
' numbered loop that maps each index to a table name. For each table the loop runs a fixed block
' of shared deletes, then a block of child deletes chosen by the index, and finally the delete on
' the parent table itself. Child and protocol rows are found through subqueries on the parent
' table, so the parent rows must still exist when those statements run. Every statement goes
' through Executa with the same progress counters, and any runtime error lands in one handler that
' lets the user skip the failing statement or abort.
Imports VB = Microsoft.VisualBasic
Imports ADODB

Imports CRLib80
Imports CRLibFAD80
Imports VBLibrary

Partial Module Pack2

	''' <summary>
	''' Returns an empty string on success. It returns the tablespace message when the prompt is
	''' cancelled, or the formatted error text when the user declines to continue after a failure.
	''' Callers can test for an empty result to know the update ran to the end.
	''' </summary>
	Function fSvcPack800() As String

		Dim vmsg As New Stack(Of Integer)

		' Every runtime error below, including errors propagated from called routines, jumps to
		' TrataErro. There the user chooses between skipping the failed statement and aborting the
		' whole update.
		On Error GoTo TrataErro

		' Kept at function scope so the error handler can show the exact statement text that was
		' running when the failure happened.
		Dim sSql As String = ""
		' Describes the current step for the error message. It is reassigned for each table before
		' that table's statements run, so a failure reports which table was being purged.
		Dim sProcesso As String = ""
		Dim sTabAux As String = ""
		Dim sMensagem As String = ""

		' gIXProg starts at 0 and gTxProg at 1. The same pair is passed to every Executa call in
		' the run, together with the constant 100.
		Dim gIXProg As Integer
		Dim gTxProg As Double
		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim sNomeTabela As String = ""
		Dim iNumTabelas As Integer
		Dim sTipoAmbiente As String
		Dim iEnvioLote As Boolean
		Dim iQtDiasFolga As Integer
		Dim vTPAMB As Integer

		' Configures the progress window before any progress is reported. Global activation and
		' user interruption are switched off, and the window and process captions are set.
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 800"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With

		''Calcula o PACE
		gTxProg = 1
		gIXProg = 0
		' Shows the first progress step (gTxProg * 1, which is 1). DoEvents6 then yields so the
		' window can repaint before the long run of deletes begins.
		oProg.CR_SetProgresso("Verificação", gTxProg * 1)
		VB6Methods.DoEvents6()

		' The tablespace prompt appears only when mClasseBD is 1 and at least one of gsTSDADOS and
		' gsTSINDEX is still unset. For any other mClasseBD, or when both values are already
		' filled, execution goes straight on to the deletes.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

			sProcesso = "Solicitação Tablespaces"

			' Shown modally (first argument 1), so execution waits here until the form closes and
			' gfTSStatus holds its outcome.
			SPTablespace.Show(1, Nothing)

			' When the form reports no tablespaces, the progress window is closed here explicitly,
			' because this Return bypasses TerminaRotina. Nothing has been deleted at this point.
			If gfTSStatus = False Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If

		End If

		InicializaVariaveis(sAlt, sInc, sAP, sFP)

		'Monta o comando SQL
		For iNumTabelas = 1 To 43

			' Each index from 1 to 43 selects exactly one table in the chain below, and the same
			' index later picks that table's child-delete branch. Moving a name to another number
			' therefore means moving its branch too. Clearing the name first keeps an unmatched
			' index from silently reusing the previous table.
			sNomeTabela = ""

			' Example: index 21 sets ESO_S1200_REMUN. That table then runs the seven shared
			' deletes, the nine child deletes in its branch and the final parent delete, 17
			' statements in all. Index 3 (ESO_AFAST_TEMPORARIO) has no branch and runs 8.
			If iNumTabelas = 1 Then
				sNomeTabela = "ESO_ACID_TRABALHO"
			ElseIf iNumTabelas = 2 Then
				sNomeTabela = "ESO_CAD_TRABALHADOR"
			ElseIf iNumTabelas = 3 Then
				sNomeTabela = "ESO_AFAST_TEMPORARIO"
			ElseIf iNumTabelas = 4 Then
				sNomeTabela = "ESO_AVISO_PREVIO"
			ElseIf iNumTabelas = 5 Then
				sNomeTabela = "ESO_COND_AMB_TRAB"
			ElseIf iNumTabelas = 6 Then
				sNomeTabela = "ESO_COND_INS_PER_APOS"
			ElseIf iNumTabelas = 7 Then
				sNomeTabela = "ESO_EXCLUSAO_EVENTOS"
			ElseIf iNumTabelas = 8 Then
				sNomeTabela = "ESO_MONIT_SAU_TRAB"
			ElseIf iNumTabelas = 9 Then
				sNomeTabela = "ESO_REINTEGRACAO"
			ElseIf iNumTabelas = 10 Then
				sNomeTabela = "ESO_S1000_TAB_EMPREGADOR"
			ElseIf iNumTabelas = 11 Then
				sNomeTabela = "ESO_S1005_TAB_ESTABELECIMENTO"
			ElseIf iNumTabelas = 12 Then
				sNomeTabela = "ESO_S1010_TAB_RUBRICA"
			ElseIf iNumTabelas = 13 Then
				sNomeTabela = "ESO_S1020_TAB_LOTACAO"
			ElseIf iNumTabelas = 14 Then
				sNomeTabela = "ESO_S1030_TAB_CARGO"
			ElseIf iNumTabelas = 15 Then
				sNomeTabela = "ESO_S1035_CARR_PUB"
			ElseIf iNumTabelas = 16 Then
				sNomeTabela = "ESO_S1040_TAB_FUNCAOCC"
			ElseIf iNumTabelas = 17 Then
				sNomeTabela = "ESO_S1050_TAB_HORARIO"
			ElseIf iNumTabelas = 18 Then
				sNomeTabela = "ESO_S1060_TAB_AMB_TRABALHO"
			ElseIf iNumTabelas = 19 Then
				sNomeTabela = "ESO_S1070_TAB_PROCESSO"
			ElseIf iNumTabelas = 20 Then
				sNomeTabela = "ESO_S1080_TAB_OPERPORTUARIO"
			ElseIf iNumTabelas = 21 Then
				sNomeTabela = "ESO_S1200_REMUN"
			ElseIf iNumTabelas = 22 Then
				sNomeTabela = "ESO_S1202_RMRPPS"
			ElseIf iNumTabelas = 23 Then
				sNomeTabela = "ESO_S1207_BEN_PREV"
			ElseIf iNumTabelas = 24 Then
				sNomeTabela = "ESO_S1210_PAGTO_REND_TRAB"
			ElseIf iNumTabelas = 25 Then
				sNomeTabela = "ESO_S1250_MENSAL_AQS_PRODUCAO"
			ElseIf iNumTabelas = 26 Then
				sNomeTabela = "ESO_S1260_MENSAL_COM_PRODUCAO"
			ElseIf iNumTabelas = 27 Then
				sNomeTabela = "ESO_S1270_CAD_TRAB_AVUL_NP"
			ElseIf iNumTabelas = 28 Then
				sNomeTabela = "ESO_S1280_INFO_COMPL_PERIODIC"
			ElseIf iNumTabelas = 29 Then
				sNomeTabela = "ESO_S1298_REABERTURA_EVENTO"
			ElseIf iNumTabelas = 30 Then
				sNomeTabela = "ESO_S1299_FECHAMENTO_EVENTO"
			ElseIf iNumTabelas = 31 Then
				sNomeTabela = "ESO_S1300_CONTR_SIND_PATRON"
			ElseIf iNumTabelas = 32 Then
				sNomeTabela = "ESO_AFAST_CESSAO"
			ElseIf iNumTabelas = 33 Then
				sNomeTabela = "ESO_S2260_CONVTRABINTERM"
			ElseIf iNumTabelas = 34 Then
				sNomeTabela = "ESO_S1295_SOL_TOT_PAG"
			ElseIf iNumTabelas = 35 Then
				sNomeTabela = "ESO_S2299_REMUN"
			ElseIf iNumTabelas = 36 Then
				sNomeTabela = "ESO_S2399_REMUN"
			ElseIf iNumTabelas = 37 Then
				sNomeTabela = "ESO_S1065_TAB_EQP_PROT"
			ElseIf iNumTabelas = 38 Then
				sNomeTabela = "ESO_S2245_TREI_CAP"
			ElseIf iNumTabelas = 39 Then
				sNomeTabela = "ESO_CAD_BENEFICIARIO"
			ElseIf iNumTabelas = 40 Then
				sNomeTabela = "ESO_S2410_BENEF_PREVID"
			ElseIf iNumTabelas = 41 Then
				sNomeTabela = "ESO_S2416_BENEF_PREVID"
			ElseIf iNumTabelas = 42 Then
				sNomeTabela = "ESO_S2420_BENEF_PREVID"
			ElseIf iNumTabelas = 43 Then
				' Index 43 closes the chain and equals the loop's upper bound. Adding a table
				' means adding both a name here and a higher bound on the loop.
				sNomeTabela = "ESO_EXAME_TOX_TRAB"
			End If

			' Set before the existence check, so an error inside the check or in any statement
			' below names this table in the message.
			sProcesso = "Removendo registros de " & sNomeTabela

			' Tables missing from the database are skipped entirely. No control, protocol or child
			' rows are touched for them, and the loop moves to the next index.
			If fSeJaExisteTabela(sNomeTabela) Then

				sSql = ""
				' Removes control rows whose IDCHAVE equals the IDEVENTO of a parent row with
				' TPAMB other than 1. This and the protocol deletes that follow must run while the
				' parent rows are still present, because each subquery reads them. After the
				' parent delete at the end of the iteration they would match nothing and leave
				' those rows behind.
				sSql &= "DELETE FROM ESO_EVENTO_CONTROLE WHERE IDCHAVE IN ( "
				sSql &= "SELECT TabPai.IDEVENTO FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				' Protocol rows are reached indirectly: ESO_PROT_CONT_EVT links an IDEVENTO to a
				' CodProtControle. Every protocol row whose code appears against a matched event
				' is removed.
				sSql &= "DELETE FROM ESO_PROT_CONT WHERE CodProtControle IN ( "
				sSql &= "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
				sSql &= "INNER JOIN " & sNomeTabela & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
				sSql &= "WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				' The three occurrence tables use the same join through ESO_PROT_CONT_EVT. They
				' are therefore cleared before that link table, while the link rows still exist to
				' find them.
				sSql &= "DELETE FROM ESO_PROT_CONT_OCR_ENVIO  WHERE CodProtControle IN ("
				sSql &= "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
				sSql &= "INNER JOIN " & sNomeTabela & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
				sSql &= "WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				sSql &= "DELETE FROM ESO_PROT_CONT_OCR_EVT  WHERE CodProtControle IN ("
				sSql &= "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
				sSql &= "INNER JOIN " & sNomeTabela & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
				sSql &= "WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				sSql &= "DELETE FROM ESO_PROT_CONT_OCR_PROC WHERE CodProtControle IN ("
				sSql &= "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
				sSql &= "INNER JOIN " & sNomeTabela & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
				sSql &= "WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				' The link table goes last among the protocol tables because the four statements
				' above find their codes through it. Its own filter is by CodProtControle, so
				' every link row that shares a code with a matched event is deleted. That includes
				' link rows pointing at events in other tables.
				sSql &= "DELETE FROM ESO_PROT_CONT_EVT WHERE CodProtControle IN ("
				sSql &= "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
				sSql &= "INNER JOIN " & sNomeTabela & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
				sSql &= "WHERE TabPai.TPAMB <> 1)"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				sSql = ""
				' Emptied completely with no TPAMB filter, and this statement repeats for every
				' existing table in the loop.
				sSql &= "DELETE FROM ESO_TEMP_GRUPO1"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				' The child tables for each index follow. Most are matched to the parent on the
				' triple DataGeracao, HoraGeracao and CodEmpresa. They are deleted before the
				' parent so the EXISTS subquery can still see the parent rows with TPAMB other
				' than 1.
				If iNumTabelas = 1 Then

					sSql = ""
					' Built in the alias form DELETE TabFilho FROM table TabFilho, so the
					' correlated subquery can refer to the child row being tested as TabFilho.
					sSql &= "DELETE TabFilho FROM ESO_ACID_TRAB_PART_ATINGIDA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					' For mClasseBD 1, 3 and 4 the alias form is rewritten to a plain DELETE FROM,
					' leaving TabFilho as a table alias after the name. Example: "DELETE TabFilho
					' FROM ESO_ACID_TRAB_PART_ATINGIDA TabFilho WHERE exists (...)" becomes
					' "DELETE FROM ESO_ACID_TRAB_PART_ATINGIDA TabFilho WHERE exists (...)". The
					' search text must match the built prefix exactly, single spaces included, or
					' the Replace changes nothing.
					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					' The second child of the accident table uses the same triple match and the
					' same per-mClasseBD rewrite as the first.
					sSql &= "DELETE TabFilho FROM ESO_ACID_TRAB_AG_CAUSADOR TabFilho WHERE exists ("
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 2 Then

					' Index 2 has a single child table, ESO_CAD_TRABALHADOR_DEP, keyed by the same
					' generation date, time and company triple as its parent.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_CAD_TRABALHADOR_DEP TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 5 Then

					' Index 5 has five child tables; ESO_COND_AMB_TRAB_COD_ATIV is the only one
					' whose existence is checked first.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_AMB_TRAB_ATIV TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					'V7
					If fSeJaExisteTabela("ESO_COND_AMB_TRAB_COD_ATIV") Then
						' Runs only when the table exists, so databases without it skip the
						' statement instead of raising an error into the handler.
						sSql = ""
						sSql &= "DELETE TabFilho FROM ESO_COND_AMB_TRAB_COD_ATIV TabFilho WHERE exists ( "
						sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
						sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
						sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
						sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

						If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
							sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
						End If

						Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)
					End If

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_AMB_TRAB_EPI  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_AMB_TRAB_RESP  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_AMB_TRAB_RISCO  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 6 Then

					' Index 6 clears two risk tables, both matched on the triple against
					' ESO_COND_INS_PER_APOS.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_APOS_RISCO TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_COND_INS_PER_RISCO TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 8 Then
					' Index 8 has one child table, the exams table, matched on the triple.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_MONIT_SAU_TRAB_EXAMES TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 10 Then

					' Index 10 has one child table, matched on the triple against
					' ESO_S1000_TAB_EMPREGADOR.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1000_TAB_EMPR_SHOUSE TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 21 Then

					' Index 21 has one of the largest branches: eight child tables keyed on the
					' triple, followed by ESO_S5001_BASETRAB, which is keyed differently.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_OUTR_REM_MV TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_PROC_JUDICIAL TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					' Each child statement reads only the parent table, never a sibling child. The
					' order among these children therefore does not change which rows match.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC_ITENS TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC_ITENS_PA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC_PA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC_PLSAUOP TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1200_REMUN_REC_PLSAUOPDP TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					' Matched by receipt number rather than the triple. A child row goes when its
					' nrRecArqBase equals the nrReciboRetorno of a parent row with TPAMB other
					' than 1.
					sSql &= "DELETE TabFilho FROM ESO_S5001_BASETRAB  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 22 Then

					' Index 22 clears five triple-keyed child tables of ESO_S1202_RMRPPS.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1202_RMRPPS_PROC_JUDICIAL TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_ITENS TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_ITENS_PA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_PA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 23 Then

					' Index 23 clears five triple-keyed child tables of ESO_S1207_BEN_PREV.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_ITENS TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1207_BEN_PREV_PROC_JUDIC TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_PA TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_ITENS_P TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 24 Then

					' Index 24 clears four triple-keyed child tables, then ESO_S5002_IRRF by
					' receipt number.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1210_PAGTO_REND_TRAB_PAG TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1210_PAGTO_REND_TRAB_PAGI TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1210_PAGTO_REND_TRAB_PAGP TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S1210_PAGTO_REND_TRAB_PAGR TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					' Uses the same receipt-number match as ESO_S5001_BASETRAB: nrRecArqBase
					' against the parent's nrReciboRetorno.
					sSql &= "DELETE TabFilho FROM ESO_S5002_IRRF TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 30 Then

					' Index 30 has no triple-keyed children. It removes ESO_S5011_CSCC and
					' ESO_S5012_IRRF_CC rows whose nrRecArqBase equals the nrReciboRetorno of a
					' parent row about to be purged.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S5011_CSCC  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S5012_IRRF_CC  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 34 Then

					' Index 34 runs the same two receipt-number deletes as index 30, with
					' ESO_S1295_SOL_TOT_PAG as the parent. Rows tied to either parent's receipts
					' are removed.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S5011_CSCC  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S5012_IRRF_CC  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 35 Then

					' Index 35 follows the same shape as index 21: eight triple-keyed children of
					' ESO_S2299_REMUN, then ESO_S5001_BASETRAB by receipt number.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_OUTR_REM_MV  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_PROC_JUDICIAL  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC_ITENS  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC_ITENS_PA  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC_PA  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC_PLSAUOP  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2299_REMUN_REC_PLSAUOPDP  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					' ESO_S5001_BASETRAB is also cleared under indexes 21 and 36. Each pass
					' matches only the receipts of its own parent table.
					sSql &= "DELETE TabFilho FROM ESO_S5001_BASETRAB  TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 36 Then

					' Index 36 has six triple-keyed children, with no REC_ITENS_PA or REC_PA
					' tables in this branch, then ESO_S5001_BASETRAB by receipt number.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_OUTR_REM_MV  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_PROC_JUDICIAL  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_REC  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_REC_ITENS  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_REC_PLSAUOP  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S2399_REMUN_REC_PLSAUOPDP  TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_S5001_BASETRAB TabFilho WHERE exists ( "
					sSql &= "SELECT nrReciboRetorno FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				ElseIf iNumTabelas = 38 Then

					' The only child of index 38 is checked for existence first, so a database
					' without it simply has nothing to delete here.
					If fSeJaExisteTabela("ESO_S2245_TREI_CAP_PROF") Then
						sSql = ""
						sSql &= "DELETE TabFilho FROM ESO_S2245_TREI_CAP_PROF  TabFilho WHERE exists ( "
						sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
						sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
						sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
						sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

						If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
							sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
						End If

						Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)
					End If

				ElseIf iNumTabelas = 39 Then

					' Index 39 has one child table, matched on the triple against
					' ESO_CAD_BENEFICIARIO.
					sSql = ""
					sSql &= "DELETE TabFilho FROM ESO_CAD_BENEFICIARIO_DEP TabFilho WHERE exists ( "
					sSql &= "SELECT DataGeracao FROM " & sNomeTabela & " TabPai WHERE TabPai.TPAMB <> 1 "
					sSql &= "AND TabFilho.DataGeracao = TabPai.DataGeracao "
					sSql &= "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
					sSql &= "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

					If mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4 Then
						sSql = VB.Replace(sSql, "DELETE TabFilho FROM", "DELETE FROM")
					End If

					Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

				End If

				' The parent delete comes last in each iteration because every statement above
				' locates its rows through parent rows with TPAMB other than 1. Rows with TPAMB
				' equal to 1 stay, along with their children and protocol rows. Rows whose TPAMB
				' is NULL also stay, since NULL <> 1 is not true in SQL.
				sSql = ""
				sSql = sSql & "DELETE FROM " & sNomeTabela & " "
				sSql &= "WHERE TPAMB <> 1"

				Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

			End If

		Next

		' Removes any existing marker for version '7770' and service 800 before inserting. Running
		' the update again therefore replaces the row instead of adding a second one.
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 800"
		Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

		' The INSERT has no column list, so the values must follow the table's column order:
		' version text, service number, then the date.
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql &= " VALUES "
		sSql &= "("
		sSql &= "'7770'"
		sSql &= ",800"
		' Today's date is formatted as dd/mm/yyyy by Format6, then passed with mClasseBD to
		' CR_fFormatDataEdit. That routine's result is concatenated as the date value in the
		' statement.
		sSql &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql &= ")"
		Executa(sSql, sTabAux, gIXProg, sProcesso, gTxProg, 100)

		' Progress is set to 100 only after the marker row has been written.
		oProg.CR_SetProgresso("Setando Versão", 100)

		' Falling through to TerminaRotina keeps this empty value as the function's result.
		fSvcPack800 = "" 'sucesso

TerminaRotina:

		' Reached both on success and on abort from the handler, so the progress window is closed
		' on either path. Only the tablespace cancel earlier closes it by itself.
		oProg.CR_Termina()

		' Stops normal flow here so it does not run into the handler below.
		Exit Function

TrataErro:

		' The message carries the error number and description, the step in sProcesso and the full
		' text in sSql. Both are updated before each statement runs, so they describe the
		' statement that failed.
		sMensagem = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql

		If VB6Methods.MsgBox6(sMensagem & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Yes resumes at the statement after the failing one, so a failed delete is skipped
			' and the purge carries on. The version marker is still written at the end even if
			' some deletes failed.
			Resume Next
		Else
			' No returns the message as the result and jumps to TerminaRotina. Statements that
			' already ran are not undone by this function.
			fSvcPack800 = sMensagem
			Resume TerminaRotina
		End If

	End Function

End Module
