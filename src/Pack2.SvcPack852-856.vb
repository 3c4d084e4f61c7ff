' Five schema update steps, numbered 852 to 856, each change the database structure and then
' record themselves in SIS_CONTROLE_SERVICO under version '7770'. Each step sets up the shared
' progress window oProg. When mClasseBD is 1 and a tablespace name is missing, it asks for the
' names through SPTablespace. It then fills the ALTER TABLE delimiters with InicializaVariaveis
' and sends each statement through Executa. Tables and columns are created only after
' fSeJaExisteTabela or fSeJaExisteColuna finds them missing, so a step can be run again. Step 852
' adds no structure of its own; it runs a chain of other steps and stops at the first returned
' message, and an empty return means success.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module Pack2
	
	Public Function fSvcPack852() As String
		
		' Any runtime error in this function lands in TrataErro, including one that reaches here
		' from a chained step, and the user then chooses whether to go on.
		On Error GoTo TrataErro
		
		Dim sSql As String = ""
		Dim sProcesso As String = ""
		Dim nConta As Short
		Dim sTabAux As String = ""
		Dim sMsg As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		' One share per statement this step runs itself: the delete and the insert of its control row.
		Dim nProgress As Double
		
		' oProg is a module-level object used by every step, so its title and flags are set again
		' at the start of each one, with interruption turned off.
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #852"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Zerando o contador da barra de Progresso
		nConta = 0
		
		'Definindo percentual de progresso
		nProgress = 100 / 2
		' The first share is shown before any work is done, so the bar starts at 50 here (100 / 2
		' * 1) rather than at zero.
		oProg.CR_SetProgresso("Verificação", nProgress * 1)
		
		'Apresenta Mensagem na Barra de Status
		VB6Methods.DoEvents6()
		
		' Both tablespace names are needed only when mClasseBD is 1, because only that branch
		' appends TABLESPACE clauses. The dialog is shown modally, so the code waits for it. If
		' gfTSStatus is still False afterwards, the progress window is closed and a notice is
		' returned without recording the step.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		' Fills sInc, sAP and sFP, which open and close the column list of each ALTER TABLE. It must
		' run before any ALTER statement is built.
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' A message returned by one of these steps ends this step, and 852 is not recorded; only
		' fSvcPack761 is not checked, as its message says the menu tables are not there yet. Their
		' order here is the order they run in.
		fSvcPack852 = fSvcPack836()
		' Each call runs only while the result is still empty, so the first message wins. For
		' example, if fSvcPack836 returns text, fSvcPack642 is skipped and control jumps to
		' Rotina_Erro with that text as the result.
		If fSvcPack852 = "" Then fSvcPack852 = fSvcPack642()
		If fSvcPack852 <> "" Then GoTo Rotina_Erro
		fSvcPack761()
		' The second chain works the same way; for example, a message from fSvcPack790 skips
		' fSvcPack848 and fSvcPack850 and is returned unchanged.
		fSvcPack852 = fSvcPack789()
		If fSvcPack852 = "" Then fSvcPack852 = fSvcPack790()
		If fSvcPack852 = "" Then fSvcPack852 = fSvcPack848()
		If fSvcPack852 = "" Then fSvcPack852 = fSvcPack850()
		If fSvcPack852 <> "" Then GoTo Rotina_Erro
		
		' Any existing row for version '7770' and step 852 is deleted first, so a rerun inserts
		' its row afresh. sProcesso is not set for these two statements, so an error here reports
		' either a blank process or the tablespace request label.
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "852"
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		' The VALUES list names no columns, so it is positional: version, step number, then
		' today's date. The date is formatted as dd/mm/yyyy and turned by oLib.CR_fFormatDataEdit
		' into a literal suited to mClasseBD.
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & "," & "852"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql = sSql & ")"
		
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		' Progress is set straight to 100 rather than by adding another share.
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		' The success path clears the result and falls through the Rotina_Erro label, so the
		' progress window is closed on success and on failure alike.
		fSvcPack852 = ""
		
		'Termina a barra de Progresso
Rotina_Erro: 
		oProg.CR_Termina()
		Exit Function
		
