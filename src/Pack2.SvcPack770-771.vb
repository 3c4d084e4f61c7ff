' Two database update steps that each build table DDL, run it through the connection and report
' progress, returning an empty string on success or an error text otherwise. Each function
' configures the progress window, asks for tablespaces when mClasseBD is 1, then puts the
' statement in lSQL, pushes a return code onto vPilhaRetorno and jumps to Chama_SQL. Chama_SQL
' executes the statement, advances progress and pops the code to jump back. fSvcPack770 creates
' ESO_TEMP_GRUPO1 only if it is missing, while fSvcPack771 drops RGL_HORARIO_DIA_VARIAVEL when
' present and then recreates it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2

	''' <summary>
	''' Returns "" when the table already exists or was created, "Tablespaces não informadas!" when
	''' the tablespace dialog ends with gfTSStatus False, or the error text when the user stops
	''' after an error.
	''' </summary>
	Function fSvcPack770() As String
		' Pack 770 - AS Eventos
		
		Dim vPilhaRetorno As New Stack(Of Integer)
		' The handler stays active through the shared Chama_SQL block, so a failing Execute there
		' also lands in Trata_Erro.
		On Error GoTo Trata_Erro
		
		Dim lSQL As String = ""
		Dim lInStr As Short
		Dim lInStrParentese As Short
		Dim lTitulo As String = ""
		Dim xNomeTabela As String = ""
		Dim lErro As String = ""
		Dim iCont As Short
		Dim vPerc As Double
		Dim lInc As String = ""
		Dim lAlt As String = ""
		Dim lAP As String = ""
		Dim lFP As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 770"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' vPerc is the bar share per executed statement; with at most one statement it is 100, so
		' the "Verificação" call (100 * 1) already fills the bar.
		vPerc = 100
		iCont = 0
		InicializaVariaveis(lAlt, lInc, lAP, lFP)
		
		'************** SEMPRE O MESMO PROCESSO ************************
		oProg.CR_SetProgresso("Verificação", vPerc * 1) 'Se passar por aqui ok.
		VB6Methods.DoEvents6()
		
		
		' With mClasseBD 1 the DDL needs both tablespace names; the form is shown modally only
		' when either global is still empty, and a False gfTSStatus ends the update before any SQL
		' runs.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			lTitulo = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack770 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		If fSeJaExisteTabela("ESO_TEMP_GRUPO1") = False Then
			lTitulo = "Criando ESO_TEMP_GRUPO1"
			lSQL = "CREATE " & mTableComplemento & " TABLE ESO_TEMP_GRUPO1 ("
			
			' The columns given True as third argument are exactly the primary key columns, so
			' keep both in step when changing the key; no separators are added here, so fTpDado's
			' output is what divides each column from the next and from Constraint.
			lSQL = lSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
			lSQL = lSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			lSQL = lSQL & "idEvento " & fTpDado(10, 50, True, 0)
			lSQL = lSQL & "Operacao " & fTpDado(10, 1, False, 0)
			
			lSQL = lSQL & "Constraint PK_ESO_TEMP "
			lSQL = lSQL & "Primary Key(NroEstacao, CodEmpresa, idEvento)"
			If mClasseBD = 1 Then
				' In this branch the closing parenthesis of the column list comes after the index
				' clause, followed by the data tablespace.
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			
			
			vPilhaRetorno.Push(1)
			GoTo Chama_SQL
		End If
		
' Empty on purpose: both the return from Chama_SQL with code 1 and the path where the table
' already exists fall through to Concluir.
Corrige:
		
		
Concluir: 
		oProg.CR_SetProgresso("Setando Versão", 100) 'Se passar por aqui ok.
		fSvcPack770 = ""
Fechar: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		' The message carries the current step title and the failing SQL, so the dialog shows
		' which statement broke.
		lErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lTitulo & vbNewLine & lSQL
		If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resume Next continues after the failing statement; if Execute failed, the table-name
			' step, progress and stack pop still run, so control still returns to the caller's
			' label.
			Resume Next
		End If
		fSvcPack770 = lErro
		' Answering No keeps the error text as the result and still closes the progress window
		' through Fechar.
		Resume Fechar
		
' Shared step reached by GoTo. It runs lSQL, counts progress, then pops vPilhaRetorno to jump back to the
' caller's label. Every GoTo here must first push a code that the Select Case below handles.
Chama_SQL: 
		AtualizaPostgres(lSQL)
		mHdlADO.Execute(lSQL)
		' The table name is the text between the end of the CREATE prefix and the first "("; for
		' example, with the prefix of length P found at 1 and "(" at 1+P+17, Mid takes 17
		' characters, " ESO_TEMP_GRUPO1 ", and Trim leaves the name. DROP statements contain no
		' prefix, so lInStr is 0 and nothing is extracted.
		If mClasseBD = 0 Then
			lInStr = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
			If lInStr <> 0 Then
				lInStrParentese = InStr(lSQL, "(")
				xNomeTabela = Trim(Mid(lSQL, lInStr + Len("CREATE " & mTableComplemento & " TABLE"), lInStrParentese - lInStr - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(xNomeTabela)
			End If
		End If
		
		iCont = iCont + 1
		' Progress is cumulative: each executed statement adds vPerc to the bar.
		lInStr = oProg.CR_SetProgresso(lTitulo, iCont * vPerc)
		VB6Methods.DoEvents6()
		
		If vPilhaRetorno.Count = 0 Then
			' An empty stack means the jump came without a return code; raising error 3 sends it
			' to Trata_Erro instead of calling Pop on an empty stack.
			Err.Raise(3)
		End If
		Select Case vPilhaRetorno.Pop
			Case 1 'Criando ESO_TEMP_GRUPO1
				GoTo Corrige
		End Select
		
	End Function
	
	''' <summary>
	''' Always rebuilds the table from scratch: existing rows are discarded by the drop before the
	''' new column set is created.
	''' </summary>
	Function fSvcPack771() As String
		' Pack 771 - Horario Variável
		
		Dim vPilhaRetorno As New Stack(Of Integer)
		On Error GoTo Trata_Erro
		
		Dim lSQL As String = ""
		Dim lInStr As Short
		Dim lInStrParentese As Short
		Dim lTitulo As String = ""
		Dim xNomeTabela As String = ""
		Dim lErro As String = ""
		Dim iCont As Short
		Dim vPerc As Double
		Dim lInc As String = ""
		Dim lAlt As String = ""
		Dim lAP As String = ""
		Dim lFP As String = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 771"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		' Two possible statements split the bar: "Verificação" at 50, drop at 50, create at 100;
		' without a drop the create shows 50 and Concluir sets 100.
		vPerc = 100 / 2
		iCont = 0
		InicializaVariaveis(lAlt, lInc, lAP, lFP)
		
		'************** SEMPRE O MESMO PROCESSO ************************
		
		oProg.CR_SetProgresso("Verificação", vPerc * 1) 'Se passar por aqui ok.
		VB6Methods.DoEvents6()
		
		
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			lTitulo = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack771 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' The drop returns with code 1 to Corrige, which creates the table again.
		If fSeJaExisteTabela("RGL_HORARIO_DIA_VARIAVEL") Then
			lTitulo = "Removendo RGL_HORARIO_DIA_VARIAVEL"
			lSQL = "DROP TABLE RGL_HORARIO_DIA_VARIAVEL"
			vPilhaRetorno.Push(1)
			GoTo Chama_SQL
		End If
Corrige: 
		' Checked again after the drop; if the table still exists (a failed drop that the user
		' chose to continue past), creation is skipped and the update concludes.
		If fSeJaExisteTabela("RGL_HORARIO_DIA_VARIAVEL") = False Then
			lTitulo = "Criando RGL_HORARIO_DIA_VARIAVEL"
			lSQL = "CREATE " & mTableComplemento & " TABLE RGL_HORARIO_DIA_VARIAVEL ("
			
			lSQL = lSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
			lSQL = lSQL & "CodHorario " & fTpDado(10, 8, True, 0)
			lSQL = lSQL & "DiaSemana " & fTpDado(4, 0, True, 0)
			lSQL = lSQL & "HoraInicioTurno1 " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "HoraFimTurno1 " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "HoraInicioTurno2 " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "HoraFimTurno2 " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "Descanso " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "HorasDia " & fTpDado(7, 0, False, 0)
			lSQL = lSQL & "ESTpIntervVariavel " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTpIntervFx1Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx1Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx2Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx2Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx3Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx3Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx4Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx4Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx5Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx5Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx6Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx6Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx7Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx7Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx8Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx8Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx9Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx9Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx10Ini " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESTpIntervFx10Fim " & fTpDado(10, 4, False, 0)
			lSQL = lSQL & "ESdurInterv0 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv1 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv2 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv3 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv4 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv5 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv6 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv7 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv8 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv9 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurInterv10 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESdurJornada " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo0 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo1 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo2 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo3 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo4 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo5 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo6 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo7 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo8 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo9 " & fTpDado(4, 0, False, 0)
			lSQL = lSQL & "ESTipoIntervalo10 " & fTpDado(4, 0, False, 0)
			
			lSQL = lSQL & "Constraint PK_HOR_VAR "
			lSQL = lSQL & "Primary Key(CodEmpresa, CodHorario, DiaSemana)"
			If mClasseBD = 1 Then
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			
			' Code 2 makes Chama_SQL continue at Concluir; the GoTo below is reached only from
			' this branch, since Else jumps away.
			vPilhaRetorno.Push(2)
		Else
			GoTo Concluir
		End If
		GoTo Chama_SQL
Concluir: 
		oProg.CR_SetProgresso("Setando Versão", 100) 'Se passar por aqui ok.
		fSvcPack771 = ""
Fechar: 
		oProg.CR_Termina()
		Exit Function
		
Trata_Erro: 
		lErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lTitulo & vbNewLine & lSQL
		If VB6Methods.MsgBox6(lErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack771 = lErro
		Resume Fechar
		
Chama_SQL: 
		AtualizaPostgres(lSQL)
		mHdlADO.Execute(lSQL)
		' Same table-name extraction as in fSvcPack770; here it applies only to the create,
		' because the DROP text has no CREATE prefix.
		If mClasseBD = 0 Then
			lInStr = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
			If lInStr <> 0 Then
				lInStrParentese = InStr(lSQL, "(")
				xNomeTabela = Trim(Mid(lSQL, lInStr + Len("CREATE " & mTableComplemento & " TABLE"), lInStrParentese - lInStr - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(xNomeTabela)
			End If
		End If
		
		iCont = iCont + 1
		lInStr = oProg.CR_SetProgresso(lTitulo, iCont * vPerc)
		VB6Methods.DoEvents6()
		
		If vPilhaRetorno.Count = 0 Then
			Err.Raise(3)
		End If
		' The stack never holds more than one code here: 1 after the drop and 2 after the create,
		' each pushed just before its own jump.
		Select Case vPilhaRetorno.Pop
			Case 1 'DROP TABLE RGL_HORARIO_DIA_VARIAVEL
				GoTo Corrige
			Case 2 'CRIA TABELA RGL_HORARIO_DIA_VARIAVEL
				GoTo Concluir
		End Select
		
	End Function
End Module
