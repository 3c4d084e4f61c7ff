' Brings a database schema up to a fixed set of tables by running DDL statements one at a time and
' reporting progress to the shared CRRotinas.oProg window. Several tables are dropped and then
' re-created, others are created only when missing, and one column is added to an existing table.
' Each statement is built in vSQL and then handed to a single ExecutaSQL block through a stack
' that holds the label to return to, which works like GoSub. Oracle connections must have data and
' index tablespaces before any statement is built. Access connections get an extra call per
' created table. Errors go to one handler that lets the user either skip the failed step or stop.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack1

	''' <summary>
	''' Returns an empty string when the run reaches the end, the text "Tablespaces não informadas!"
	''' when the tablespace prompt is not completed, or the formatted error message when the user
	''' stops after a failure.
	''' </summary>
	Function fSvcPack697() As String ' As String
		' Holds the number of the step label that ExecutaSQL jumps back to. Each Push is followed
		' at once by the jump, and ExecutaSQL pops it before returning, so at most one entry is on
		' the stack at any time.
		Dim PilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)
		' Every runtime error from here on, including failures of the DDL statements and the
		' Err.Raise in ExecutaSQL, goes to TrataErro, which asks the user whether to go on.
		On Error GoTo TrataErro
		' Holds the position of the CREATE prefix for the Access table-name cut. It also receives
		' the return value of CR_SetProgresso, and InStr always recomputes it before it is read
		' again.
		Dim vPosCreate As Short
		Dim vSQL As String = ""
		Dim vInc As String = ""
		Dim vProcesso As String = ""
		Dim vAP As String = ""
		Dim vFP As String = ""
		Dim vAlt As String = ""
		' nTableEnd and sTableName are used only by the Access branch in ExecutaSQL, to locate the
		' first "(" and hold the name cut out before it.
		Dim nTableEnd As Short
		Dim sTableName As String = ""
		' Counts the statements actually executed. Steps whose condition is false add nothing.
		Dim vContador As Short
		Dim vTotal As Double
		Dim vMsgErro As String = ""

		' Configures the shared progress object before the first CR_SetProgresso call. Every exit
		' path below ends with CR_Termina on this same object.
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 697"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With

		' One twelfth of 100, about 8.333, because ExecutaSQL can be reached from twelve places
		' (Push 1 to 12). Three executed statements give 3 × 8.333 = 25.
		vTotal = 100 / 12
		vContador = 0
		' The first progress value is 0, shown before any check runs.
		CRRotinas.oProg.CR_SetProgresso("Verificação", 0)
		VB6Methods.DoEvents6()

		' Only Oracle connections need tablespaces. If either the data or the index tablespace
		' name is still empty, the user is asked for both, because every CREATE below appends them
		' for Oracle.
		If (CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7) And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
			vProcesso = "Solicitação Tablespaces"
			' The argument 1 shows the form modally, so the next line runs only after the form has
			' closed.
			SPTablespace.Show(1, Nothing)
			' A False status stops the whole update before any DDL runs. The progress window is
			' closed here because this exit bypasses FimSub.
			If CRRotinas.gfTSStatus = False Then
				fSvcPack697 = "Tablespaces não informadas!"
				CRRotinas.oProg.CR_Termina()
				Exit Function
			End If
		End If

		' Step10 builds its ALTER TABLE from vInc, vAP and vFP as this call
		' leaves them, so the call must stay ahead of Step10.
		CRRotinas.InicializaVariaveis(vAlt, vInc, vAP, vFP)

		' When the table exists it is dropped so that Step1 can build it again with the column
		' list below. Existing rows are therefore discarded.
		If CRRotinas.fSeJaExisteTabela("WEB_PES_SOLICITACAO_MOVIMENTO") Then
			vProcesso = "Removendo WEB_PES_SOLICITACAO_MOVIMENTO"
			vSQL = "DROP TABLE WEB_PES_SOLICITACAO_MOVIMENTO"
			' Works like GoSub. Push 1 records that ExecutaSQL must come back to Step1 after the
			' DROP has run.
			PilhaRetorno.Push(1) : GoTo ExecutaSQL
		End If
Step1:
		' Existence is checked again rather than assumed. If the DROP failed and the user chose to
		' continue, the table still exists and the CREATE is skipped instead of failing a second
		' time.
		If Not CRRotinas.fSeJaExisteTabela("WEB_PES_SOLICITACAO_MOVIMENTO") Then
			vProcesso = "Criando WEB_PES_SOLICITACAO_MOVIMENTO"
			' No comma is added between column definitions in this code, so the separator between
			' columns has to come from the text fTpDado returns for each column.
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_PES_SOLICITACAO_MOVIMENTO "
			vSQL = vSQL & "("
			' The third argument is True for exactly the three columns named later in PRIMARY KEY.
			' This holds for every CREATE in this routine, so a new key column needs both changes.
			vSQL = vSQL & "CodSolicitante " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "CodPessoaMov " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "NroSolicitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "DataInclusao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "Justificativa1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "OrigemSolicitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "ObservacaoSolic1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "CodAprovador " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataAprovacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "ObservacaoAprov1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Situacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodEmpresaDestino " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "NroFilialDestino " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodLotacDestino " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 17, False, 0)
			vSQL = vSQL & "CodHorarioDestino " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 8, False, 0)
			vSQL = vSQL & "CodGPRSDestino " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			' The constraint clause is the last item in the list. Appending a column after it
			' would require moving the constraint.
			vSQL = vSQL & "CONSTRAINT PK_WSOLICMOV "
			vSQL = vSQL & "PRIMARY KEY(CodSolicitante, CodPessoaMov, NroSolicitacao)"
			' For Oracle the USING INDEX clause belongs to the key constraint, so it goes inside
			' the parenthesis, and the table tablespace follows the closing ")". For other
			' databases only the parenthesis is closed.
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(2) : GoTo ExecutaSQL
		End If
Step2:
		' Same drop-then-create pattern as the first table. The progress label says "Criando" even
		' for the DROP.
		If CRRotinas.fSeJaExisteTabela("WEB_REM_SOLICITACAO_RESCISAO") Then
			vProcesso = "Criando WEB_REM_SOLICITACAO_RESCISAO"
			vSQL = "DROP TABLE WEB_REM_SOLICITACAO_RESCISAO"
			PilhaRetorno.Push(3) : GoTo ExecutaSQL
		End If
Step3:
		' Because the previous step drops the table whenever it exists, this CREATE normally runs
		' on every pass, and the new table starts empty.
		If Not CRRotinas.fSeJaExisteTabela("WEB_REM_SOLICITACAO_RESCISAO") Then
			vProcesso = "Criando WEB_REM_SOLICITACAO_RESCISAO"
			' The key is CodEmpresa plus NroSolicitacao. Unlike the first table, CodSolicitante is
			' an ordinary column here, with False as the third argument.
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_REM_SOLICITACAO_RESCISAO ("
			vSQL = vSQL & "CodEmpresa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, True, 0)
			vSQL = vSQL & "NroSolicitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "DataInclusao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "CodPessoaRescisao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Justificativa1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "OrigemSolicitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodSolicitante " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "ObservacaoSolic1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoSolic4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "CodAprovador " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataAprovacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "ObservacaoAprov1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Situacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "TipoAvisoPrevio " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodCausaRescisao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 2, False, 0)
			vSQL = vSQL & "CodMotivoSaida " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "DataRescisao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "DataPagamento " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "DataInicioAviso " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "Constraint PK_WSOLICRESC "
			vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
			' Same tablespace placement as in the first CREATE: index tablespace inside the
			' parenthesis, data tablespace after it.
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(4) : GoTo ExecutaSQL
		End If
Step4:
		' No DROP step comes before this table, so an existing WEB_APROVACAO and its rows are left
		' as they are, and an older column layout is not changed.
		If Not CRRotinas.fSeJaExisteTabela("WEB_APROVACAO") Then
			vProcesso = "Criando WEB_APROVACAO"
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_APROVACAO ("
			' Rotina alone is the key, so the table can hold only one row per Rotina value. The
			' ten CodPessoa/SN pairs are fixed columns, not rows.
			vSQL = vSQL & "Rotina " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, True, 0)
			vSQL = vSQL & "Niveis " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa5 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN5 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa6 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN6 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa7 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN7 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa8 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN8 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa9 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN9 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoa10 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "SN10 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoaResp " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Habilitado " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "Constraint PK_WAPROV "
			vSQL = vSQL & "Primary Key(Rotina)"
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(5) : GoTo ExecutaSQL
		End If
Step5:
		' Also create-only, with no DROP, so existing status rows survive the update.
		If Not CRRotinas.fSeJaExisteTabela("WEB_APROVACAO_STATUS") Then
			vProcesso = "Criando WEB_APROVACAO_STATUS"
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_APROVACAO_STATUS ("
			vSQL = vSQL & "Rotina " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, True, 0)
			vSQL = vSQL & "Nivel " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, True, 0)
			vSQL = vSQL & "CodPessoaRequis " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "CodPessoaRequisitado " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "DataEnvio " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "CodPessoaAprov " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataAprov " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "Notificacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			' NroReq is defined last but is part of the five-column key, which is why True is
			' passed for it.
			vSQL = vSQL & "NroReq " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "Constraint PK_WAPROVST "
			vSQL = vSQL & "Primary Key(Rotina, Nivel, CodPessoaRequis, CodPessoaRequisitado, NroReq)"
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(6) : GoTo ExecutaSQL
		End If
Step6:
		' Drop-then-create again. The DROP is skipped when the table is missing, and the CREATE in
		' Step7 then runs.
		If CRRotinas.fSeJaExisteTabela("WEB_CES_QL_VAGA") Then
			vProcesso = "Criando WEB_CES_QL_VAGA"
			vSQL = "DROP TABLE WEB_CES_QL_VAGA"
			PilhaRetorno.Push(7) : GoTo ExecutaSQL
		End If
Step7:
		' Key is CodEmpresa plus NroVaga. CodEmpLotacao and CodEmpCargo are separate
		' three-character columns, not part of the key.
		If Not CRRotinas.fSeJaExisteTabela("WEB_CES_QL_VAGA") Then
			vProcesso = "Criando WEB_CES_QL_VAGA"
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_CES_QL_VAGA ("
			vSQL = vSQL & "CodEmpresa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, True, 0)
			vSQL = vSQL & "NroVaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "CodEmpLotacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "CodLotacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 17, False, 0)
			vSQL = vSQL & "TipoPessoa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 2, False, 0)
			vSQL = vSQL & "CodEmpCargo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "CodCargo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 8, False, 0)
			vSQL = vSQL & "NroFilial " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CompetenciaCriacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataCriacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "Descricao1Vaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Descricao2Vaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Descricao3Vaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Descricao4Vaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Observacao1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Observacao2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Observacao3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Observacao4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Desabilitada " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CompetDesabilitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataDesabilitacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "Situacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "DataAprovacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "CodAprovador " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Ocupada " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodRequisitante " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Constraint PK_WQLVAG "
			vSQL = vSQL & "Primary Key(CodEmpresa, NroVaga)"
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(8) : GoTo ExecutaSQL
		End If
Step8:
		' Drop-then-create for the requisition table. Its rows are discarded on every run in which
		' it exists.
		If CRRotinas.fSeJaExisteTabela("WEB_CES_QL_REQUISICAO_PESSOAL") Then
			vProcesso = "Criando WEB_CES_QL_REQUISICAO_PESSOAL"
			vSQL = "DROP TABLE WEB_CES_QL_REQUISICAO_PESSOAL"
			PilhaRetorno.Push(9) : GoTo ExecutaSQL
		End If
Step9:
		' The column CodRequisitado defined in this CREATE is the same name that Step10 adds to
		' CES_QL_REQUISICAO_PESSOAL.
		If Not CRRotinas.fSeJaExisteTabela("WEB_CES_QL_REQUISICAO_PESSOAL") Then
			vProcesso = "Criando WEB_CES_QL_REQUISICAO_PESSOAL"
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_CES_QL_REQUISICAO_PESSOAL ("
			vSQL = vSQL & "CodEmpresa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, True, 0)
			vSQL = vSQL & "NroRequisicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			vSQL = vSQL & "DataInclusao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "TipoRequisicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "TipoSubstituicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodPessoaSubstituido " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Justificativa1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "Justificativa4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "NroVaga " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "OrigemRequisicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodRequisitante " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Turno " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "TipoSalario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 1, False, 0)
			' Salario is the only tpFloat column in this table. Every other numeric column here
			' uses tpInteger or tpLong.
			vSQL = vSQL & "Salario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "CodHorario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 8, False, 0)
			vSQL = vSQL & "ObservacaoRequis1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoRequis2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoRequis3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoRequis4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "CodAprovador " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "DataAprovacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "ObservacaoAprov1 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov2 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov3 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "ObservacaoAprov4 " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 250, False, 0)
			vSQL = vSQL & "CodEmpProcSeletivo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "CodProcSeletivo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 8, False, 0)
			vSQL = vSQL & "Situacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "CodRequisitado " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Constraint PK_WQLREQP "
			vSQL = vSQL & "Primary Key(CodEmpresa, NroRequisicao)"
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(10) : GoTo ExecutaSQL
		End If
Step10:
		' The check is per column on CES_QL_REQUISICAO_PESSOAL, which has no WEB_ prefix, so the
		' ALTER runs once and is skipped on later runs after the column exists.
		If Not CRRotinas.fSeJaExisteColuna("CES_QL_REQUISICAO_PESSOAL", "CodRequisitado") Then
			vProcesso = "Alterando CES_QL_REQUISICAO_PESSOAL"
			' The statement text is the table name followed by vInc, vAP, the column definition
			' and vFP, all from InicializaVariaveis. The fourth argument of fTpDado is 4 here,
			' while every CREATE in this routine passes 0.
			vSQL = "ALTER TABLE CES_QL_REQUISICAO_PESSOAL" & vInc & vAP
			vSQL = vSQL & "CodRequisitado " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 4)
			vSQL = vSQL & vFP
			vSQL = vSQL
			' Push 11 makes ExecutaSQL return to Step11 and the vacation-scheduling table.
			PilhaRetorno.Push(11) : GoTo ExecutaSQL
		End If

Step11:

		' Create-only, so an existing WEB_PROGRAMACAO_FERIAS keeps its rows and columns.
		If Not CRRotinas.fSeJaExisteTabela("WEB_PROGRAMACAO_FERIAS") Then
			vProcesso = "Criando WEB_PROGRAMACAO_FERIAS"
			vSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE WEB_PROGRAMACAO_FERIAS ("
			vSQL = vSQL & "prfCodPessoa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, True, 0)
			' The key has three parts: person, start of the acquisition period, and the number of
			' the leave period. The date column prfInicPerAquisitivo is the only date passed True
			' in this routine.
			vSQL = vSQL & "prfInicPerAquisitivo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, True, 0)
			vSQL = vSQL & "prfFimPerAquisitivo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfNroPeriodoGozo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, True, 0)
			vSQL = vSQL & "prfInicUsofruicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfFimUsofruicao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfDataRetorno " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfAbonoPecuniario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "prfAdto13Salario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "prfDataPagamento " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfDiasGozados " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "prfDiasAbono " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "prfCodEmpresa " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 3, False, 0)
			vSQL = vSQL & "prfNroFilial " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "prfNroMatrExterno " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfNroRegistro " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfDiasSaldo " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "prfDiasAntecipacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "prfCompetFerias " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfTrataPAQIncompleto " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "prfCalculoCfProgramacao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpInteger, 0, False, 0)
			vSQL = vSQL & "prfDireitoApurado " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpFloat, 0, False, 0)
			vSQL = vSQL & "prfIdSelecao " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpString, 10, False, 0)
			vSQL = vSQL & "prfStatus " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfDataFimEstabilidade " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpDate, 0, False, 0)
			vSQL = vSQL & "prfAdtoSalario " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfAdtoNroParcelasDesc " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "prfAdtoCompetIniDesc " & CRRotinas.fTpDado(CRRotinas.eTpDado.tpLong, 0, False, 0)
			vSQL = vSQL & "Constraint PK_WPROGFER "
			vSQL = vSQL & "Primary Key(prfCodPessoa, prfInicPerAquisitivo, prfNroPeriodoGozo)"
			If CRRotinas.mClasseBD = CRRotinas.eClasseBD.SQLORA7 Then
				vSQL = vSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				vSQL = vSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				vSQL = vSQL & ")"
			End If
			PilhaRetorno.Push(12) : GoTo ExecutaSQL
		End If

' Reached after the last step has either run or been skipped.
Step12:

		'**** SETANDO VERSÃO DA BASE
		'************************************************************************************************************

		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

		'************************************************************************************************************

Fim:
		' The empty return is set only on this path. The early tablespace exit and the error path
		' set their own text.
		fSvcPack697 = ""
FimSub:
		' This is the shared exit. A normal run falls through to it, and TrataErro reaches it
		' through Resume FimSub, so the progress window is closed on both paths.
		CRRotinas.oProg.CR_Termina()
		Exit Function
TrataErro:
		' Includes the step label and the full statement text, so the message shows which DDL
		' failed.
		vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & vSQL
		' Yes resumes at the statement after the one that failed. When the failure was in Execute,
		' the counter still advances and the stack still jumps to the next step, so only the
		' failed step is skipped.
		If VB6Methods.MsgBox6(vMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		' No stores the message as the return value, and Resume FimSub clears the error state
		' before closing the progress window.
		fSvcPack697 = vMsgErro
		Resume FimSub

ExecutaSQL:

		' AtualizaPostgres receives the same text just before it is executed on the ADO
		' connection. Both calls see the final vSQL built by the step.
		CRRotinas.AtualizaPostgres(vSQL)
		CRRotinas.mHdlADO.Execute(vSQL)

		' Only Access databases post-process a CREATE TABLE. The table name is cut from the text
		' before the first parenthesis and passed to sSetPermiteStrNula.
		If CRRotinas.mClasseBD = CRRotinas.eClasseBD.MSACCESS Then
			vPosCreate = InStr(vSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If vPosCreate Then
				nTableEnd = InStr(vSQL, "(")
				' With a prefix of length L at position 1 and the first "(" at n, Mid takes n - 1
				' - L characters starting at L + 1. For WEB_APROVACAO, n is L + 16, so 15
				' characters " WEB_APROVACAO " are taken and Trim leaves "WEB_APROVACAO".
				sTableName = Trim(Mid(vSQL, vPosCreate + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), nTableEnd - vPosCreate - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sTableName)
			End If
		End If

		' Counts only statements that reached this point. A failed statement the user chose to
		' skip also counts, because Resume Next continues through here.
		vContador = vContador + 1

		' Progress advances by vTotal per executed statement. vTotal splits 100 across the twelve
		' possible statements, so the value stays within 100. Skipped steps add nothing, so the final count depends
		' on which tables already existed.
		vPosCreate = CRRotinas.oProg.CR_SetProgresso(vProcesso, vContador * vTotal)
		' Gives the progress window a chance to show the new value before the next statement,
		' which may take a while, runs.
		VB6Methods.DoEvents6()

		' An empty stack means ExecutaSQL was entered without a pushed return point. Error 3 is
		' the number VB uses for Return without GoSub, and it goes to TrataErro like any other
		' failure.
		If PilhaRetorno.Count = 0 Then
			Err.Raise(3)
		End If

		' Pops the step number pushed just before the jump and resumes at that label. Only 1 to 12
		' are ever pushed, so each pop matches one of these cases.
		Select Case PilhaRetorno.Pop()
			Case 1 : GoTo Step1
			Case 2 : GoTo Step2
			Case 3 : GoTo Step3
			Case 4 : GoTo Step4
			Case 5 : GoTo Step5
			Case 6 : GoTo Step6
			Case 7 : GoTo Step7
			Case 8 : GoTo Step8
			Case 9 : GoTo Step9
			Case 10 : GoTo Step10
			Case 11 : GoTo Step11
			Case 12 : GoTo Step12

			' Leaves without setting the return value or calling CR_Termina. The other exits above
			' set both.
			Case Else
				Exit Function
		End Select
	End Function
End Module