TrataErro: 
		
		' sSql still holds the statement built last, which is the failing one when Executa raised
		' the error, so the message shows the error number, its description, the sProcesso label
		' and that SQL.
		sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		
		' Yes resumes at the statement after the one that failed, so the rest of the step still
		' runs, including its control row. No stores this message as the result and leaves through
		' Rotina_Erro.
		If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		
		fSvcPack852 = sMsg
		Resume Rotina_Erro
		Resume
		
	End Function
	
	''' <summary>
	''' Creates each of the four DASH_GRAF_*_FAVORITO tables that is missing. Each table is checked
	''' on its own, so after a partial earlier run only the absent ones are created.
	''' </summary>
	Public Function fSvcPack853() As String
		
		On Error GoTo TrataErro
		
		Dim sSql As String = ""
		Dim sProcesso As String = ""
		Dim nConta As Short
		Dim sTabAux As String = ""
		Dim sMsg As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim nProgress As Double
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #853"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Zerando o contador da barra de Progresso
		nConta = 0
		
		'Definindo percentual de progresso
		nProgress = 100 / 6
		' Six shares: the four possible CREATE TABLE statements plus the control row's delete and
		' insert, so the first share shows about 16.7.
		oProg.CR_SetProgresso("Verificação", nProgress * 1)
		
		'Apresenta Mensagem na Barra de Status
		VB6Methods.DoEvents6()
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		If Not fSeJaExisteTabela("DASH_GRAF_FAVORITO") Then
			sProcesso = "Criando DASH_GRAF_FAVORITO"
			' mTableComplemento goes between CREATE and TABLE. When mClasseBD is 1, the key index
			' is placed in gsTSINDEX and the table in gsTSDADOS, and the column list closes after
			' USING INDEX TABLESPACE, so both branches end with a single ')'.
			sSql = "CREATE " & mTableComplemento & " TABLE DASH_GRAF_FAVORITO("
			' Column definitions are joined with no comma between them. Each text from fTpDado
			' therefore has to carry its own separator before the next column or the Constraint
			' clause.
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "IDGrafico " & fTpDado(3, 0, True, 0)
			sSql = sSql & "Constraint PK_DASH_GRAF_FAVORITO "
			sSql = sSql & "Primary Key(CodPessoa, IDGrafico)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If
		
		If Not fSeJaExisteTabela("DASH_GRAF_FILTRO_FAVORITO") Then
			sProcesso = "Criando DASH_GRAF_FILTRO_FAVORITO"
			sSql = "CREATE " & mTableComplemento & " TABLE DASH_GRAF_FILTRO_FAVORITO("
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "IDGrafico " & fTpDado(3, 0, True, 0)
			sSql = sSql & "IDFiltro " & fTpDado(3, 0, True, 0)
			sSql = sSql & "Filtro1 " & fTpDado(10, 250, True, 0)
			sSql = sSql & "Filtro2 " & fTpDado(10, 250, True, 0)
			sSql = sSql & "Filtro3 " & fTpDado(10, 250, True, 0)
			sSql = sSql & "Constraint PK_DASH_GRAF_FILTRO_FAVORITO "
			' The key spans all six columns, including the three Filtro texts, so one person and
			' chart can hold many filter rows that differ only in those texts.
			sSql = sSql & "Primary Key(CodPessoa, IDGrafico, IDFiltro, Filtro1, Filtro2, Filtro3)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If
		
		If Not fSeJaExisteTabela("DASH_GRAF_CONFIG_FAVORITO") Then
			sProcesso = "Criando DASH_GRAF_CONFIG_FAVORITO"
			sSql = "CREATE " & mTableComplemento & " TABLE DASH_GRAF_CONFIG_FAVORITO("
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "IDGrafico " & fTpDado(3, 0, True, 0)
			sSql = sSql & "IDConfig " & fTpDado(3, 0, True, 0)
			sSql = sSql & "Valor " & fTpDado(10, 250, True, 0)
			sSql = sSql & "Constraint PK_DASH_GRAF_CONFIG_FAVORITO "
			sSql = sSql & "Primary Key(CodPessoa, IDGrafico, IDConfig)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If

        ' In these four tables, TipoGrafico is the only column built with False as the third
        ' fTpDado argument.
        If Not fSeJaExisteTabela("DASH_GRAF_TIPO_FAVORITO") Then
            sProcesso = "Criando DASH_GRAF_TIPO_FAVORITO"
            sSql = "CREATE " & mTableComplemento & " TABLE DASH_GRAF_TIPO_FAVORITO("
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "IDGrafico " & fTpDado(3, 0, True, 0)
            sSql = sSql & "TipoGrafico " & fTpDado(10, 30, False, 0)
            sSql = sSql & "Constraint PK_DASH_GRAF_TIPO_FAVORITO "
            sSql = sSql & "Primary Key(CodPessoa, IDGrafico)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
        End If
		
		'Verifica se o servico já foi executado para a versão
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "853"
		' The control row is written even when all four tables already existed, so the step counts
		' as run either way.
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & "," & "853"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql = sSql & ")"
		
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		fSvcPack853 = ""
		
		'Termina a barra de Progresso
Rotina_Erro: 
		oProg.CR_Termina()
		Exit Function
		
