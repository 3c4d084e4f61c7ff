' Moves person-to-lotação responsibility rows and person-to-project rows through staging tables.
' In phase 1, each source table is read joined with a second table and written row by row into
' T_LOTACAO_RESPONSAVEL or T_PROJETO_PESSOA. In phase 2, each staging table is read and its rows
' are inserted into the live table. All four functions share the connection mHdlADO. On an error
' they ask the user whether to go on, and if not they store the message in mMsgErro and return
' False. Phase 2 reads what phase 1 staged, so phase 1 must run first.
Imports VBLibrary

Partial Module Pack1
	Function fConverteFase1LotResp() As Boolean
		'-----------------------------------------------------------------
		'Converte insert para  a Lotacao Responsavel
		'-----------------------------------------------------------------
		On Error GoTo Erro_Converte
		Dim vSQL As String
		Dim vMsg As String
		Dim vProcesso As String
		Dim vRs As ADODB.Recordset
		
		' The join adds mteCodEmpresa to each responsibility row. A person matching several
		' MATRICULA_EXTERNA rows yields one insert per match.
		vSQL = "SELECT LOTACAO_RESPONSAVEL.*, mteCodEmpresa"
		vProcesso = ""
		vMsg = ""
		
		vSQL = vSQL & " FROM LOTACAO_RESPONSAVEL, MATRICULA_EXTERNA"
		'-----------------------
		vSQL = vSQL & " WHERE ltrCodPessoa = mteCodPessoa"
		
		vRs = mHdlADO.Execute(vSQL, , 0)
		Do While Not vRs.EOF
			
			' The insert is positional, so the staging columns must follow this order: person,
			' company, branch, lotação, grau, status.
			vSQL = "INSERT INTO T_LOTACAO_RESPONSAVEL VALUES("
			vSQL = vSQL & vRs.Fields("ltrCodPessoa").Value
			vSQL = vSQL & (",'" & vRs.Fields("MTECODEMPRESA").Value)
			vSQL = vSQL & ("'," & vRs.Fields("ltrNroFilial").Value)
			vSQL = vSQL & (",'" & vRs.Fields("ltrCodLotacao").Value)
			vSQL = vSQL & ("','" & vRs.Fields("ltrGrauChefia").Value)
			vSQL = vSQL & ("','" & vRs.Fields("ltrStatusChefia").Value & "')")
			
			mHdlADO.Execute(vSQL)
			vRs.MoveNext()
			' Yields to the UI between rows so the long loop does not freeze the window.
			VB6Methods.DoEvents6()
		Loop 
		fConverteFase1LotResp = True
		
Sair: 
		vRs = Nothing
		Exit Function
		
