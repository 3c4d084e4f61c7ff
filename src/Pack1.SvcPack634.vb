' Applies database update 634 behind a progress window and returns an empty string on success or
' an error text. It first runs step 608, then adds the NroRequisicao column to
' CES_QL_VAGA_OCUPACAO if it is missing, and records service 634 in SIS_CONTROLE_SERVICO. Each
' statement runs through the ExecutaSql label, which acts as a subroutine: the caller pushes a
' return code on GoSubStack and jumps there, and the pop afterwards picks the next label. Any
' error goes to TratarErro, which asks the user whether to go on.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Partial Module Pack1
	
	Public Function fSvcPack634() As String
		Dim GoSubStack As New Stack(Of Integer)
		Dim sSql As String
		Dim iInStr As Short
		Dim iInStr2 As Short
		Dim sTabela As String = ""
		Dim sProcesso As String = ""
		Dim sAlt As String = ""
		Dim sErrDesc As String = ""
		Dim iProgDesc As Short
		Dim dProgTotal As Double
		Dim sAP As String = ""
		Dim sFP As String = ""
		Dim sInc As String = ""
		
		On Error GoTo TratarErro
		
		sSql = ""
		
		With CRRotinas.oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 634"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With 
		
		' The bar is split into three equal steps, so each executed statement adds about 33.3,
		' reaching 66.7 after the second.
		dProgTotal = 100 / 3
		iProgDesc = 0
		CRRotinas.oProg.CR_SetProgresso("Verificação", dProgTotal * 1)
		VB6Methods.DoEvents6()
		
		If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			My.Forms.SPTablespace.Show(1, Nothing)
			If CRRotinas.gfTSStatus = False Then
                fSvcPack634 = "Tablespaces não informadas!"
                GoTo SaidaFunction
			End If
		End If
		
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' *****************************************************
		' PASSOS ANTERIORES
		' *****************************************************
		sErrDesc = fSvcPack608()
		' A failure in the earlier step stops this one and passes its text back.
		If Trim(sErrDesc) <> "" Then
			fSvcPack634 = sErrDesc
			GoTo SaidaFunction
		End If
		
		If CRRotinas.fSeJaExisteColuna("CES_QL_VAGA_OCUPACAO", "NroRequisicao") = False Then
			sProcesso = "Alterando CES_QL_VAGA_OCUPACAO"
			sSql = "ALTER TABLE CES_QL_VAGA_OCUPACAO" & sInc & sAP
			sSql = sSql & "NroRequisicao " & CRRotinas.fTpDado(4, 0, False, 4)
			sSql = sSql & sFP
			GoSubStack.Push(1)
			GoTo ExecutaSql
		Else
			' When the column already exists, the control row is not rewritten either.
			GoTo SetaVersao
		End If
		
UltimoPasso634: 
		' Deleting first keeps a single control row when the insert runs again.
		sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 634"
		GoSubStack.Push(2)
		GoTo ExecutaSql
		
UltimoPasso634A: 
		sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
		sSql = sSql & " VALUES "
		sSql = sSql & "("
		sSql = sSql & "'7770'"
		sSql = sSql & ",634"
		sSql = sSql & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
		sSql = sSql & ")"
		GoSubStack.Push(3)
		GoTo ExecutaSql
		
SetaVersao: 
		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack634 = ""
		
SaidaFunction: 
		CRRotinas.oProg.CR_Termina()
		Exit Function
		
TratarErro: 
		sErrDesc = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
		If VB6Methods.MsgBox6(sErrDesc & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resume Next continues after the failing statement, so inside ExecutaSql the pop
			' still runs and the sequence goes on.
			Resume Next
		End If
		fSvcPack634 = sErrDesc
		Resume SaidaFunction
		
ExecutaSql: 
		CRRotinas.AtualizaPostgres(sSql)
		CRRotinas.mHdlADO.Execute(sSql)
		If CRRotinas.mClasseBD = 0 Then
			iInStr = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
			If iInStr <> 0 Then
				iInStr2 = InStr(sSql, "(")
				' Takes the trimmed text between the CREATE TABLE phrase and the first "(" as the
				' table name.
				sTabela = Trim(Mid(sSql, iInStr + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iInStr2 - iInStr - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
				CRRotinas.sSetPermiteStrNula(sTabela)
			End If
		End If
		
		iProgDesc = iProgDesc + 1
		iInStr = CRRotinas.oProg.CR_SetProgresso(sProcesso, iProgDesc * dProgTotal)
		
		VB6Methods.DoEvents6()
		
		' Error 3 is raised when no return code was pushed.
		If GoSubStack.Count = 0 Then
			Err.Raise(3)
		End If
		Select Case GoSubStack.Pop()
			Case 1
				GoTo UltimoPasso634
			Case 2
				GoTo UltimoPasso634A
			Case 3
				GoTo SetaVersao
		End Select
	End Function
End Module