TrataErro: 
		
		sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		
		If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		
		fSvcPack853 = sMsg
		Resume Rotina_Erro
		Resume
		
	End Function
	
	''' <summary>
	''' Adds five columns to each of three requisition tables and one column to RES_PROC_SELETIVO,
	''' then records step 854.
	''' </summary>
	Public Function fSvcPack854() As String
		
		On Error GoTo TrataErro
		
		Dim sSql As String = ""
		Dim sProcesso As String = ""
		Dim nConta As Short
		Dim sTabAux As String = ""
		Dim sMsg As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim nProgress As Double
		
		Dim nContaRegistro As Short
		Dim sTabela As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #854"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Zerando o contador da barra de Progresso
		nConta = 0
		
		'Definindo percentual de progresso
		nProgress = 100 / 6
		' Six shares: the three ALTER statements from the loop, one for RES_PROC_SELETIVO, and the
		' control row's delete and insert.
		oProg.CR_SetProgresso("Verificação", nProgress * 1)
		
		'Apresenta Mensagem na Barra de Status
		VB6Methods.DoEvents6()
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		'Criando Estrutura
		sTabela = ""
		' The loop only picks the table name and the same ALTER is built on every pass; for
		' example, on pass 2 sTabela is WEB_CES_QL_REQUISICAO_PESSOAL.
		For nContaRegistro = 1 To 3
			Select Case nContaRegistro
				Case 1
					sTabela = "CES_QL_REQUISICAO_PESSOAL"
				Case 2
					sTabela = "WEB_CES_QL_REQUISICAO_PESSOAL"
				Case 3
					sTabela = "HIST_WEB_CES_QL_REQ_PESSOAL"
			End Select
			
			' Only TipoContrato is checked. A table that already has it is taken to have all five
			' columns; one that lacks it gets all five in one statement.
			If Not fSeJaExisteColuna(sTabela, "TipoContrato") Then
				sProcesso = "Alterando " & sTabela
				' sInc and sAP open the column list and sFP closes it, as InicializaVariaveis set
				' them. The last column of each ALTER in this file uses 4 as the final fTpDado
				' argument, and the earlier columns in this one use 3.
				sSql = "ALTER TABLE " & sTabela & sInc & sAP
				sSql = sSql & "TipoContrato " & fTpDado(10, 2, False, 3)
				sSql = sSql & "MotivoContrato " & fTpDado(10, 2, False, 3)
				sSql = sSql & "CodRecebimento " & fTpDado(10, 1, False, 3)
				sSql = sSql & "CodBancoPagamento " & fTpDado(10, 8, False, 3)
				sSql = sSql & "DataAdmissao " & fTpDado(8, 0, False, 4)
				sSql = sSql & sFP
				Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
			End If
		Next 
		
		' A separate ALTER outside the loop, guarded by its own column check.
		If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslRequisitos") Then
			sProcesso = "Alterando RES_PROC_SELETIVO"
			sSql = "ALTER TABLE RES_PROC_SELETIVO" & sInc & sAP
			sSql = sSql & "pslRequisitos " & fTpDado(10, 250, False, 4)
			sSql = sSql & sFP
			sSql = sSql
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If
		
		
		'Verifica se o servico já foi executado para a versão
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "854"
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & "," & "854"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql = sSql & ")"
		
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		fSvcPack854 = ""
		
		'Termina a barra de Progresso
Rotina_Erro: 
		oProg.CR_Termina()
		Exit Function
		
