' Schema-update steps for this service-pack module. fSvcPack836 rebuilds the e-mail send table
' EML_EMAIL_ENVIO and its HIST_ copy into a new column layout, carrying existing rows through
' temporary _T tables. fSvcPack839 creates the SAU_CUP_ tables and seeds one origin row. Both
' drive the shared progress window oProg, ask for Oracle tablespaces when they are not yet set,
' build DDL through fTpDado with eTipoDado codes, and finish by recording their number in
' SIS_CONTROLE_SERVICO. Errors show the message, step and SQL, then either resume at the next
' statement or return that text; fChecaCampoInsert turns a field value into an SQL literal by
' type.
Imports ADODB
Imports CRLib80.CRFuncoes
Imports CRProg80.CRProgresso
Imports VBLibrary

Partial Module Pack2
	' fTpDado type codes, also used by Pack2.SvcPack783_793-795_797 and Pack2.SvcPack866-869 and by fChecaCampoInsert below.
	Private Enum eTipoDado
		''' <summary>
		''' Several names share a value: Numerico is the same code as eInteiro (3), Inteiro as
		''' eInteiroLongo (4) and Caracter as eString (10), so a Select Case on either name matches
		''' both.
		''' </summary>
		eBinario = 1
		eInteiro = 3
		Numerico = 3
		eInteiroLongo = 4
		Inteiro = 4
		eMoeda = 6
		eReal = 7
		eData = 8
		eString = 10
		Caracter = 10
	End Enum


	''' <summary>
	''' Returns an empty string on success or an error text on refusal or abort; the caller treats
	''' any non-empty result as a failed step.
	''' </summary>
	Public Function fSvcPack836() As String
		''************************************************
		''* número 836
		''* descrição Tabela Mensagens não enviadas
		''* versao '7770'
		''************************************************
		On Error GoTo ErrorHandler
		Dim SQL As String = ""
		Dim sProcesso As String = ""
		Dim sErro As String = ""
		Dim sReferencia As String = ""
		Dim sHistorico As String = ""
		Dim RsTemp As Recordset
		Dim RsTemp2 As Recordset
		Dim iCont As Short
		Dim dPerc As Double
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim sTabela As String = ""
		Dim Tabela_Created As Boolean

		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 836"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' The progress bar is split into 14 equal steps; iCont and dPerc are handed to Executa
		' with each statement.
		dPerc = 100 / 14
		iCont = 0
		oProg.CR_SetProgresso("Verificação", dPerc)
		VB6Methods.DoEvents6()
		If mClasseBD = eClasseBD.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			' Oracle DDL appends both tablespaces, so they must be known before any table is
			' created. On refusal the step closes the progress window and returns the message.
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack836 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		' Called with four empty strings passed by reference, which InicializaVariaveis may fill;
		' they are not read again in this method.
		InicializaVariaveis(sAlt, sInc, sAP, sFP)


		Tabela_Created = False
		'17.06.2020
		If fSeJaExisteColuna("EML_EMAIL_ENVIO", "eeeConteudo1") Then
			If Not fSeJaExisteColuna("EML_EMAIL_ENVIO", "eeeCodAssinatura") Then
				fSvcPack836 = fSvcPack875()
				If fSvcPack836 <> "" Then GoTo ROTINA_SAIDA
			End If
			GoTo ROTINA_SAIDA
		Else
			'19.05.17
			' rename tabelas para evitar erro, veio com update 2.1 e não 2.0, pode ter o erro máximo de campo em tabela postgres
			sTabela = "EML_EMAIL_ENVIO_T"
			' Leftover _T tables are dropped first, so the later existence checks on
			' EML_EMAIL_ENVIO_T only see tables created in this run.
			If fSeJaExisteTabela(sTabela) Then
				SQL = "DROP TABLE " & sTabela
				RsTemp = mHdlADO.Execute(SQL, , 0)
			End If
			sTabela = "HIST_EML_EMAIL_ENVIO_T"
			If fSeJaExisteTabela(sTabela) Then
				SQL = "DROP TABLE " & sTabela
				RsTemp = mHdlADO.Execute(SQL, , 0)
			End If
			sTabela = ""


			' The old layout (eeeConteudo) is replaced. If either table holds rows, Tabela_Created
			' is set and the empty _T copies are created first. Otherwise control falls straight
			' into ReCreate_Tabelas, which drops the empty originals so they are recreated below.
			If fSeJaExisteColuna("EML_EMAIL_ENVIO", "eeeConteudo") Then
				SQL = "SELECT * FROM EML_EMAIL_ENVIO "
				RsTemp = mHdlADO.Execute(SQL, , 0)
				If Not RsTemp.EOF Then Tabela_Created = True
				SQL = "SELECT * FROM HIST_EML_EMAIL_ENVIO "
				RsTemp2 = mHdlADO.Execute(SQL, , 0)
				If Not RsTemp2.EOF Then Tabela_Created = True
				' Rows found: create EML_EMAIL_ENVIO_T and HIST_EML_EMAIL_ENVIO_T first, then come
				' back to ReCreate_Tabelas (through the GoTo after the loop) to copy rows into
				' them and drop the originals.
				If Tabela_Created Then GoTo Cria_Tabelas

ReCreate_Tabelas:
				' sHistorico is prefixed to the error text in ErrorHandler, so a failure shows it
				' came from this copy section.
				sHistorico = "insters 836"
				' 18.06.2020
				If Not RsTemp.EOF Then
					'habilitar tabela antiga para funcionar no insert e re-criar nova
					SQL = "INSERT INTO EML_EMAIL_ENVIO_T select * from EML_EMAIL_ENVIO"
					Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
				End If
				SQL = "DROP TABLE EML_EMAIL_ENVIO"
				Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
				'
				If Not RsTemp2.EOF Then
					SQL = "INSERT INTO HIST_EML_EMAIL_ENVIO_T select * from HIST_EML_EMAIL_ENVIO"
					Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
				End If
				SQL = "DROP TABLE HIST_EML_EMAIL_ENVIO"
				Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
			End If
		End If
		'
Cria_Tabelas:
		' Runs once for the main table and once for its HIST_ copy. Example: ract = 2 with
		' Tabela_Created True gives "HIST_EML_EMAIL_ENVIO_T", and with it False gives
		' "HIST_EML_EMAIL_ENVIO".
		For ract As Short = 1 To 2
			sTabela = If(ract = 2, "HIST_", "") & "EML_EMAIL_ENVIO" & If(Tabela_Created, "_T", "")
			' The check makes this block do nothing for a table that already exists, so re-running
			' the service does not fail on CREATE.
			If Not fSeJaExisteTabela(sTabela) Then
				sProcesso = "Criando " & sTabela
				SQL = "CREATE " & mTableComplemento & " TABLE " & sTabela & "("
				SQL = SQL & "eeeID " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
				SQL = SQL & "eeecodEmp " & fTpDado(eTipoDado.eString, 3, True)
				SQL = SQL & "eeeNroFil " & fTpDado(eTipoDado.eInteiro, 0, True)
				SQL = SQL & "eeedtInc " & fTpDado(eTipoDado.eData, 0, True)
				SQL = SQL & "eeedtEnvio " & fTpDado(eTipoDado.eData, 0, False)
				SQL = SQL & "eeedtRecebido " & fTpDado(eTipoDado.eData, 0, False)
				SQL = SQL & "eeeOrigem " & fTpDado(eTipoDado.eInteiro, 0, False)
				SQL = SQL & "eeeSmtp " & fTpDado(eTipoDado.eString, 250, False) ' new 26.05
				SQL = SQL & "eeeSmtpPass " & fTpDado(eTipoDado.eString, 70, False)
				SQL = SQL & "eeePort " & fTpDado(eTipoDado.eInteiroLongo, 0, True) 'new
				SQL = SQL & "eeeSsl " & fTpDado(eTipoDado.eInteiro, 0, True) 'new
				SQL = SQL & "eeeRemetente " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeRemetenteNome " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeDestinatario " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeCopiaCarbono " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeCopiaCarbonoOculto " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeAssunto " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeConteudo1 " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeConteudo2 " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeConteudo3 " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeConteudo4 " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeAnexos " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeUsuario " & fTpDado(eTipoDado.eString, 70, False)
				SQL = SQL & "eeeEstacao " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
				SQL = SQL & "eeeRetorno " & fTpDado(eTipoDado.eString, 250, False)
				SQL = SQL & "eeeStatus " & fTpDado(eTipoDado.eInteiro, 0, False)
				' eeeCodAssinatura is added to the new table only when the table being checked
				' already has that column, so copying rows with SELECT * keeps matching column
				' counts.
				If fSeJaExisteColuna("EML_EMAIL_ENVIO" & If(Tabela_Created, "", "_T"), "eeeCodAssinatura") Then
					SQL = SQL & "eeeCodAssinatura " & fTpDado(eTipoDado.eInteiroLongo, 0, False, 4) ' novo default por causa do replace
					SQL = SQL & " "
				End If
				' Column definitions end with the separator fTpDado writes, so the constraint is
				' appended directly. The constraint name is built from the table name, so the _T
				' and final tables get different names.
				SQL = SQL & "Constraint PK_" & sTabela & " "
				SQL = SQL & "Primary Key(eeeID, eeedtInc, eeeEstacao)"
				If mClasseBD = eClasseBD.eOracle Then
					SQL = SQL & " USING INDEX TABLESPACE " & gsTSINDEX
					SQL = SQL & ") TABLESPACE " & gsTSDADOS
				Else
					SQL = SQL & ")"
				End If
				Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
			End If
		Next

		' Second pass. Clearing the flag first means that after ReCreate_Tabelas the loop above
		' creates the final tables without the _T suffix, and this jump is not taken again.
		If Tabela_Created Then    '18.06.2020 Retornar valores das tabelas originais para tabelas novas criadas
			Tabela_Created = False
			GoTo ReCreate_Tabelas
		End If

		' 18.06.2020
		If fSeJaExisteTabela("EML_EMAIL_ENVIO_T") Then
			SQL = "SELECT * FROM EML_EMAIL_ENVIO_T "
			RsTemp = mHdlADO.Execute(SQL, , 0)
			sHistorico = "insters 836 "
			SQL = "SELECT * FROM EML_EMAIL_ENVIO "
			RsTemp2 = mHdlADO.Execute(SQL, , 0)
			'habilitar a tabela nova antes de dar o insert
			If Not RsTemp.EOF Then
				' Both column counts go into the error prefix, so a failing INSERT ... SELECT *
				' shows whether the two layouts differ.
				sHistorico = sHistorico & " _T.Fields.Count: " & RsTemp.Fields.Count _
					& " EML.Fields.Count: " & RsTemp2.Fields.Count & " "
				SQL = "INSERT INTO EML_EMAIL_ENVIO select * from EML_EMAIL_ENVIO_T"
				Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
			End If
			SQL = "SELECT * FROM HIST_EML_EMAIL_ENVIO_T "
			RsTemp2 = mHdlADO.Execute(SQL, , 0)
			If Not RsTemp2.EOF Then
				SQL = "INSERT INTO HIST_EML_EMAIL_ENVIO select * from HIST_EML_EMAIL_ENVIO_T"
				Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
			End If
			' habilitar tabela nova antes de dar delete
			SQL = "DROP TABLE EML_EMAIL_ENVIO_T"
			Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
			SQL = "DROP TABLE HIST_EML_EMAIL_ENVIO_T"
			Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)


		End If

		'
		SQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 836"
		Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
		SQL = "INSERT INTO SIS_CONTROLE_SERVICO"
		SQL = SQL & " VALUES "
		SQL = SQL & "("
		SQL = SQL & "'7770'"
		SQL = SQL & ",836"
		' Today's date is formatted as dd/mm/yyyy, then converted by CR_fFormatDataEdit into the
		' date literal form for the current database class.
		SQL = SQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
		SQL = SQL & ")"
		Call Executa(SQL, sErro, iCont, sProcesso, dPerc, 0)
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack836 = ""
ROTINA_SAIDA:
		oProg.CR_Termina()
		Exit Function

ErrorHandler:
		' The message combines the error number, the sHistorico prefix, the description, the step
		' name and the SQL being run, so the user can decide whether to go on.
		sReferencia = "(" & Err.Number & ")-" & sHistorico & Err.Description & vbNewLine _
			& "Processo: " & sProcesso & vbNewLine & SQL
		If VB6Methods.MsgBox6(sReferencia & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Yes continues with the statement after the failing one, so a failed CREATE or INSERT
			' is skipped rather than retried.
			Resume Next
		Else
			fSvcPack836 = sReferencia
			Resume ROTINA_SAIDA
		End If
		Exit Function
	End Function

	''' <summary>
	''' Builds the text of one value for an INSERT. An empty string becomes NULL for integer, money,
	''' real and string types. Money and real values are passed through CR_fDesformatVlr, strings go
	''' through CR_fCheckTexto and are wrapped in quotes, and other types (date, binary) are
	''' returned unchanged. Example: ("", eInteiro) gives "NULL" and ("12", eInteiroLongo) gives
	''' "12".
	''' </summary>
	Private Function fChecaCampoInsert(ByVal pCampo As String, ByVal pTipo As Short) As String
		On Error Resume Next   ' Erro handler sendo do processo chamador
		If VB6VariantMethods.IsNull6(pCampo) Then
			fChecaCampoInsert = "NULL"
			Exit Function
		End If
		Select Case pTipo
			' eInteiro and eInteiroLongo also cover the aliases Numerico and Inteiro, since they
			' share the same values.
			Case eTipoDado.eInteiro, eTipoDado.eInteiroLongo
				If pCampo = "" Then
					fChecaCampoInsert = "NULL"
				Else
					fChecaCampoInsert = pCampo
				End If
			Case eTipoDado.eMoeda, eTipoDado.eReal
				If pCampo = "" Then
					fChecaCampoInsert = "NULL"
				Else
					fChecaCampoInsert = oLib.CR_fDesformatVlr(pCampo)
				End If
			Case eTipoDado.eString
				If pCampo = "" Then
					fChecaCampoInsert = "NULL"
				Else
					fChecaCampoInsert = "'" & oLib.CR_fCheckTexto(pCampo) & "'"
				End If
			Case Else
				fChecaCampoInsert = pCampo
		End Select
	End Function

	''' <summary>
	''' Keeps the JIT from inlining or optimizing this method.
	''' </summary>
	<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
	Public Function fSvcPack839() As String
		''************************************************
		''* número 839
		''* descrição Tabelas anexos auxiliares CUP
		''* versao '7770'
		''************************************************
		'empilhar processo
		Dim stkProcs As New System.Collections.Generic.Stack(Of Integer)

		On Error GoTo ErrorHandler
		Dim sCmd As String = ""
		Dim sProcesso As String = ""
		Dim iCont As Short
		Dim dPerc As Double
		Dim sTabela As String = ""
		Dim iPosIni, iPos As Short
		Dim sReferencia As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""

		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #839"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		iCont = 0
		' There are 11 possible statements (eight CREATEs, the seed insert, and the delete and
		' insert on SIS_CONTROLE_SERVICO), so a full run reaches 11 × 100/11 = 100 percent.
		dPerc = 100 / 11
		oProg.CR_SetProgresso("Verificação", dPerc)
		VB6Methods.DoEvents6()
		' On Oracle, the DDL below appends both tablespaces, so they are requested before any
		' table is created; on refusal the step closes the progress window and returns the
		' message.
		If mClasseBD = eClasseBD.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack839 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		InicializaVariaveis(sAlt, sInc, sAP, sFP)
		' cabeçalho
		If Not fSeJaExisteTabela("SAU_CUP_ACAO") Then
			sProcesso = "Criando SAU_CUP_ACAO"
			sCmd = "CREATE " & mTableComplemento & " TABLE  SAU_CUP_ACAO ("
			' Colunas negocio
			sCmd = sCmd & "CodEmpresa " & fTpDado(eTipoDado.eString, 3, True)
			sCmd = sCmd & "CodCUP " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "NroControle " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "Conclusao " & fTpDado(eTipoDado.eData, 0, False)
			sCmd = sCmd & "Status " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "Obs1 " & fTpDado(eTipoDado.eString, 250, False)
			sCmd = sCmd & "Obs2 " & fTpDado(eTipoDado.eString, 250, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_ACAO "
			sCmd = sCmd & "Primary Key(CodEmpresa,CodCUP,NroControle)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(1)
			GoTo ExecutaSQL
		End If
LProc1:     'cabeçalho
		If Not fSeJaExisteTabela("SAU_CUP_CADASTRO") Then
			sProcesso = "Criando SAU_CUP_CADASTRO"
			sCmd = "CREATE " & mTableComplemento & " TABLE  SAU_CUP_CADASTRO ("
			' Colunas negocio
			sCmd = sCmd & "CodEmpresa " & fTpDado(eTipoDado.eString, 3, True)
			sCmd = sCmd & "CodCUP " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "Nome " & fTpDado(eTipoDado.eString, 100, False)
			sCmd = sCmd & "NroFilial " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "CodTime " & fTpDado(eTipoDado.eString, 17, False)
			sCmd = sCmd & "CodLotacao " & fTpDado(eTipoDado.eString, 17, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_CADASTRO "
			sCmd = sCmd & "Primary Key(CodEmpresa,CodCUP)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(2)
			GoTo ExecutaSQL
		End If
LProc2:     'cabeçalho
		' The seed row is tied to creating the table. When SAU_CUP_ORIGEM already exists, the jump
		' to LProc4 skips the insert, so re-running never duplicates key 1.
		If Not fSeJaExisteTabela("SAU_CUP_ORIGEM") Then
			sProcesso = "Criando SAU_CUP_ORIGEM"
			sCmd = "CREATE " & mTableComplemento & " TABLE  SAU_CUP_ORIGEM ("
			' Colunas negocio
			sCmd = sCmd & "Codigo " & fTpDado(eTipoDado.eInteiro, 0, True)
			sCmd = sCmd & "Descricao " & fTpDado(eTipoDado.eString, 100, False)
			sCmd = sCmd & "Habilitado " & fTpDado(eTipoDado.eInteiro, 0, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_ORIGEM "
			sCmd = sCmd & "Primary Key(Codigo)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(3)
			GoTo ExecutaSQL
		Else
			GoTo LProc4
		End If
' Reached only by popping 3 after SAU_CUP_ORIGEM was created. Pushing 4 makes the insert return to
' LProc4.
LProc3:
		sCmd = "Insert into SAU_CUP_ORIGEM values (1,'Pirâmide de Segurança',0)"
		stkProcs.Push(4)
		GoTo ExecutaSQL
LProc4:
		If Not fSeJaExisteTabela("SAU_CUP_TIPOPLANO") Then
			sProcesso = "Criando SAU_CUP_TIPOPLANO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CUP_TIPOPLANO ("
			' Colunas negocio
			sCmd = sCmd & "Codigo " & fTpDado(eTipoDado.eInteiro, 0, True)
			sCmd = sCmd & "Descricao " & fTpDado(eTipoDado.eString, 100, False)
			sCmd = sCmd & "Habilitado " & fTpDado(eTipoDado.eInteiro, 0, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_TIPOPL "
			sCmd = sCmd & "Primary Key(Codigo)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(5)
			GoTo ExecutaSQL
		End If
		'
LProc5:
		If Not fSeJaExisteTabela("SAU_CUP_RESP") Then
			sProcesso = "Criando SAU_CUP_RESP"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CUP_RESP ("
			' Colunas negocio
			sCmd = sCmd & "Codigo " & fTpDado(eTipoDado.eInteiro, 0, True)
			sCmd = sCmd & "Descricao " & fTpDado(eTipoDado.eString, 100, False)
			sCmd = sCmd & "Habilitado " & fTpDado(eTipoDado.eInteiro, 0, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_RESP "
			sCmd = sCmd & "Primary Key(Codigo)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(6)
			GoTo ExecutaSQL
		End If
		'
LProc6:
		If Not fSeJaExisteTabela("SAU_CUP_DET") Then
			sProcesso = "Criando SAU_CUP_DET"
			sCmd = "CREATE " & mTableComplemento & " TABLE  SAU_CUP_DET ("
			' Colunas negocio
			sCmd = sCmd & "CodEmpresa " & fTpDado(eTipoDado.eString, 3, True)
			sCmd = sCmd & "CodCUP " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "NroControle " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "CodPesEmitente " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "CodTipoPlano " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "CodOrigem " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "CodResp " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "DataCad " & fTpDado(eTipoDado.eData, 0, False)
			sCmd = sCmd & "PrazoExec " & fTpDado(eTipoDado.eData, 0, False)
			sCmd = sCmd & "CodPesResponsavel " & fTpDado(eTipoDado.eInteiroLongo, 0, False)
			sCmd = sCmd & "AcaoRealizar1 " & fTpDado(eTipoDado.eString, 250, False)
			sCmd = sCmd & "AcaoRealizar2 " & fTpDado(eTipoDado.eString, 250, False)
			sCmd = sCmd & "justificativa " & fTpDado(eTipoDado.eString, 250, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_DET "
			sCmd = sCmd & "Primary Key(CodEmpresa,CodCUP,NroControle)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(7)
			GoTo ExecutaSQL
		End If
LProc7:
		If Not fSeJaExisteTabela("SAU_CUP_ANEXO") Then
			sProcesso = "Criando SAU_CUP_ANEXO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CUP_ANEXO ("
			' Colunas negocio
			sCmd = sCmd & "ChavePrincipal " & fTpDado(eTipoDado.eString, 50, True)
			sCmd = sCmd & "CodEmpresa " & fTpDado(eTipoDado.eString, 3, False)
			sCmd = sCmd & "CodCUP " & fTpDado(eTipoDado.eInteiroLongo, 0, True)
			sCmd = sCmd & "NroControle " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "Sequencial " & fTpDado(eTipoDado.eInteiro, 0, False)
			sCmd = sCmd & "NomeArquivo " & fTpDado(eTipoDado.eString, 30, False)
			sCmd = sCmd & "ExtArquivo " & fTpDado(eTipoDado.eString, 10, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_ANEXO "
			sCmd = sCmd & "Primary Key(ChavePrincipal)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(8)
			GoTo ExecutaSQL
		End If

LProc8: 'cabeçalho
		If Not fSeJaExisteTabela("SAU_CUP_ARQUIVO") Then
			sProcesso = "Criando SAU_CUP_ARQUIVO"
			sCmd = "CREATE " & mTableComplemento & " TABLE SAU_CUP_ARQUIVO ("
			' Colunas negocio
			sCmd = sCmd & "ChavePrincipal " & fTpDado(eTipoDado.eString, 50, True)
			sCmd = sCmd & "Arquivo " & fTpDado(eTipoDado.eBinario, 0, False)
			'' Chave primaria
			sCmd = sCmd & "Constraint PK_CUP_ARQ "
			sCmd = sCmd & "Primary Key(ChavePrincipal)"
			If mClasseBD = eClasseBD.eOracle Then
				sCmd = sCmd & " USING INDEX TABLESPACE " & gsTSINDEX
				sCmd = sCmd & ") TABLESPACE " & gsTSDADOS
			Else
				sCmd = sCmd & ")"
			End If
			stkProcs.Push(9)
			GoTo ExecutaSQL
		End If

' The delete and insert on SIS_CONTROLE_SERVICO run as two separate steps through the same stack,
' with return points 10 and 11.
LProc9:
		sCmd = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 839"
		stkProcs.Push(10)
		GoTo ExecutaSQL
LProc10:
		sCmd = "INSERT INTO SIS_CONTROLE_SERVICO"
		sCmd = sCmd & " VALUES "
		sCmd = sCmd & "("
		sCmd = sCmd & "'7770'"
		sCmd = sCmd & ",839"
		sCmd = sCmd & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
		sCmd = sCmd & ")"
		' No GoTo is needed here: execution falls into ExecutaSQL, and popping 11 leads to
		' LProc11.
		stkProcs.Push(11)
' Shared call point; every step reaches ValidaSQL through here.
ExecutaSQL:
		GoTo ValidaSQL
LProc11:
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack839 = ""
ROTINA_SAIDA:
		oProg.CR_Termina()
		Exit Function

' The error text includes the step name and sCmd. Answering Yes resumes after the failing
' statement; answering No returns the text through ROTINA_SAIDA.
ErrorHandler:
		sReferencia = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
			& "Processo: " & sProcesso & vbNewLine & sCmd
		If VB6Methods.MsgBox6(sReferencia & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		Else
			fSvcPack839 = sReferencia
			Resume ROTINA_SAIDA
		End If
		Exit Function

' Placed after ErrorHandler so normal flow never falls into it; it is entered only by the jump
' from ExecutaSQL.
ValidaSQL:

		' AtualizaPostgres is given the statement before it is executed; sCmd is passed by default
		' reference, so any change it makes is what gets run.
		AtualizaPostgres(sCmd)

		mHdlADO.Execute(sCmd)
		' For Access only, the table name is cut out of a CREATE statement: it is the text between
		' the "CREATE … TABLE" prefix and the first "(", trimmed (for example SAU_CUP_ACAO). That
		' name is passed to sSetPermiteStrNula. INSERT and DELETE statements do not match, so they
		' are skipped.
		If mClasseBD = eClasseBD.eAccess Then
			iPosIni = InStr(sCmd, "CREATE " & mTableComplemento & " TABLE")
			If iPosIni Then
				iPos = InStr(sCmd, "(")
				sTabela = Trim(Mid(sCmd, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPos - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(sTabela)
			End If
		End If


		iCont = iCont + 1
		' iPosIni is reused only to receive the return value of CR_SetProgresso; its earlier value
		' is no longer needed.
		iPosIni = oProg.CR_SetProgresso(sProcesso, iCont * dPerc)

		VB6Methods.DoEvents6()

		' An empty stack means ValidaSQL was reached without a pushed return point, so error 3 is
		' raised and handled by ErrorHandler.
		If stkProcs.Count = 0 Then
			Err.Raise(3)
		End If
		' Each popped number maps one-to-one to the label of the next step, so the push values and
		' these cases must be changed together.
		Select Case stkProcs.Pop
			Case 1
				GoTo LProc1
			Case 2
				GoTo LProc2
			Case 3
				GoTo LProc3
			Case 4
				GoTo LProc4
			Case 5
				GoTo LProc5
			Case 6
				GoTo LProc6
			Case 7
				GoTo LProc7
			Case 8
				GoTo LProc8
			Case 9
				GoTo LProc9
			Case 10
				GoTo LProc10
			Case 11
				GoTo LProc11
		End Select
	End Function

	End Module
