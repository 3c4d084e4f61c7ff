Imports ADODB
Imports CRBE80
Imports CRBE80Tools
Imports CRLib80Net
Imports CRProg80
Imports VBLibrary
Partial Module Pack1

	Function fSvcPack600() As String
		' Each step pushes a code before jumping to SCRIPT. SCRIPT pops that code to decide where
		' the flow goes next, so every jump to SCRIPT must push exactly one code.
		Dim vPassos As New Stack(Of Integer)

		On Error GoTo TrataErro
		'--------------------------------------------------------------------------------------------------
		' INICIALIZAÇÃO
		'--------------------------------------------------------------------------------------------------

		Dim sComando As String = ""
		Dim i As Short
		Dim j As Short

		' Intervalo: valor será usado para ser somado ao valor da
		' barra (*1) que atualiza... e cálculo de progresso
		Dim iIntervalo As Double
		' Var usada no incremento de uma barra de progresso. Pode auxiliar na confirmação
		' do processo em questão.
		Dim sProcesso As String = ""
		' usado para receber erro!
		Dim sTextoErro As String = ""

		Dim sTbTemp As String = ""

		' Contador de passos executados, usado no cálculo de progresso
		Dim iConta As Short

		' Usado em campo tipo DATA ("D/N/") e "DH/N/"
		Dim sAlt As String = "", sInc As String = "", sAP As String = ""

		Dim sFP As String = ""

		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 600"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With


		' With two possible steps, the progress value goes 50 after the drop and 100 after the
		' create.
		iIntervalo = 100 / 2

		iConta = 0
		' 2. Fase
		PROGRESSO: oProg.CR_SetProgresso("Verificação", CShort(iIntervalo * 1))
		DoEvents6()

		' On Oracle (mClasseBD = 1) both tablespaces are needed by the CREATE below. If the dialog
		' is cancelled, nothing is executed and the message is returned.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If
		' Inicializa Variaveis por tipo de banco de Dados.
		InicializaVariaveis(sAlt, sInc, sAP, sFP)

		PASSO: 
		'--------------------------------------------------------------------------------------------------
		'¨ Verificação se o passo foi feito...
		' Somente adicione passos verificáveis
		'¨
		'--------------------------------------------------------------------------------------------------

		'
		'--------------------------------------------------
		' >> TABELA: WEB_SSO
		'--------------------------------------------------
		'
		If fSeJaExisteTabela("WEB_SSO") = True Then
			' The table is dropped and then rebuilt, so its old rows are discarded. If the drop
			' fails and the user chooses to continue, the existence check after it is still true
			' and the create is skipped.
			sProcesso = "Removendo WEB_SSO"
			sComando = "DROP TABLE WEB_SSO"
			vPassos.Push(1)
			GoTo SCRIPT
		Else
			GoTo ALTERACAO_1
		End If

		ALTERACAO_1: 
		'
		'--------------------------------------------------
		' >> TABELA:WEB_SSO
		'--------------------------------------------------
		If fSeJaExisteTabela("WEB_SSO") = False Then
			sProcesso = "Criando WEB_SSO"

			'¨ Montando script...
			sComando = "CREATE " & mTableComplemento & " TABLE WEB_SSO ("
			sComando = sComando & "MacAddress " + fTpDado(10, 30, True)
			sComando = sComando & "UsuarioLogado " + fTpDado(10, 70, True)
			sComando = sComando & "CodPessoa " + fTpDado(4, 0, False)
			sComando = sComando & "NomeItem " + fTpDado(10, 70, False)
			sComando = sComando & "Constraint PK_WEB_SSO "
			sComando = sComando & "Primary Key(MacAddress, UsuarioLogado)"

			'¨ Complemento de ORACLE
			If mClasseBD = 1 Then
				sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
				sComando = sComando & ") TABLESPACE " & gsTSDADOS
			Else
				sComando = sComando & ")"
			End If
			vPassos.Push(2)
			GoTo SCRIPT
		Else
			GoTo PROXIMA_ALTERACAO
		End If


		PROXIMA_ALTERACAO: 

		FIM: 
		'¨Finalização
		fSvcPack600 = ""

		FINALIZACAO: 
		oProg.CR_Termina()
		Exit Function

		TrataErro: 
		'¨Caso for executado direto enviar erro!
		sTextoErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sComando
		' Yes resumes at the statement after the failing one, so the flow still reaches the stack
		' pop. No returns the error text, and a non-empty return means failure.
		If MsgBox6(sTextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack600 = sTextoErro
		Resume FINALIZACAO

		SCRIPT: 
		'¨Grava script no PostgrSQL, quando configurado para tal.
		AtualizaPostgres(sComando)


		' Executa Script
		mHdlADO.Execute(sComando)

		' Analise rápida:
		If mClasseBD = 0 Then
			' The nullable-string setting only applies on mClasseBD = 0, and only to commands that
			' start with the CREATE TABLE prefix.
			i = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If i <> 0 Then
				j = InStr(sComando, "(")
				sTbTemp = Trim(Mid(sComando, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(sTbTemp)
			End If
		End If

		iConta = iConta + 1
		i = oProg.CR_SetProgresso(sProcesso, CShort(iConta * iIntervalo))
		DoEvents6()

		' An empty stack means a jump reached SCRIPT without a code. This raises error 3 into
		' TrataErro instead of falling through.
		If vPassos.Count = 0 Then Err().Raise(3)

		' Code 1 re-runs the existence check, so the create follows a successful drop.
		Select Case vPassos.Pop
			Case 1 ' Remoção de WEB_SSO
				GoTo ALTERACAO_1
			Case 2 ' Criação de WEB_SSO
				GoTo PROXIMA_ALTERACAO

		End Select

	End Function

	''' <summary>
	''' Widens the badge column in CPA_CRACHA, CPA_ESCALA_DETALHE and CPA_PESSOA, adds it to
	''' CPA_IMAGEM_PONTO and fills it from CPA_PESSOA. mClasseBD = 0 alters columns in place. Other
	''' engines rebuild each table through a T_ copy.
	''' </summary>
	Function fSvcPack601() As String
		Dim vPassos As New Stack(Of Integer)

		On Error GoTo TrataErro
		'--------------------------------------------------------------------------------------------------
		' INICIALIZAÇÃO
		'--------------------------------------------------------------------------------------------------

		Dim sComando As String = ""
		' Var usada no incremento de uma barra de progresso. Pode auxiliar na confirmação
		' do processo em questão.
		Dim sProcesso As String = ""
		' Nome da tabela a ser reconstruída
		Dim sNomeNovo As String = ""

		' Contador de passos executados, usado no cálculo de progresso
		Dim iConta As Short

		' Intervalo: valor será usado para ser somado ao valor da
		' barra (*1) que atualiza... e cálculo de progresso
		Dim iIntervalo As Double

		Dim sTbTemp As String = ""
		Dim i As Short
		Dim j As Short

		' usado para receber erro!
		Dim sTextoErro As String = ""

		' Usado em campo tipo DATA ("D/N/") e "DH/N/"
		Dim sAlt As String = "", sInc As String = "", sAP As String = ""

		Dim sFP As String = ""

		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 601"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With


		' Only SCRIPT steps count toward progress. After the third one, for example, the bar
		' receives 3 * 2 = 6.
		iIntervalo = 2

		iConta = 0
		' 2. Fase
		PROGRESSO: oProg.CR_SetProgresso("Verificação", CShort(iIntervalo * 1))
		DoEvents6()

		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				oProg.CR_Termina()
				Return "Tablespaces não informadas!"
			End If
		End If

		' Inicializa Variaveis por tipo de banco de Dados.
		InicializaVariaveis(sAlt, sInc, sAP, sFP)

		' If CPA_IMAGEM_PONTO already has Cracha, the whole pack is treated as applied and every
		' step below is skipped.
		PASSO: 
		'--------------------------------------------------------------------------------------------------
		'¨ Verificação se o passo foi feito...
		' Somente adicione passos verificáveis
		'¨
		'--------------------------------------------------------------------------------------------------

		If fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Cracha") = True Then GoTo FIM
		'
		'--------------------------------------------------
		' >> TABELA: CPA_CRACHA
		'--------------------------------------------------
		'
		sProcesso = "Alterando CPA_CRACHA"
		'¨ SE GUIA Usa qualquer outro conector, insira os passos dele aqui, para
		If mClasseBD = 0 Then
			'¨ Alterando o campo Codigo...
			sComando = "ALTER TABLE CPA_CRACHA" & sAlt & sAP
			sComando = sComando & "Codigo " & fTpDado(10, 50, True, 4) 'Depende
			sComando = sComando & sFP
			vPassos.Push(1)
			GoTo SCRIPT
		Else
			' Renomeia Tabela...

			' Tabela Temporária!
			sNomeNovo = "CPA_CRACHA"
			' Code 2 sends the flow from the copy to the recreate. The rebuild path is copy, drop,
			' create (3), then reinsert (4).
			vPassos.Push(2)
			GoTo RENOMEAR_TABELA
		End If
		RECRIACAO_TABELA_1: 
		'--------------------------------------------------
		' Criando essa Tabela novamente...
		'--------------------------------------------------

		sProcesso = "Recriando CPA_CRACHA"
		'¨Montando script...
		sComando = "CREATE " & mTableComplemento & " TABLE CPA_CRACHA ("
		' The reinsert uses SELECT * from the T_ copy. The columns here must therefore keep the
		' count and order of the original table.
		sComando = sComando & "Codigo " & fTpDado(10, 50, True)
		sComando = sComando & "Digito " & fTpDado(3, 0, False)
		sComando = sComando & "Habilitado " & fTpDado(3, 0, False)
		sComando = sComando & "Via " & fTpDado(3, 0, False)
		sComando = sComando & "Constraint PK_CRACHA "
		sComando = sComando & "Primary Key(Codigo)"

		'¨ Complemento de ORACLE
		If mClasseBD = 1 Then
			sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
			sComando = sComando & ") TABLESPACE " & gsTSDADOS
		Else
			sComando = sComando & ")"
		End If
		vPassos.Push(3)
		GoTo SCRIPT

		INCLUSAO_TABELA_1: 
		' Codes 4 and 1 both lead to the next table. The rebuild and in-place paths join again at
		' ALTERACAO_1.
		vPassos.Push(4)
		GoTo INCLUI_USANDO_TEMPORARIA


		ALTERACAO_1: 
		'
		'--------------------------------------------------
		' >> TABELA: CPA_ESCALA_DETALHE
		'--------------------------------------------------
		'
		sProcesso = "Alterando CPA_ESCALA_DETALHE"
		'¨ SE GUIA Usa qualquer outro conector, insira os passos dele aqui, para
		If mClasseBD = 0 Then
			'¨ Alterando o campo Cracha...
			sComando = "ALTER TABLE CPA_ESCALA_DETALHE" & sAlt & sAP
			sComando = sComando & "Cracha " & fTpDado(10, 50, True, 4) 'Depende
			sComando = sComando & sFP
			vPassos.Push(5)
			GoTo SCRIPT
		Else
			' Renomeia Tabela...

			' Tabela Temporária!
			sNomeNovo = "CPA_ESCALA_DETALHE"
			vPassos.Push(6)
			GoTo RENOMEAR_TABELA
		End If
		RECRIACAO_TABELA_2: 
		'--------------------------------------------------
		' Criando essa Tabela novamente...
		'--------------------------------------------------

		sProcesso = "Recriando CPA_ESCALA_DETALHE"
		'¨Montando script...
		sComando = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_DETALHE ("
		sComando = sComando & "CodEmpresa " + fTpDado(10, 3, True)
		sComando = sComando & "Competencia " + fTpDado(4, 0, True)
		sComando = sComando & "CodLotacao " + fTpDado(10, 17, True)
		sComando = sComando & "CodHorario " + fTpDado(10, 8, True)
		sComando = sComando & "Cracha " + fTpDado(10, 50, True)
		sComando = sComando & "DataEscalada " + fTpDado(8, 0, True)
		sComando = sComando & "Cumprida " + fTpDado(3, 0, False)
		sComando = sComando & "Constraint PK_ESCALA_DET "
		sComando = sComando & "Primary Key(CodEmpresa,Competencia,CodLotacao,CodHorario,Cracha,DataEscalada)"

		'¨ Complemento de ORACLE
		If mClasseBD = 1 Then
			sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
			sComando = sComando & ") TABLESPACE " & gsTSDADOS
		Else
			sComando = sComando & ")"
		End If
		vPassos.Push(7)
		GoTo SCRIPT

		INCLUSAO_TABELA_2: 
		vPassos.Push(8)
		GoTo INCLUI_USANDO_TEMPORARIA


		ALTERACAO_2: 
		'
		'--------------------------------------------------
		' >> TABELA: CPA_PESSOA
		'--------------------------------------------------
		'
		sProcesso = "Alterando CPA_PESSOA"
		'¨ SE GUIA Usa qualquer outro conector, insira os passos dele aqui, para
		If mClasseBD = 0 Then
			'¨ Alterando o campo Cracha...
			sComando = "ALTER TABLE CPA_PESSOA" & sAlt & sAP
			sComando = sComando & "Cracha " & fTpDado(10, 50, False, 4)  'Depende
			sComando = sComando & sFP
			vPassos.Push(9)
			GoTo SCRIPT
		Else
			' Renomeia Tabela...

			' Tabela Temporária!
			sNomeNovo = "CPA_PESSOA"
			vPassos.Push(10)
			GoTo RENOMEAR_TABELA
		End If

		RECRIACAO_TABELA_3: 
		'--------------------------------------------------
		' Criando essa Tabela novamente...
		'--------------------------------------------------

		sProcesso = "Recriando CPA_PESSOA"
		'¨Montando script...
		sComando = "CREATE " & mTableComplemento & " TABLE CPA_PESSOA ("
		sComando = sComando & "CodPessoa " + fTpDado(4, 0, True)
		sComando = sComando & "VIP " + fTpDado(3, 0, False)
		sComando = sComando & "TipoMarcacao " + fTpDado(3, 0, False)
		sComando = sComando & "MarcaIntervalo " + fTpDado(3, 0, False)
		sComando = sComando & "TipoHorario " + fTpDado(3, 0, False)
		sComando = sComando & "Cracha " + fTpDado(10, 50, False)
		sComando = sComando & "CarregadoREP " + fTpDado(3, 0, False)
		sComando = sComando & "Constraint PK_CPA_PESSOA "
		sComando = sComando & "Primary Key(CodPessoa)"

		'¨ Complemento de ORACLE
		If mClasseBD = 1 Then
			sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
			sComando = sComando & ") TABLESPACE " & gsTSDADOS
		Else
			sComando = sComando & ")"
		End If
		vPassos.Push(11)
		GoTo SCRIPT

		INCLUSAO_TABELA_3: 
		vPassos.Push(12)
		GoTo INCLUI_USANDO_TEMPORARIA


		PROXIMA_ALTERACAO: 
		'
		'--------------------------------------------------
		' >> TABELA: CPA_IMAGEM_PONTO - Colocando cracha
		'--------------------------------------------------
		'
		If fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Cracha") = False Then
			' This column is added by ALTER on every engine. It uses sInc rather than the sAlt
			' prefix used by the mClasseBD = 0 alters.
			sProcesso = "Alterando CPA_IMAGEM_PONTO"
			'¨ SE GUIA Usa qualquer outro conector, insira os passos dele aqui, para
			sComando = "ALTER TABLE CPA_IMAGEM_PONTO" & sInc & sAP
			sComando = sComando & "Cracha " & fTpDado(10, 50, False, 4)  'Depende
			sComando = sComando & sFP
			vPassos.Push(13)
			GoTo SCRIPT
		End If

		ATUALIZA_IMAGEM: 
		'
		'--------------------------------------------------
		' >> ATUALIZAR IMAGEM: CPA
		'--------------------------------------------------
		'
		If mClasseBD = 0 Then
			' The join forms on engine 0 and the other engines leave rows without a matching
			' person unchanged. The Oracle subquery sets Cracha to null on those rows.
			sComando = "UPDATE CPA_IMAGEM_PONTO INNER JOIN CPA_PESSOA ON CPA_IMAGEM_PONTO.CodPessoa = CPA_PESSOA.CodPessoa SET CPA_IMAGEM_PONTO.cracha = CPA_PESSOA.cracha"
		ElseIf mClasseBD = 1 Then
			sComando = "Update CPA_IMAGEM_PONTO set CPA_IMAGEM_PONTO.Cracha = (select CPA_PESSOA.Cracha from CPA_PESSOA where CPA_IMAGEM_PONTO.CodPessoa=CPA_PESSOA.CodPessoa)"
		Else
			sComando = "update CPA_IMAGEM_PONTO set CPA_IMAGEM_PONTO.Cracha = CPA_PESSOA.Cracha from CPA_PESSOA "
			sComando = sComando & " Where CPA_IMAGEM_PONTO.CodPessoa = CPA_PESSOA.CodPessoa"
		End If
		vPassos.Push(14)
		GoTo SCRIPT

		FIM: 
		'¨Finalização
		fSvcPack601 = ""

		FINALIZACAO: 
		oProg.CR_Termina()
		Exit Function

		TrataErro: 
		'¨Caso for executado direto enviar erro!
		sTextoErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sComando
		If MsgBox6(sTextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack601 = sTextoErro
		Resume FINALIZACAO
		Resume

		SCRIPT: 
		'¨Grava script no PostgrSQL, quando configurado para tal.
		AtualizaPostgres(sComando)


		' Executa Script
		mHdlADO.Execute(sComando)

		' Analise rápida:
		If mClasseBD = 0 Then
			i = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
			If i <> 0 Then
				j = InStr(sComando, "(")
				sTbTemp = Trim(Mid(sComando, i + Len("CREATE " & mTableComplemento & " TABLE"), j - i - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(sTbTemp)
			End If
		End If

		iConta = iConta + 1
		i = oProg.CR_SetProgresso(sProcesso, CShort(iConta * iIntervalo))
		DoEvents6()
		' SCRIPT is shared by every step and returns through the pop at RETORNO.
		GoTo RETORNO

		INCLUI_USANDO_TEMPORARIA: 
		' This does not pass through SCRIPT, so it is neither recorded by AtualizaPostgres nor
		' counted in progress. The T_ copy is kept after the insert.
		sComando = "INSERT INTO " & sNomeNovo & " SELECT * FROM T_" & sNomeNovo
		mHdlADO.Execute(sComando)
		DoEvents6()
		GoTo RETORNO

		RENOMEAR_TABELA: 
		'¨ Exclui a temporária antes de (SQL-SERVER c.ex.pode já ter criado uma tabela com mesmo nome)
		'¨ Para Access, não tem problema em estar fixo aqui.
		'¨
		' 1. Fazendo uma cópia EXATA de tabela
		' *Fazendo assim para que qualquer programa (ou atualização *nunca*, mude a estrutura
		' *da tabela T_xxx, pois essa tabela chave é que é usada para reconstrução das tabelas...
		' Without the table an earlier run already copied and dropped it, so its T_ copy holds the
		' only rows: it is kept for the reinsert after the table is created again.
		If Not fSeJaExisteTabela(sNomeNovo) Then GoTo RETORNO
		If mClasseBD = 1 Then
			' * A renomeação usando create é mais rápida que usando "insert into xxx"
			If fSeJaExisteTabela("T_" & sNomeNovo) Then mHdlADO.Execute("DROP TABLE T_" & sNomeNovo)
			' Oracle copies with CREATE TABLE AS SELECT. The original is dropped only after the
			' copy succeeds, unless the user continued past an error.
			sComando = "CREATE " & mTableComplemento & " TABLE T_" & sNomeNovo & " AS SELECT * FROM " & sNomeNovo
			mHdlADO.Execute(sComando)
			mHdlADO.Execute("DROP TABLE " & sNomeNovo)
		Else
			' Other engines copy with SELECT INTO. A leftover T_ table from an earlier run is
			' dropped first so the copy can be created.
			If fSeJaExisteTabela("T_" & sNomeNovo) Then mHdlADO.Execute("DROP TABLE T_" & sNomeNovo)
			sComando = "SELECT * INTO T_" & sNomeNovo & " FROM " & sNomeNovo
			mHdlADO.Execute(sComando)
			mHdlADO.Execute("DROP TABLE " & sNomeNovo)
		End If
		DoEvents6()

		RETORNO: 
		' An empty stack raises error 3 into TrataErro instead of falling out of the Select.
		If vPassos.Count = 0 Then Err().Raise(3)

		' Codes 1, 5 and 9 end the in-place alters. Codes 2 to 4, 6 to 8 and 10 to 12 walk the
		' copy, recreate and reinsert steps of each rebuilt table.
		Select Case vPassos.Pop
			Case 1
				GoTo ALTERACAO_1
			Case 2
				GoTo RECRIACAO_TABELA_1
			Case 3
				GoTo INCLUSAO_TABELA_1
			Case 4
				GoTo ALTERACAO_1
			Case 5
				GoTo ALTERACAO_2
			Case 6
				GoTo RECRIACAO_TABELA_2
			Case 7
				GoTo INCLUSAO_TABELA_2
			Case 8
				GoTo ALTERACAO_2
			Case 9
				GoTo PROXIMA_ALTERACAO
			Case 10
				GoTo RECRIACAO_TABELA_3
			Case 11
				GoTo INCLUSAO_TABELA_3
			Case 12
				GoTo PROXIMA_ALTERACAO
			Case 13
				GoTo ATUALIZA_IMAGEM
			Case 14
				GoTo FIM
		End Select

	End Function

End Module