Erro_Converte: 
		vMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSQL
		' Yes resumes at the statement after the failing one; when the insert failed, that is the
		' MoveNext, so the row is skipped. No ends the run with False.
		If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fConverteFase1LotResp = False
		mMsgErro = vMsg
		Resume Sair
		Resume
	End Function
	
	
	Function fConverteFase1ProjPessoa() As Boolean
		'-----------------------------------------------------------------
		'Converte insert para  a Projeto Pessoa
		'-----------------------------------------------------------------
		On Error GoTo Erro_Converte
		Dim vSQL As String
		Dim vMsg As String
		Dim vProcesso As String
		Dim vRs As ADODB.Recordset
		
		Dim vCompet As Integer
		
		' pfuDtInicioContrato from PESSOA_FUNC becomes the initial competence of each staged
		' project row.
		vSQL = "SELECT PROJETO_PESSOA.*, pfuDtInicioContrato"
		vProcesso = ""
		vMsg = ""
		
		vSQL = vSQL & " FROM PROJETO_PESSOA, PESSOA_FUNC"
		'-----------------------
		vSQL = vSQL & " WHERE pjpCodPessoa = pfuCodPessoa"
		
		vRs = mHdlADO.Execute(vSQL, , 0)
		Do While Not vRs.EOF
			
			vSQL = "INSERT INTO T_PROJETO_PESSOA VALUES("
			vSQL = vSQL & vRs.Fields("pjpCodPessoa").Value
			vSQL = vSQL & (",'" & vRs.Fields("pjpCodProjeto").Value)
			
			' Reset per row. If the date conversion below fails and the user resumes, vCompet
			' stays 0 and the insert is skipped.
			vCompet = 0
			' Builds a yyyyMM number from year and two-digit month. For example, a contract start
			' of 15/03/2019 gives "2019" & "03" = 201903.
			vCompet = CInt(Year(CDate(vRs.Fields("pfuDtInicioContrato").Value)) & VB6Methods.Format6(Month(CDate(vRs.Fields("pfuDtInicioContrato").Value)), "0#", 0, 0))
			' Following phase 2's column names, the values are: initial competence, final
			' competence 0, participation, preponderant 1, valid id NULL, reserve.
			vSQL = vSQL & "'," & vCompet
			vSQL = vSQL & ",0"
			
			' The participation goes through oLib.CR_fDesformatVlr and is written unquoted.
			vSQL = vSQL & "," & oLib.CR_fDesformatVlr(vRs.Fields("pjpParticipacao").Value)
			vSQL = vSQL & ",1"
			vSQL = vSQL & ",NULL"
			' Appending "" turns a null reserve into empty text. Doubling single quotes keeps
			' apostrophes inside the SQL literal.
			vSQL = vSQL & (",'" & Replace(vRs.Fields("pjpReserva").Value & "", "'", "''") & "')")
			
			If vCompet <> 0 Then mHdlADO.Execute(vSQL)
			vRs.MoveNext()
			VB6Methods.DoEvents6()
		Loop 
		fConverteFase1ProjPessoa = True
		
Sair: 
		vRs = Nothing
		Exit Function
		
Erro_Converte: 
		vMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSQL
		If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fConverteFase1ProjPessoa = False
		mMsgErro = vMsg
		Resume Sair
	End Function
	
	
	Function fConverteFase2LotResp() As Boolean
		'-----------------------------------------------------------------
		'Converte insert para  a Lotacao Responsavel
		'-----------------------------------------------------------------
		On Error GoTo Erro_Converte
		Dim vSQL As String
		Dim vMsg As String
		Dim vProcesso As String
		Dim vRs As ADODB.Recordset
		
		' There is no filter, so every staged row is copied back on each run.
		vSQL = "SELECT T_LOTACAO_RESPONSAVEL.*"
		vProcesso = ""
		vMsg = ""
		
		vSQL = vSQL & " FROM T_LOTACAO_RESPONSAVEL"

		vRs = mHdlADO.Execute(vSQL, , 0)
		Do While Not vRs.EOF
			
			' Positional insert again; the live table's column order must match the staging one.
			vSQL = "INSERT INTO LOTACAO_RESPONSAVEL VALUES("
			vSQL = vSQL & vRs.Fields("ltrCodPessoa").Value
			vSQL = vSQL & (",'" & vRs.Fields("ltrCodEmpresa").Value)
			vSQL = vSQL & ("'," & vRs.Fields("ltrNroFilial").Value)
			vSQL = vSQL & (",'" & vRs.Fields("ltrCodLotacao").Value)
			vSQL = vSQL & ("','" & vRs.Fields("ltrGrauChefia").Value)
			vSQL = vSQL & ("','" & vRs.Fields("ltrStatusChefia").Value & "')")
			
			mHdlADO.Execute(vSQL)
			vRs.MoveNext()
			VB6Methods.DoEvents6()
		Loop 
		fConverteFase2LotResp = True
		
Sair: 
		vRs = Nothing
		Exit Function
		
