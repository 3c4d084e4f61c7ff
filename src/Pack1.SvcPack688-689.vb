' Two schema-update steps each run a fixed sequence of DDL statements on the ADO connection while
' driving the oProg progress window. Each returns an empty string on success or an error text
' otherwise. A step builds one statement in sSql, pushes a return code onto a local stack and
' jumps to a shared block. That block runs the statement, advances progress and pops the code to
' resume at the next step, imitating GoSub and Return. When mClasseBD is 1 the tablespace names
' must be known first, and one error handler lets the user skip a failing statement or abort.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Module Pack1
	
	
	''' <summary>
	''' Changes the column CodTPConhen in CRL_CONHEC_ESPECIF only when that column is already
	''' present; a database without it goes straight to the version step.
	''' </summary>
	Public Function fSvcPack688() As String
		' Holds return codes for the shared SQL block; each push must be matched by exactly one
		' pop there.
		Dim GoSubStack As New Stack(Of Integer)
		On Error GoTo Erro_Pack1_688
		Dim sSql As String = ""
		Dim nPosI As Short
		Dim sNomeTab As String = ""
		Dim nPosF As Short
		Dim sProcesso As String = ""
		Dim sMsgErro As String = ""
		Dim nNumRegs As Short
		Dim nPercent As Double
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sAlt As String = ""
		Dim sFP As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 688"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With 
		
		' With a single step worth the full 100 percent, the bar is already full at the
		' verification stage.
		nPercent = 100
		nNumRegs = 0
		
		oProg.CR_SetProgresso("Verificação", nPercent * 1)
		VB6Methods.DoEvents6()
		
		' Tablespace names are only needed for mClasseBD 1; the modal SPTablespace dialog must set
		' gfTSStatus, and if it stays false the update ends without touching the schema.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack688 = "Tablespaces não informadas!"
				GoTo SAIDA
			End If
		End If
		
		' Fills the four clause fragments by reference; sAlt, sAP and sFP are spliced around the
		' column definition below.
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		If (fSeJaExisteColuna("CRL_CONHEC_ESPECIF", "CodTPConhen")) Then
			sProcesso = "Alterando CRL_CONHEC_ESPECIF"
			sSql = "ALTER TABLE CRL_CONHEC_ESPECIF" & sAlt & sAP
			sSql = sSql & "CodTPConhen " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			GoSubStack.Push(1)
			GoTo SQL_Alter
		End If
		
Inicializa_Versao: 
		
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		
		fSvcPack688 = ""
		
' Success, missing tablespaces and an aborted error all end here, so the progress window is closed
' on each of those paths.
SAIDA: 
		
		oProg.CR_Termina()
		Exit Function
		
Erro_Pack1_688: 
		' Yes resumes at the statement after the one that failed, so that statement is skipped and
		' the sequence goes on; No returns the message to the caller.
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
		If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			'UPGRADE_WARNING: Resume Next statement applies to entire function and may require additional changes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			Resume Next
		End If
		fSvcPack688 = sMsgErro
		'UPGRADE_WARNING: Resume statement changes behaviour when used outside Err Handler. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="comment_resume"'
		Resume SAIDA
		
