' Upgrades the database schema to version 569 step by step. Each step is guarded by a check for a
' column or table, so it runs only when that object is still missing. Two tables are rebuilt:
' their rows are copied to a T_ table, the original is dropped and recreated with a wider primary
' key, the rows are copied back with placeholder key values, and the copy is dropped. The
' remaining steps add columns with ALTER TABLE. Schema statements pass through the ExecutaSQL
' label, which acts as a subroutine: the caller pushes a return code onto pilhaRetorno and jumps
' there, and the popped code picks the label to resume at.
Imports VBLibrary.VB6Methods

Partial Module Pack1

	Public Function fSvcPack569() As Object

		' Return stack for ExecutaSQL. Each GoTo ExecutaSQL is preceded by one Push, and each
		' dispatch makes one Pop.
		Dim pilhaRetorno As New Stack(Of Integer)
		On Error GoTo TrataErro

		Dim sSQL As String = ""
		Dim i As Short
		Dim j As Short
		Dim sProcesso As String = ""
		Dim sNomeTabela As String = ""
		Dim sMsgErro As String = ""
		Dim iRef As Short
		Dim iVlr As Double
		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""

		Dim oRs As ADODB.Recordset

		Const baseVersao As Integer = 569

		oProg.CR_iAtivaGlobal = False
		oProg.CR_iPermiteInterromper = False
		oProg.CR_iTituloJanela = "Atualização " & baseVersao
		oProg.CR_iTituloProcesso = "Atualizando tabelas..."

		' Each executed statement advances progress by iVlr (100 / 10). For example, the fourth
		' statement reports 40.
		iVlr = 100 / 10
		iRef = 0
		oProg.CR_SetProgresso("Verificação", iVlr * 1)
		DoEvents6()

		' Tablespaces are requested only when mClasseBD is 1, because only that branch appends
		' TABLESPACE clauses. If the modal dialog does not set gfTSStatus, the function returns a
		' message before any table is touched.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack569 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		InicializaVariaveis(sAlt, sInc, sAP, sFP)

		If Not fSeJaExisteColuna("CPA_OCORRENCIA", "Sindicato") Then

			sProcesso = "Alterando CPA_OCORRENCIA"
			If mClasseBD = 1 Then
				' The backup copy and the drop are run directly rather than through ExecutaSQL, so
				' they skip AtualizaPostgres and do not advance the progress bar.
				sSQL = "CREATE " & mTableComplemento & " TABLE T_CPA_OCORRENCIA AS SELECT * FROM CPA_OCORRENCIA"
				mHdlADO.Execute(sSQL)

				mHdlADO.Execute("DROP TABLE CPA_OCORRENCIA")
			Else
				sSQL = "SELECT * INTO T_CPA_OCORRENCIA FROM CPA_OCORRENCIA"
				mHdlADO.Execute(sSQL)

				mHdlADO.Execute("DROP TABLE CPA_OCORRENCIA")
			End If

			sProcesso = "Criando CPA_OCORRENCIA"
			sSQL = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA ("
			sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Sindicato " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "TpPessoa " & fTpDado(10, 2, True, 0)
			sSQL = sSQL & "Descricao " & fTpDado(10, 40, False, 0)
			sSQL = sSQL & "Duracao " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Opcional " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "CodRubrica " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "CausaExcecao " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CPA_OCORRENCIA "
			sSQL = sSQL & "Primary Key(Codigo, Sindicato, TpPessoa)"

			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If

			' Return code 1 resumes at CopiaOcorrencia, which refills the table created here.
			pilhaRetorno.Push(1)
			GoTo ExecutaSQL

		Else

			' When CPA_OCORRENCIA already has Sindicato, the rebuild and the copy-back are both
			' skipped.
			GoTo VerificaOcorrenciaTmp

		End If

CopiaOcorrencia:
		sSQL = "select * from T_CPA_OCORRENCIA"
		oRs = mHdlADO.Execute(sSQL, , 0)
		While Not oRs.EOF
			' Sindicato and TpPessoa are new key columns, so every copied row gets the same
			' placeholders, 'XXX' and 'XX'. Uniqueness then rests on Codigo alone, as in the
			' source rows.
			sSQL = "Insert into CPA_OCORRENCIA values (" & oRs.Fields("Codigo").Value
			sSQL = sSQL & ",'XXX'"
			sSQL = sSQL & ",'XX'"
			' A null Descricao becomes an empty string, and single quotes are doubled so the SQL
			' literal stays valid.
			sSQL = sSQL & ",'" & Replace("" & oRs.Fields("Descricao").Value, "'", "''")
			' Null values are written as the SQL keyword Null, and other values are written as
			' they are.
			sSQL = sSQL & "'," & IIf(IsDBNull(oRs.Fields("Duracao").Value), "Null", oRs.Fields("Duracao").Value)
			sSQL = sSQL & "," & IIf(IsDBNull(oRs.Fields("Opcional").Value), "Null", oRs.Fields("Opcional").Value)
			sSQL = sSQL & "," & IIf(IsDBNull(oRs.Fields("CodRubrica").Value), "Null", oRs.Fields("CodRubrica").Value)
			' Val turns a null or empty CausaExcecao into 0, so this column never receives Null,
			' unlike the three columns above.
			sSQL = sSQL & "," & Val("" & oRs.Fields("CausaExcecao").Value) & ")"
			mHdlADO.Execute(sSQL)
			oRs.MoveNext()
		End While
		oRs.Close()

		sSQL = "DROP TABLE T_CPA_OCORRENCIA"
		pilhaRetorno.Push(2)
		GoTo ExecutaSQL

VerificaOcorrenciaTmp:
		' The new table is keyed by NroEstacao as well. If it already exists, control falls
		' through to VerificaMovimento.
		If Not fSeJaExisteTabela("CPA_OCORRENCIA_TMP") Then
			sProcesso = "Criando CPA_OCORRENCIA_TMP"
			sSQL = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA_TMP ("
			sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Sindicato " & fTpDado(10, 3, True, 0)
			sSQL = sSQL & "TpPessoa " & fTpDado(10, 2, True, 0)
			sSQL = sSQL & "Descricao " & fTpDado(10, 40, False, 0)
			sSQL = sSQL & "Duracao " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Opcional " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "CodRubrica " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "CausaExcecao " & fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_CPA_OCORRENCIA_TMP "
			sSQL = sSQL & "Primary Key(NroEstacao, Codigo, Sindicato, TpPessoa)"

			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If

			pilhaRetorno.Push(3)
			GoTo ExecutaSQL
		End If

VerificaMovimento:
		' Same rebuild pattern as CPA_OCORRENCIA, with CodLotacao added to the primary key.
		If Not fSeJaExisteColuna("CPA_MOVIMENTO_APURADO", "CodLotacao") Then

			sProcesso = "Alterando CPA_MOVIMENTO_APURADO"
			If mClasseBD = 1 Then
				sSQL = "CREATE " & mTableComplemento & " TABLE T_CPA_MOVIMENTO_APURADO AS SELECT * FROM CPA_MOVIMENTO_APURADO"
				mHdlADO.Execute(sSQL)

				mHdlADO.Execute("DROP TABLE CPA_MOVIMENTO_APURADO")
			Else
				sSQL = "SELECT * INTO T_CPA_MOVIMENTO_APURADO FROM CPA_MOVIMENTO_APURADO"
				mHdlADO.Execute(sSQL)

				mHdlADO.Execute("DROP TABLE CPA_MOVIMENTO_APURADO")
			End If

			sProcesso = "Criando CPA_MOVIMENTO_APURADO"
			sSQL = "CREATE " & mTableComplemento & " TABLE CPA_MOVIMENTO_APURADO ("
			sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
			sSQL = sSQL & "CodRubrica " & fTpDado(3, 0, True, 0)
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
			sSQL = sSQL & "Referencia " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Valor " & fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PK_PTO_MOVIMENTO "
			sSQL = sSQL & "Primary Key(CodPessoa,Competencia,CodRubrica,CodLotacao)"

			If mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If

			pilhaRetorno.Push(4)
			GoTo ExecutaSQL

		Else

			GoTo VerificaDispEmpLotac

		End If

CopiaMovimento:
		sSQL = "select * from T_CPA_MOVIMENTO_APURADO"
		oRs = mHdlADO.Execute(sSQL, , 0)
		While Not oRs.EOF
			sSQL = "Insert into CPA_MOVIMENTO_APURADO values (" & oRs.Fields("CodPessoa").Value
			sSQL = sSQL & "," & oRs.Fields("Competencia").Value
			sSQL = sSQL & "," & oRs.Fields("CodRubrica").Value
			' The placeholder is 17 X characters, the same count as the second fTpDado argument
			' used for CodLotacao.
			sSQL = sSQL & ",'XXXXXXXXXXXXXXXXX'"
			' Referencia and Valor pass through CR_fFormataValor and then CR_DesformatVlr, so the
			' inserted text is whatever that round trip produces.
			sSQL = sSQL & "," & oLib.CR_DesformatVlr(oLib.CR_fFormataValor(oRs.Fields("Referencia").Value))
			sSQL = sSQL & "," & oLib.CR_DesformatVlr(oLib.CR_fFormataValor(oRs.Fields("VALOR").Value)) & ")"
			mHdlADO.Execute(sSQL)
			oRs.MoveNext()
		End While
		If Not oRs Is Nothing AndAlso oRs.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs.Close()

		sSQL = "DROP TABLE T_CPA_MOVIMENTO_APURADO"
		pilhaRetorno.Push(5)
		GoTo ExecutaSQL

VerificaDispEmpLotac:
		If Not fSeJaExisteColuna("CPA_DISPOSITIVO", "CodEmpLotac") Then
			sProcesso = "Alterando CPA_DISPOSITIVO"
			' Each ALTER statement places sInc and sAP before the column definition and sFP after
			' it. All three come from InicializaVariaveis.
			sSQL = "ALTER TABLE CPA_DISPOSITIVO" & sInc & sAP
			sSQL = sSQL & "CodEmpLotac " & fTpDado(10, 3, False, 2)
			sSQL = sSQL & sFP
			pilhaRetorno.Push(6)
			GoTo ExecutaSQL
		End If

VerificaDispLotacao:
		If Not fSeJaExisteColuna("CPA_DISPOSITIVO", "CodLotacao") Then
			sProcesso = "Alterando CPA_DISPOSITIVO"
			sSQL = "ALTER TABLE CPA_DISPOSITIVO" & sInc & sAP
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 2)
			sSQL = sSQL & sFP
			pilhaRetorno.Push(7)
			GoTo ExecutaSQL
		End If

VerificaAfd:
		If Not fSeJaExisteColuna("CPA_AFD_TR3", "NroFabricaREP") Then
			sProcesso = "Alterando CPA_AFD_TR3"
			sSQL = "ALTER TABLE CPA_AFD_TR3" & sInc & sAP
			sSQL = sSQL & "NroFabricaREP " & fTpDado(10, 17, False, 2)
			sSQL = sSQL & sFP
			pilhaRetorno.Push(8)
			GoTo ExecutaSQL
		End If

VerificaImagemLotacao:
		If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "CodLotacao") Then
			sProcesso = "Alterando CPA_IMAGEM_PONTO"
			sSQL = "ALTER TABLE CPA_IMAGEM_PONTO" & sInc & sAP
			sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 2)
			sSQL = sSQL & sFP
			pilhaRetorno.Push(9)
			GoTo ExecutaSQL
		End If