Erro_Converte: 
		vMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSQL
		If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fConverteFase2LotResp = False
		mMsgErro = vMsg
		Resume Sair
	End Function
	
	Function fConverteFase2ProjPessoa() As Boolean
		'-----------------------------------------------------------------
		'Converte insert para  a Projeto Pessoa
		'-----------------------------------------------------------------
		On Error GoTo Erro_Converte
		Dim vSQL As String
		Dim vMsg As String
		Dim vProcesso As String
		Dim vRs As ADODB.Recordset
		
		' Every staged project row is reinserted, with the values kept as phase 1 wrote them.
		vSQL = "SELECT T_PROJETO_PESSOA.*"
		vProcesso = ""
		vMsg = ""
		
		vSQL = vSQL & " FROM T_PROJETO_PESSOA"

		vRs = mHdlADO.Execute(vSQL, , 0)
		Do While Not vRs.EOF
			
			vSQL = "INSERT INTO PROJETO_PESSOA VALUES("
			vSQL = vSQL & vRs.Fields("pjpCodPessoa").Value
			vSQL = vSQL & (",'" & vRs.Fields("pjpCodProjeto").Value)
			vSQL = vSQL & ("'," & vRs.Fields("pjpCompetInicial").Value)
			vSQL = vSQL & ("," & vRs.Fields("pjpCompetFinal").Value)
			vSQL = vSQL & "," & oLib.CR_fDesformatVlr(vRs.Fields("pjpParticipacao").Value)
			vSQL = vSQL & ("," & vRs.Fields("pjpPreponderante").Value)
			
			' A null id is written as SQL NULL. Concatenating it would leave an empty slot and
			' break the VALUES list.
			If VB6VariantMethods.IsNull6(vRs.Fields("pjpIdValido").Value) Then
				vSQL = vSQL & ",NULL"
			Else
				vSQL = vSQL & ("," & vRs.Fields("pjpIdValido").Value)
			End If
			
			' A null or blank reserve becomes NULL. Otherwise, type 10 in fChecaCampoInsert quotes
			' it as text.
			If VB6VariantMethods.IsNull6(vRs.Fields("pjpReserva").Value) Then
				vSQL = vSQL & ",NULL)"
			Else
				If Trim(CStr(vRs.Fields("pjpReserva").Value)) = "" Then
					vSQL = vSQL & ",NULL)"
				Else
					vSQL = vSQL & ("," & fChecaCampoInsert(CStr(vRs.Fields("pjpReserva").Value), 10) & ")")
				End If
			End If
			
			mHdlADO.Execute(vSQL)
			vRs.MoveNext()
			VB6Methods.DoEvents6()
		Loop 
		fConverteFase2ProjPessoa = True
		
Sair: 
		vRs = Nothing
		Exit Function
		
Erro_Converte: 
		vMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSQL
		If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fConverteFase2ProjPessoa = False
		mMsgErro = vMsg
		Resume Sair
	End Function
	
	''' <summary>
	''' Turns a value into an SQL literal according to a type code. Empty text gives NULL. Codes 3
	''' and 4 return the value as is. Codes 6 and 7 pass it through CR_fDesformatVlr. Code 10 quotes
	''' it after CR_fCheckTexto. Any other code returns it unchanged.
	''' </summary>
	Private Function fChecaCampoInsert(ByVal pCampo As String, ByVal pTipo As Short) As String
		
		' An error in a conversion call skips that assignment, so the function returns without a
		' value set.
		On Error Resume Next
		
		If VB6VariantMethods.IsNull6(pCampo) Then
			fChecaCampoInsert = "NULL"
		Else
			Select Case pTipo
				Case 3, 4
					If pCampo = "" Then
						fChecaCampoInsert = "NULL"
					Else
						fChecaCampoInsert = pCampo
					End If
				Case 6, 7
					If pCampo = "" Then
						fChecaCampoInsert = "NULL"
					Else
						fChecaCampoInsert = oLib.CR_fDesformatVlr(pCampo)
					End If
				Case 10
					If pCampo = "" Then
						fChecaCampoInsert = "NULL"
					Else
						fChecaCampoInsert = "'" & oLib.CR_fCheckTexto(pCampo) & "'"
					End If
				Case Else
					fChecaCampoInsert = pCampo
			End Select
		End If
	End Function
End Module