SQL_Alter: 
		
		' The statement is handed to AtualizaPostgres first and then executed on mHdlADO.
		Call AtualizaPostgres(sSql)
		'UPGRADE_WARNING: Connection method mHdlADO.Execute has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		mHdlADO.Execute(sSql)
		
		' Only a CREATE statement yields a table name: the name sits between the prefix and the
		' first "(". For a prefix of length 20 found at position 1 and "(" at 32, Mid starts at 21
		' and takes 32-1-20 = 11 characters, and Trim removes the spaces. An ALTER or DROP gives
		' InStr 0 and is skipped.
		If mClasseBD = 0 Then
			nPosI = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
			If nPosI Then
				nPosF = InStr(sSql, "(")
				sNomeTab = Trim(Mid(sSql, nPosI + Len("CREATE " & mTableComplemento & " TABLE"), nPosF - nPosI - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTab)
			End If
		End If
		' Progress is nNumRegs times nPercent, so it grows by one share per executed statement;
		' nPosI is reused only to receive the return value.
		nNumRegs = nNumRegs + 1
		nPosI = oProg.CR_SetProgresso(sProcesso, nNumRegs * nPercent)
		VB6Methods.DoEvents6()
		
		' An empty stack means the block was entered without a pushed code; raising error 3 sends
		' control to the error handler instead of running off the end.
		If GoSubStack.Count = 0 Then Err.Raise(3)
		Select Case GoSubStack.Pop()
			Case 1
				GoTo Inicializa_Versao
		End Select
	End Function
	
	
	''' <summary>
	''' Drops and recreates CST_INTEGCONSIGNADO_HEADER and CST_INTEGCONSIGNADO, so any rows they
	''' held are lost on each run.
	''' </summary>
	Public Function fSvcPack689() As String
		Dim GoSubStack As New Stack(Of Integer)
		On Error GoTo Erro_Pack1_689
		Dim sSql As String = ""
		Dim nPosI As Short
		Dim sNomeTab As String = ""
		Dim nPosF As Short
		Dim sProcesso As String = ""
		Dim sMsgErro As String = ""
		Dim nNumRegs As Short
		Dim nPercent As Double
		Dim sInc As String = ""
		Dim sAP As String = ""
		Dim sAlt As String = ""
		Dim sFP As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 689"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With 
		
		' Four shares of 25 percent: a run with both drops and both creates ends at 100, while a
		' fresh database runs only the two creates and ends at 50.
		nPercent = 100 / 4
		nNumRegs = 0
		
		oProg.CR_SetProgresso("Verificação", nPercent * 1)
		VB6Methods.DoEvents6()
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack689 = "Tablespaces não informadas!"
				GoTo SAIDA
			End If
		End If
		
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		If fSeJaExisteTabela("CST_INTEGCONSIGNADO_HEADER") Then
			sProcesso = "Removendo CST_INTEGCONSIGNADO_HEADER"
			sSql = "DROP TABLE CST_INTEGCONSIGNADO_HEADER"
			GoSubStack.Push(1)
			GoTo SQL_Drop
		End If
		
Cria_Tabela_CST_INTEGCONSIGNADO_HEADER: 
		' Existence is checked again after the drop, so if the drop failed and the user chose to
		' continue, the create is skipped.
		If Not (fSeJaExisteTabela("CST_INTEGCONSIGNADO_HEADER")) Then
			sProcesso = "Criando CST_INTEGCONSIGNADO_HEADER"
			sSql = "CREATE " & mTableComplemento & " TABLE CST_INTEGCONSIGNADO_HEADER ("
			sSql = sSql & "Banco " & fTpDado(10, 3, True, 0)
			sSql = sSql & "Agencia " & fTpDado(10, 6, True, 0)
			sSql = sSql & "Conta " & fTpDado(10, 13, True, 0)
			sSql = sSql & "Convenio " & fTpDado(10, 20, True, 0)
			sSql = sSql & "Cnpj " & fTpDado(10, 14, True, 0)
			sSql = sSql & "Competencia " & fTpDado(4, 6, True, 0)
			sSql = sSql & "numArquivo " & fTpDado(4, 6, True, 0)
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "CodFilial " & fTpDado(4, 5, True, 0)
			sSql = sSql & "registro " & fTpDado(10, 255, False, 0)
			sSql = sSql & "reserva " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Constraint CSTINTCONSIGHEAD "
			' The key spans seven columns; CodEmpresa, CodFilial, registro and reserva are left
			' out of it.
			sSql = sSql & "Primary Key(Banco, Agencia, conta, convenio, cnpj, Competencia, numArquivo)"
			' For mClasseBD 1 the key index and the table go to the chosen tablespaces, with the
			' closing parenthesis placed before the table clause; otherwise the statement just
			' closes.
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			GoSubStack.Push(2)
			GoTo SQL_Create
		End If
		
Drop_CST_INTEGCONSIGNADO: 
		
		If fSeJaExisteTabela("CST_INTEGCONSIGNADO") Then
			sProcesso = "Removendo CST_INTEGCONSIGNADO"
			sSql = "DROP TABLE CST_INTEGCONSIGNADO"
			GoSubStack.Push(3)
			GoTo SQL_Drop
		End If
		
Cria_Tabela_CST_INTEGCONSIGNADO: 
		If Not (fSeJaExisteTabela("CST_INTEGCONSIGNADO")) Then
			sProcesso = "Criando CST_INTEGCONSIGNADO"
			sSql = "CREATE " & mTableComplemento & " TABLE CST_INTEGCONSIGNADO ("
			sSql = sSql & "numArquivo " & fTpDado(4, 6, True, 0)
			sSql = sSql & "Competencia " & fTpDado(4, 6, True, 0)
			sSql = sSql & "Contrato " & fTpDado(10, 20, True, 0)
			sSql = sSql & "Parcela " & fTpDado(3, 4, True, 0)
			sSql = sSql & "CodPessoa " & fTpDado(4, 9, True, 0)
			sSql = sSql & "Folha " & fTpDado(10, 4, True, 0)
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "CodFilial " & fTpDado(4, 5, True, 0)
			sSql = sSql & "CodLotacao " & fTpDado(10, 17, False, 0)
			sSql = sSql & "ParcelaValor " & fTpDado(7, 10, False, 0)
			sSql = sSql & "Estacao " & fTpDado(3, 4, False, 0)
			sSql = sSql & "Aprovado " & fTpDado(3, 1, False, 0)
			sSql = sSql & "registro " & fTpDado(10, 255, False, 0)
			sSql = sSql & "reserva " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Constraint CSTINTCONSIG "
			' A five-column key; the values and status columns after CodPessoa stay outside it.
			sSql = sSql & "Primary Key(numArquivo,Competencia, Contrato, parcela, CodPessoa)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			GoSubStack.Push(4)
			GoTo SQL_Create
		End If
		
Finaliza_Versao: 
		
		
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		
		fSvcPack689 = ""
		
SAIDA: 
		
		oProg.CR_Termina()
		
		Exit Function
Erro_Pack1_689: 
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
		If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			'UPGRADE_WARNING: Resume Next statement applies to entire function and may require additional changes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			Resume Next
		End If
		fSvcPack689 = sMsgErro
		'UPGRADE_WARNING: Resume statement changes behaviour when used outside Err Handler. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="comment_resume"'
		Resume SAIDA
		
' Drops and creates share one block; a DROP only runs and advances progress.
SQL_Drop: 
SQL_Create: 
		
		Call AtualizaPostgres(sSql)
		'UPGRADE_WARNING: Connection method mHdlADO.Execute has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		mHdlADO.Execute(sSql)
		
		If mClasseBD = 0 Then
			nPosI = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
			If nPosI Then
				nPosF = InStr(sSql, "(")
				sNomeTab = Trim(Mid(sSql, nPosI + Len("CREATE " & mTableComplemento & " TABLE"), nPosF - nPosI - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(sNomeTab)
			End If
		End If
		nNumRegs = nNumRegs + 1
		nPosI = oProg.CR_SetProgresso(sProcesso, nNumRegs * nPercent)
		VB6Methods.DoEvents6()
		
		If GoSubStack.Count = 0 Then Err.Raise(3)
		' Each code resumes after the step that pushed it: 1 after the header drop, 2 after the
		' header create, 3 after the main drop, 4 after the main create.
		Select Case GoSubStack.Pop()
			Case 1
				GoTo Cria_Tabela_CST_INTEGCONSIGNADO_HEADER
			Case 2
				GoTo Drop_CST_INTEGCONSIGNADO
			Case 3
				GoTo Cria_Tabela_CST_INTEGCONSIGNADO
			Case 4
				GoTo Finaliza_Versao
		End Select
	End Function
End Module