TrataErro: 
		
		sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		
		If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		
		fSvcPack854 = sMsg
		Resume Rotina_Erro
		Resume
		
	End Function
	
	''' <summary>
	''' Adds PendenteAprovGestor to two WEB_CPA tables, adds TipoOperacao on the first of them,
	''' creates HIST_WEB_CPA_IMAGEM_PONTO when it is missing, then records step 855.
	''' </summary>
	Public Function fSvcPack855() As String
		
		On Error GoTo TrataErro
		
		Dim sSql As String = ""
		Dim sProcesso As String = ""
		Dim nConta As Short
		Dim sTabAux As String = ""
		Dim sMsg As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim nProgress As Double
		
		Dim nContaRegistro As Short
		Dim sTabela As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #855"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Zerando o contador da barra de Progresso
		nConta = 0
		
		'Definindo percentual de progresso
		nProgress = 100 / 5
		' Five shares: the two ALTER statements from the loop, the CREATE TABLE, and the control
		' row's delete and insert, so the first share shows 20.
		oProg.CR_SetProgresso("Verificação", nProgress * 1)
		
		'Apresenta Mensagem na Barra de Status
		VB6Methods.DoEvents6()
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		'Criando Estrutura
		sTabela = ""
		For nContaRegistro = 1 To 2
			Select Case nContaRegistro
				Case 1
					sTabela = "WEB_CPA_AFD_TR3"
				Case 2
					sTabela = "WEB_CPA_IMAGEM_PONTO"
			End Select
			
			' The whole ALTER depends on PendenteAprovGestor being missing. If WEB_CPA_AFD_TR3
			' already has it, TipoOperacao is neither checked nor added, even when it is absent.
			If Not fSeJaExisteColuna(sTabela, "PendenteAprovGestor") Then
				sProcesso = "Alterando " & sTabela
				sSql = "ALTER TABLE " & sTabela & sInc & sAP
				' TipoOperacao is considered only on pass 1 and added only when missing, so both
				' columns can go into one statement. WEB_CPA_IMAGEM_PONTO gets PendenteAprovGestor
				' alone.
				If nContaRegistro = 1 Then
					If Not fSeJaExisteColuna(sTabela, "TipoOperacao") Then
						sSql = sSql & "TipoOperacao " & fTpDado(3, 0, False, 0)
					End If
				End If
				sSql = sSql & "PendenteAprovGestor " & fTpDado(3, 0, False, 4)
				sSql = sSql & sFP
				Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
			End If
		Next 
		
		If Not fSeJaExisteTabela("HIST_WEB_CPA_IMAGEM_PONTO") Then
			sProcesso = "Criando HIST_WEB_CPA_IMAGEM_PONTO"
			' The primary key covers only NroSolic and CodPessoa, so the table holds one row per
			' request number and person.
			sSql = "CREATE " & mTableComplemento & " TABLE HIST_WEB_CPA_IMAGEM_PONTO ("
			sSql = sSql & "NroSolic " & fTpDado(4, 0, True, 0)
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
			sSql = sSql & "Indice " & fTpDado(3, 0, True, 0)
			sSql = sSql & "DataMarcada " & fTpDado(8, 0, False, 0)
			sSql = sSql & "T1Entrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T1Saida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T2Entrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T2Saida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "TEEntrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "TESaida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T4Entrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T4Saida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T5Entrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T5Saida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T6Entrada " & fTpDado(10, 4, False, 0)
			sSql = sSql & "T6Saida " & fTpDado(10, 4, False, 0)
			sSql = sSql & "ESAlteradas " & fTpDado(10, 12, False, 0)
			sSql = sSql & "DataEnvio " & fTpDado(8, 0, False, 0)
			sSql = sSql & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
			sSql = sSql & "DataAprov " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Status " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Constraint PK_HWEB_CPA_IMAGEM_PONTO "
			sSql = sSql & "Primary Key(NroSolic, CodPessoa)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If
		
		'Verifica se o servico já foi executado para a versão
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "855"
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & "," & "855"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql = sSql & ")"
		
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		fSvcPack855 = ""
		
		'Termina a barra de Progresso
Rotina_Erro: 
		oProg.CR_Termina()
		Exit Function
		
TrataErro: 
		
		sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		
		If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		
		fSvcPack855 = sMsg
		Resume Rotina_Erro
		Resume
		
	End Function
	
	''' <summary>
	''' Adds the scrdscOC column to SAU_PERFIL_PROF_RESP when it is missing, then records step 856.
	''' </summary>
	Public Function fSvcPack856() As String
		
		On Error GoTo TrataErro
		
		Dim sSql As String = ""
		Dim sProcesso As String = ""
		Dim nConta As Short
		Dim sTabAux As String = ""
		Dim sMsg As String = ""
		Dim sAlt As String = ""
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim nProgress As Double
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #856"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		'Zerando o contador da barra de Progresso
		nConta = 0
		
		'Definindo percentual de progresso
		nProgress = 100 / 3
		' Three shares: the single ALTER plus the delete and insert, so the bar starts near 33.3.
		oProg.CR_SetProgresso("Verificação", nProgress * 1)
		
		'Apresenta Mensagem na Barra de Status
		VB6Methods.DoEvents6()
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' Criando estrutura
		If Not fSeJaExisteColuna("SAU_PERFIL_PROF_RESP", "scrdscOC") Then
			sProcesso = "Alterando SAU_PERFIL_PROF_RESP"
			sSql = "ALTER TABLE SAU_PERFIL_PROF_RESP" & sInc & sAP
			sSql = sSql & "scrdscOC " & fTpDado(10, 50, False, 4)
			sSql = sSql & sFP
			Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		End If
		
		
		'Verifica se o servico já foi executado para a versão
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "856"
		' Runs whether or not the column was added, so a database that already had scrdscOC is
		' still marked as having run 856.
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & "," & "856"
		sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
		sSql = sSql & ")"
		
		Call Executa(sSql, sTabAux, nConta, sProcesso, nProgress, 0)
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		fSvcPack856 = ""
		
		'Termina a barra de Progresso
Rotina_Erro: 
		oProg.CR_Termina()
		Exit Function
		
TrataErro: 
		
		sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		
		If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		
		fSvcPack856 = sMsg
		Resume Rotina_Erro
		Resume
		
	End Function
	
End Module