VerificaImagemEmpLotac:
		If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "CodEmpLotac") Then
			sProcesso = "Alterando CPA_IMAGEM_PONTO"
			sSQL = "ALTER TABLE CPA_IMAGEM_PONTO" & sInc & sAP
			sSQL = sSQL & "CodEmpLotac " & fTpDado(10, 3, False, 2)
			sSQL = sSQL & sFP
			pilhaRetorno.Push(10)
			GoTo ExecutaSQL
		End If

SetaVersao:
		' Progress is forced to 100 here because skipped steps never advance iRef.
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack569 = ""

Fim:
		oProg.CR_Termina()
		Exit Function

TrataErro:
		' The message carries the error number, the step name and the SQL being run when the error
		' was raised.
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
		' Resume Next continues after the failing statement. If the Execute in ExecutaSQL failed,
		' control still reaches the Pop, so the chain of steps goes on.
		If MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
		fSvcPack569 = sMsgErro
		' On refusal, the message becomes the return value and Fim closes the progress window.
		Resume Fim

ExecutaSQL:
		' Every CREATE and ALTER is handed to AtualizaPostgres before being executed.
		AtualizaPostgres(sSQL)

		mHdlADO.Execute(sSQL)

		If mClasseBD = 0 Then
			' For mClasseBD 0, the table name is the trimmed text between the "CREATE … TABLE"
			' prefix and the first "(". For example, the CPA_OCORRENCIA_TMP statement yields
			' "CPA_OCORRENCIA_TMP". ALTER and DROP statements do not match, so they are skipped.
			i = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
			If i <> 0 Then
				j = InStr(sSQL, "(")
				sNomeTabela = Trim(Mid(sSQL, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(sNomeTabela)
			End If
		End If

		' With iVlr of 10, a run in which all ten statements execute reports 10, 20, … 100.
		iRef = iRef + 1
		i = oProg.CR_SetProgresso(sProcesso, iRef * iVlr)
		DoEvents6()

		' An empty stack means ExecutaSQL was reached without a Push. Raising error 3 routes
		' control to TrataErro.
		If pilhaRetorno.Count = 0 Then Err.Raise(3)
		' Codes 1 to 10 map in order to the label that follows each pushing step. Code 10 leads to
		' SetaVersao.
		Select Case pilhaRetorno.Pop()
			Case 1
				GoTo CopiaOcorrencia
			Case 2
				GoTo VerificaOcorrenciaTmp
			Case 3
				GoTo VerificaMovimento
			Case 4
				GoTo CopiaMovimento
			Case 5
				GoTo VerificaDispEmpLotac
			Case 6
				GoTo VerificaDispLotacao
			Case 7
				GoTo VerificaAfd
			Case 8
				GoTo VerificaImagemLotacao
			Case 9
				GoTo VerificaImagemEmpLotac
			Case 10
				GoTo SetaVersao
		End Select

	End Function

End Module
