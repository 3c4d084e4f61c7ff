' Applies database update number 11 as one long function. Each step builds one SQL statement: an
' ALTER TABLE, a CREATE TABLE, or the DELETE and INSERT that record the version row. The step
' pushes its own number onto FileList and jumps to the shared Proximo block. Proximo executes the
' statement, advances the progress window and pops the number to jump to the label of the
' following step. Steps guarded by fSeJaExisteTabela or fSeJaExisteColuna fall through to the next
' label when the object already exists, so a rerun adds only what is missing. InicializaVariaveis
' must run before any ALTER is built, and for mClasseBD = 1 the tablespace globals must be set
' before any CREATE.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods

Partial Module Pack2
	
	''' <summary>
	''' Returns an empty string when every step has run. Otherwise it returns the tablespace message
	''' or the error text chosen in Erro, so the caller can tell success from failure by checking
	''' for an empty result.
	''' </summary>
	Public Function fSvcPack11() As String
		' Serves as a one-entry return stack. Each step pushes its own number before jumping to
		' Proximo, and proximorecord pops it to choose the label that follows that step. Every
		' push is followed by exactly one pop before the next push, so at most one number is ever
		' on it.
		Dim FileList As New Stack(Of Integer)
		' Any runtime error from here on goes to Erro, including a failed Execute or a failed
		' existence check. There the user decides whether the chain goes on or stops.
		On Error GoTo Erro
		Dim sSql As String = ""
		' Holds the description of the current step. It is shown as the progress caption and
		' quoted in the error message, so each step sets it before building its SQL.
		Dim sEtapa As String = ""
		' Counts only the statements actually executed, so steps skipped by an existence check do
		' not advance the progress bar.
		Dim iSequencia As Short
		' Progress points added per executed statement. It is multiplied by iSequencia in Proximo.
		Dim fFim As Double
		Dim sNomeTabela As String = ""
		' Holds the InStr result in Proximo and also receives the return value of CR_SetProgresso.
		' Between the two it is not carried from step to step.
		Dim iPos As Short
		Dim iTemp As Short
		Dim sMsgErro As String = ""
		Dim sCriaCampo As String = ""
		Dim sAlteraCampo As String = ""
		Dim sAP As String = ""
		Dim sFP As String = ""
		
		' The window is made non-interruptible, so the user cannot stop the chain halfway. The
		' only way out once statements start is the No answer in Erro.
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização #11"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		' Each executed statement adds 2 points. If all 47 statements run, the bar reaches 47 * 2
		' = 94 before FimSetaVersao sets it to 100. If every guarded step is skipped, only the 6
		' unconditional statements run, giving 12 before the jump to 100.
		fFim = 2
		iSequencia = 0
		
		' Shows the opening stage at fFim * 1 = 2 before any statement runs.
		oProg.CR_SetProgresso("Verificação", fFim * 1)
		' Lets the progress window repaint before the possibly modal tablespace dialog or the
		' first statement.
		DoEvents6()
		
		' Only mClasseBD = 1 appends tablespace clauses to the CREATE statements, so the names are
		' requested only for that class and only when either one is blank.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sEtapa = "Solicitação Tablespaces"
			' Shows the dialog modally (first argument 1), so gfTSStatus is read only after the
			' user closes it.
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack11 = "Tablespaces não informadas!"
				' Closes the progress window itself, because this early exit does not pass through
				' Termina.
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' The four fragments are filled once and reused by every ALTER below. Statements are built
		' as ALTER TABLE name, then sCriaCampo or sAlteraCampo, then sAP, then the
		' column, then sFP.
		Call InicializaVariaveis(sAlteraCampo, sCriaCampo, sAP, sFP)
		
		' Has no existence check, so this column change runs on every execution of the update. It
		' uses sAlteraCampo rather than sCriaCampo because the column already exists.
		sEtapa = "Alterando RES_TPQUESTAO_TITCOL"
		sSql = "ALTER TABLE RES_TPQUESTAO_TITCOL" & sAlteraCampo & sAP
		' In a single-column ALTER the fourth argument of fTpDado is 2. Multi-column ALTERs below
		' pass 3 for every column except the last, which passes 4, and CREATE statements pass 0.
		sSql = sSql & "etcTituloColuna " & fTpDado(10, 80, False, 2)
		sSql = sSql & sFP
		' Pushing 1 makes proximorecord's Case 1 resume at AlteraRais once this statement has run.
		FileList.Push(1)
		GoTo Proximo
		
' Reached only through Case 1. Like the first step it is unconditional and always executes.
AlteraRais: 
		sEtapa = "Alterando RAIS"
		sSql = "ALTER TABLE RAIS" & sAlteraCampo & sAP
		sSql = sSql & "raiNome " & fTpDado(10, 52, False, 2)
		sSql = sSql & sFP
		FileList.Push(2)
		GoTo Proximo
		
AlteraEntrDeslQuestao: 
		' When the column already exists, none of the block runs. Control falls into
		' CriaCadastroEmail with nothing executed, pushed or counted.
		If fSeJaExisteColuna("RES_ENTRDESL_QUESTAO", "eqsTexto1") = False Then
			sEtapa = "Alterando RES_ENTRDESL_QUESTAO"
			sSql = "ALTER TABLE RES_ENTRDESL_QUESTAO" & sCriaCampo & sAP
			sSql = sSql & "eqsTexto1 " & fTpDado(10, 250, False, 2)
			sSql = sSql & sFP
			FileList.Push(3)
			GoTo Proximo
		End If
		
CriaCadastroEmail: 
		If fSeJaExisteTabela("EML_CADASTRO_EMAIL") = False Then
			sEtapa = "Criando EML_CADASTRO_EMAIL"
			' mTableComplemento sits between CREATE and TABLE. Proximo searches for exactly this
			' text to cut out the table name, so the two places must build the prefix the same
			' way.
			sSql = "CREATE " & mTableComplemento & " TABLE EML_CADASTRO_EMAIL ("
			' A True third argument appears on the columns named in the Primary Key clause of each
			' CREATE, here only CodTipoEmail.
			sSql = sSql & "CodTipoEmail " & fTpDado(10, 10, True, 0)
			sSql = sSql & "Descricao " & fTpDado(10, 70, False, 0)
			sSql = sSql & "CodEmailCorp " & fTpDado(10, 10, False, 0)
			sSql = sSql & "TipoEmail " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Habilitado " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Automatico " & fTpDado(3, 0, False, 0)
			sSql = sSql & "AnexoEmail " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail5 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail6 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail7 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail8 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail9 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "TextoEmail10 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_CADEMAIL "
			sSql = sSql & "Primary Key(CodTipoEmail)"
			' For mClasseBD = 1 the column list is closed after the index tablespace clause, then
			' the data tablespace follows. Other classes just close the parenthesis.
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			' Pushed only when the table was missing. If it exists, control falls into
			' CriaEmailCorporativo without passing through Proximo.
			FileList.Push(4)
			GoTo Proximo
		End If
		
CriaEmailCorporativo: 
		If fSeJaExisteTabela("EML_EMAIL_CORPORATIVO") = False Then
			sEtapa = "Criando EML_EMAIL_CORPORATIVO"
			sSql = "CREATE " & mTableComplemento & " TABLE EML_EMAIL_CORPORATIVO ("
			sSql = sSql & "CodEmailCorp " & fTpDado(10, 10, True, 0)
			sSql = sSql & "Descricao " & fTpDado(10, 70, False, 0)
			sSql = sSql & "EmailCorporativo " & fTpDado(10, 250, False, 0)
			sSql = sSql & "SenhaEmail " & fTpDado(10, 70, False, 0)
			sSql = sSql & "Constraint PK_EMAILCORPAT "
			sSql = sSql & "Primary Key(CodEmailCorp)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(5)
			GoTo Proximo
		End If
		
CriaServidorEmail: 
		If fSeJaExisteTabela("EML_SERVIDOR_EMAIL") = False Then
			sEtapa = "Criando EML_SERVIDOR_EMAIL"
			sSql = "CREATE " & mTableComplemento & " TABLE EML_SERVIDOR_EMAIL ("
			sSql = sSql & "CodServidor " & fTpDado(10, 50, True, 0)
			sSql = sSql & "Descricao " & fTpDado(10, 70, False, 0)
			sSql = sSql & "Abrangencia " & fTpDado(3, 0, False, 0)
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, False, 0)
			sSql = sSql & "NroFilial " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Habilitado " & fTpDado(3, 0, False, 0)
			sSql = sSql & "SMTP " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Porta " & fTpDado(3, 0, False, 0)
			sSql = sSql & "SSL " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Constraint PK_SERVEMAIL "
			sSql = sSql & "Primary Key(CodServidor)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(6)
			GoTo Proximo
		End If
		
CriaPessoaPreferencia: 
		' Creates a table keyed only by CodPessoa, so it holds at most one row of these
		' preferences per person.
		If fSeJaExisteTabela("PESSOA_PREFERENCIA") = False Then
			sEtapa = "Criando PESSOA_PREFERENCIA"
			sSql = "CREATE " & mTableComplemento & " TABLE PESSOA_PREFERENCIA ("
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "Hobbies1 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Hobbies2 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Hobbies3 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Hobbies4 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Preferencias1 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Preferencias2 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Preferencias3 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Preferencias4 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Reconhecimento1 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Reconhecimento2 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Reconhecimento3 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Reconhecimento4 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Restricoes1 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Restricoes2 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Restricoes3 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Restricoes4 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Sugestoes1 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Sugestoes2 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Sugestoes3 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "Sugestoes4 " & fTpDado(10, 255, False, 0)
			sSql = sSql & "TamCalcado " & fTpDado(3, 0, False, 0)
			sSql = sSql & "TamCamisa " & fTpDado(3, 0, False, 0)
			sSql = sSql & "TamCalca " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Primary Key(CodPessoa)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(7)
			GoTo Proximo
		End If
		
AlteraPrestadorHabilitado: 
		If fSeJaExisteColuna("PRESTADOR_BENEFICIO", "prsHabilitado") = False Then
			sEtapa = "Alterando PRESTADOR_BENEFICIO"
			' Each new PRESTADOR_BENEFICIO column has its own guard and its own statement. An
			' existing prsHabilitado therefore does not stop prsTipoFornecedor or prsClinica from
			' being added on a rerun.
			sSql = "ALTER TABLE PRESTADOR_BENEFICIO" & sCriaCampo & sAP
			sSql = sSql & "prsHabilitado " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(8)
			GoTo Proximo
		End If
		
AlteraPrestadorTipoFornec: 
		If fSeJaExisteColuna("PRESTADOR_BENEFICIO", "prsTipoFornecedor") = False Then
			sEtapa = "Alterando PRESTADOR_BENEFICIO"
			sSql = "ALTER TABLE PRESTADOR_BENEFICIO" & sCriaCampo & sAP
			' Uses width 8, the same width as cadCodDetAssunto in the TPFORNEC table created a few
			' steps later.
			sSql = sSql & "prsTipoFornecedor " & fTpDado(10, 8, False, 2)
			sSql = sSql & sFP
			FileList.Push(9)
			GoTo Proximo
		End If
		
AlteraSindicato: 
		If fSeJaExisteColuna("SINDICATO", "sinHabilitado") = False Then
			sEtapa = "Alterando SINDICATO"
			sSql = "ALTER TABLE SINDICATO" & sCriaCampo & sAP
			sSql = sSql & "sinHabilitado " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(10)
			GoTo Proximo
		End If
		
AlteraTipoPlano: 
		If fSeJaExisteColuna("TIPO_PLANO", "tplHabilitado") = False Then
			sEtapa = "Alterando TIPO_PLANO"
			sSql = "ALTER TABLE TIPO_PLANO" & sCriaCampo & sAP
			sSql = sSql & "tplHabilitado " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(11)
			GoTo Proximo
		End If
		
CriaTpFornec: 
		If fSeJaExisteTabela("TPFORNEC") = False Then
			sEtapa = "Criando TPFORNEC"
			sSql = "CREATE " & mTableComplemento & " TABLE TPFORNEC ("
			sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True, 0)
			sSql = sSql & "cadDenominacao " & fTpDado(10, 50, False, 0)
			sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
			sSql = sSql & "Constraint PK_TPFORNEC "
			sSql = sSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(12)
			GoTo Proximo
		End If
		
AlteraFuncRequisVaga: 
		' PESSOA_FUNC receives five columns in five separately guarded statements. LOTE_INFO_ADM
		' gets the same five columns with the lia prefix right after, each with its own guard.
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuRequisVaga") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			sSql = sSql & "pfuRequisVaga " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(13)
			GoTo Proximo
		End If
		
AlteraFuncDireitoBaixada: 
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuDireitoBaixada") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			sSql = sSql & "pfuDireitoBaixada " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(14)
			GoTo Proximo
		End If
		
AlteraFuncAlojar: 
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuAlojar") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			sSql = sSql & "pfuAlojar " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(15)
			GoTo Proximo
		End If
		
AlteraFuncTipoAlojamento: 
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuTipoAlojamento") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			' Uses width 10, the same as cadCodDetAssunto of TIPOALOJ and alcCodAlojamento of
			' ALJ_CAD_ALOJAMENTO created later.
			sSql = sSql & "pfuTipoAlojamento " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(16)
			GoTo Proximo
		End If
		
AlteraFuncCodAlojamento: 
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuCodAlojamento") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			sSql = sSql & "pfuCodAlojamento " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(17)
			GoTo Proximo
		End If
		
AlteraLoteRequisVaga: 
		' Same pattern as the PESSOA_FUNC columns. Each column is checked and added on its own, so
		' a partial earlier run is completed column by column.
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaRequisVaga") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaRequisVaga " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(18)
			GoTo Proximo
		End If
		
AlteraLoteDireitoBaixada: 
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaDireitoBaixada") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaDireitoBaixada " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(19)
			GoTo Proximo
		End If
		
AlteraLoteAlojar: 
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaAlojar") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaAlojar " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(20)
			GoTo Proximo
		End If
		
AlteraLoteTipoAlojamento: 
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaTipoAlojamento") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaTipoAlojamento " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(21)
			GoTo Proximo
		End If
		
AlteraLoteCodAlojamento: 
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaCodAlojamento") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaCodAlojamento " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(22)
			GoTo Proximo
		End If
		
AlteraProcSeletivo: 
		' Only pslCodRequisitante is checked, yet the statement adds ten columns together. If that
		' column exists all ten are skipped; if it is missing all ten are added in one ALTER.
		If fSeJaExisteColuna("RES_PROC_SELETIVO", "pslCodRequisitante") = False Then
			sEtapa = "Alterando RES_PROC_SELETIVO"
			sSql = "ALTER TABLE RES_PROC_SELETIVO" & sCriaCampo & sAP
			sSql = sSql & "pslCodRequisitante " & fTpDado(4, 0, False, 3)
			sSql = sSql & "pslPeriodo " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pslTipoSalario " & fTpDado(10, 1, False, 3)
			sSql = sSql & "pslSalario " & fTpDado(7, 0, False, 3)
			sSql = sSql & "pslCodHorario " & fTpDado(10, 8, False, 3)
			sSql = sSql & "pslVagasAdmitidas " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pslCandProcesso " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pslQtdeDisponivel " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pslCandPreAdm " & fTpDado(3, 0, False, 3)
			' As the last column of the multi-column ALTER, it passes 4 instead of 3. Adding a
			' column after it means moving the 4 to the new last column.
			sSql = sSql & "pslVagasDispCPreAdm " & fTpDado(3, 0, False, 4)
			sSql = sSql & sFP
			FileList.Push(23)
			GoTo Proximo
		End If
		
AlteraPessoaCandidato: 
		' The whole multi-column ALTER depends on pcaCodProcSeletivo alone. Its presence skips
		' every column listed below, and its absence adds them all in one statement.
		If fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaCodProcSeletivo") = False Then
			sEtapa = "Alterando PESSOA_CANDIDATO"
			sSql = "ALTER TABLE PESSOA_CANDIDATO" & sCriaCampo & sAP
			sSql = sSql & "pcaCodProcSeletivo " & fTpDado(10, 8, False, 3)
			sSql = sSql & "pcaTipoSalario " & fTpDado(10, 1, False, 3)
			sSql = sSql & "pcaCodHorario " & fTpDado(10, 8, False, 3)
			sSql = sSql & "pcaSalario " & fTpDado(7, 0, False, 3)
			sSql = sSql & "pcaDataRecrutamento " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDireitoBaixada " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaRequisVaga " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaAlojar " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaTipoAlojamento " & fTpDado(10, 10, False, 3)
			sSql = sSql & "pcaCodAlojamento " & fTpDado(10, 10, False, 3)
			sSql = sSql & "pcaSituacao " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaObservacaoVaga1 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga2 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga3 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga4 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga5 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga6 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga7 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga8 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga9 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoVaga10 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaDataSolicDoc " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataRetDoc " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataEncamExames " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaCodClinica " & fTpDado(10, 8, False, 3)
			sSql = sSql & "pcaDataChegadaPrevista " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataRecAso " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataRecAsoArea " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataAdmAprovada " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaCodBancoPgto " & fTpDado(10, 8, False, 3)
			sSql = sSql & "pcaNroDigCCorrente " & fTpDado(10, 20, False, 3)
			sSql = sSql & "pcaObservacaoFase1 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase2 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase3 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase4 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase5 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase6 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase7 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase8 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase9 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoFase10 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaNumeroIF " & fTpDado(10, 20, False, 3)
			sSql = sSql & "pcaDataSolicCracha " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaCracha " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaAutorizDirigir " & fTpDado(3, 0, False, 3)
			sSql = sSql & "pcaDataLibCracha " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataEntrFuncArea " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataProtocoloIF " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaDataAssinContr " & fTpDado(8, 0, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF1 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF2 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF3 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF4 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF5 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF6 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF7 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF8 " & fTpDado(10, 250, False, 3)
			sSql = sSql & "pcaObservacaoSolicIF9 " & fTpDado(10, 250, False, 3)
			' Passes 4 because it is the last column before sFP. Every earlier column in this
			' statement passes 3.
			sSql = sSql & "pcaObservacaoSolicIF10 " & fTpDado(10, 250, False, 4)
			sSql = sSql & sFP
			FileList.Push(24)
			GoTo Proximo
		End If
		
CriaCandidatoTrein: 
		If fSeJaExisteTabela("PESSOA_CANDIDATO_TREIN") = False Then
			sEtapa = "Criando PESSOA_CANDIDATO_TREIN"
			' All five columns passed True here form the composite key named in the Primary Key
			' clause below.
			sSql = "CREATE " & mTableComplemento & " TABLE PESSOA_CANDIDATO_TREIN ("
			sSql = sSql & "pctCodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "pctCodProcSeletivo " & fTpDado(10, 8, True, 0)
			sSql = sSql & "pctCodEmpresaCurso " & fTpDado(10, 3, True, 0)
			sSql = sSql & "pctCodCurso " & fTpDado(10, 8, True, 0)
			sSql = sSql & "pctDataPriDiaTrein " & fTpDado(8, 0, True, 0)
			sSql = sSql & "pctDataSegDiaTrein " & fTpDado(8, 0, False, 0)
			sSql = sSql & "pctSituacao " & fTpDado(3, 0, False, 0)
			sSql = sSql & "pctObservacao1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao5 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao6 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao7 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao8 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao9 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pctObservacao10 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_PESCANDTREIN "
			sSql = sSql & "Primary Key(pctCodPessoa, pctCodProcSeletivo, pctCodEmpresaCurso, pctCodCurso,pctDataPriDiaTrein)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(25)
			GoTo Proximo
		End If
		
CriaCandidatoHistSit: 
		If fSeJaExisteTabela("PESSOA_CANDIDATO_HIST_SIT") = False Then
			sEtapa = "Criando PESSOA_CANDIDATO_HIST_SIT"
			sSql = "CREATE " & mTableComplemento & " TABLE PESSOA_CANDIDATO_HIST_SIT ("
			' The key is person, selective process and situation date, so one person can have
			' several situation rows for the same process on different dates.
			sSql = sSql & "pchCodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "pchCodProcSeletivo " & fTpDado(10, 8, True, 0)
			sSql = sSql & "pchDataSituacao " & fTpDado(8, 0, True, 0)
			sSql = sSql & "pchSituacao " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Constraint PK_PESCANDHSSIT "
			sSql = sSql & "Primary Key(pchCodPessoa, pchCodProcSeletivo, pchDataSituacao)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(26)
			GoTo Proximo
		End If
		
CriaCandidatoHistSel: 
		If fSeJaExisteTabela("PESSOA_CANDIDATO_HIST_SEL") = False Then
			sEtapa = "Criando PESSOA_CANDIDATO_HIST_SEL"
			sSql = "CREATE " & mTableComplemento & " TABLE PESSOA_CANDIDATO_HIST_SEL ("
			' The key clause names only pcpCodPessoa and pcpCodProcSeletivo, so only one row per
			' person and process can be stored.
			sSql = sSql & "pcpCodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "pcpCodProcSeletivo " & fTpDado(10, 8, True, 0)
			sSql = sSql & "pcpDataRecrutamento " & fTpDado(8, 0, True, 0)
			sSql = sSql & "pcpTipoSalario " & fTpDado(10, 1, False, 0)
			sSql = sSql & "pcpCodHorario " & fTpDado(10, 8, False, 0)
			sSql = sSql & "pcpSalario " & fTpDado(7, 0, False, 0)
			sSql = sSql & "pcpDireitoBaixada " & fTpDado(3, 0, False, 0)
			sSql = sSql & "pcpRequisVaga " & fTpDado(3, 0, False, 0)
			sSql = sSql & "pcpAlojar " & fTpDado(3, 0, False, 0)
			sSql = sSql & "pcpTipoAlojamento " & fTpDado(10, 10, False, 0)
			sSql = sSql & "pcpCodAlojamento " & fTpDado(10, 10, False, 0)
			sSql = sSql & "pcpSituacao " & fTpDado(3, 0, False, 0)
			sSql = sSql & "pcpObservacaoVaga1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga5 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga6 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga7 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga8 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga9 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "pcpObservacaoVaga10 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_PESCANDHSSEL "
			sSql = sSql & "Primary Key(pcpCodPessoa, pcpCodProcSeletivo)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(27)
			GoTo Proximo
		End If
		
CriaTipoAloj: 
		If fSeJaExisteTabela("TIPOALOJ") = False Then
			sEtapa = "Criando TIPOALOJ"
			sSql = "CREATE " & mTableComplemento & " TABLE TIPOALOJ ("
			' The code width 10 matches the TipoAlojamento columns added to PESSOA_FUNC,
			' LOTE_INFO_ADM and PESSOA_CANDIDATO above.
			sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
			sSql = sSql & "cadDenominacao " & fTpDado(10, 50, False, 0)
			sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
			sSql = sSql & "Constraint PK_TIPOALOJ "
			sSql = sSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(28)
			GoTo Proximo
		End If
		
CriaBxdBenef: 
		If fSeJaExisteTabela("BXDBENEF") = False Then
			sEtapa = "Criando BXDBENEF"
			sSql = "CREATE " & mTableComplemento & " TABLE BXDBENEF ("
			' The code width 2 matches the TpBenef columns of BXD_BAIXADA, BXD_HIST_BAIXADA and
			' BXD_MUNICIPIO.
			sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 2, True, 0)
			sSql = sSql & "cadDenominacao " & fTpDado(10, 50, False, 0)
			sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
			sSql = sSql & "Constraint PK_BXDBENEF "
			sSql = sSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(29)
			GoTo Proximo
		End If
		
CriaBaixada: 
		If fSeJaExisteTabela("BXD_BAIXADA") = False Then
			sEtapa = "Criando BXD_BAIXADA"
			sSql = "CREATE " & mTableComplemento & " TABLE BXD_BAIXADA ("
			' Keyed by CodPessoa alone, so each person has at most one row here.
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "TpBenef " & fTpDado(10, 2, False, 0)
			sSql = sSql & "DtInicBenef " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtInicDireito " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
			sSql = sSql & "Intervalo " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Baixadas " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Observacao1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_BAIXADA "
			sSql = sSql & "Primary Key(CodPessoa)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(30)
			GoTo Proximo
		End If
		
CriaBaixadaDet: 
		If fSeJaExisteTabela("BXD_BAIXADA_DET") = False Then
			sEtapa = "Criando BXD_BAIXADA_DET"
			sSql = "CREATE " & mTableComplemento & " TABLE BXD_BAIXADA_DET ("
			' The primary key is CodPessoa alone, so the detail table also holds at most one row
			' per person despite its date columns.
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "InicDireito " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Compet " & fTpDado(4, 0, False, 0)
			sSql = sSql & "DtCadastro " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtViagem " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtRetorno " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DiasUteis " & fTpDado(3, 0, False, 0)
			sSql = sSql & "DtCompensacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtDireitoProx " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtFolga " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Status " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Observacao1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
			sSql = sSql & "IdSelecao " & fTpDado(10, 20, False, 0)
			sSql = sSql & "Constraint PK_BAIXADADET "
			sSql = sSql & "Primary Key(CodPessoa)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(31)
			GoTo Proximo
		End If
		
CriaHistBaixada: 
		If fSeJaExisteTabela("BXD_HIST_BAIXADA") = False Then
			sEtapa = "Criando BXD_HIST_BAIXADA"
			sSql = "CREATE " & mTableComplemento & " TABLE BXD_HIST_BAIXADA ("
			' The key clause is CodPessoa, DtInicDir and Status, so the same person and start date
			' can appear once per status value.
			sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "DtInicDir " & fTpDado(8, 0, True, 0)
			sSql = sSql & "Status " & fTpDado(3, 0, True, 0)
			sSql = sSql & "TpBenef " & fTpDado(10, 2, False, 0)
			sSql = sSql & "DtCadastro " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtViagem " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtRetorno " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtCompensacao " & fTpDado(8, 0, False, 0)
			sSql = sSql & "DtFolga " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
			sSql = sSql & "DiasUteis " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Baixadas " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Observacao1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Observacao4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_BAIXADAHIST "
			sSql = sSql & "Primary Key(CodPessoa,DtInicDir,Status)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(32)
			GoTo Proximo
		End If
		
CriaBxdMunicipio: 
		If fSeJaExisteTabela("BXD_MUNICIPIO") = False Then
			sEtapa = "Criando BXD_MUNICIPIO"
			sSql = "CREATE " & mTableComplemento & " TABLE BXD_MUNICIPIO ("
			' The key clause combines company, branch, benefit type and municipality, with one
			' Valor per combination.
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "Filial " & fTpDado(3, 0, True, 0)
			sSql = sSql & "TpBenef " & fTpDado(10, 2, True, 0)
			sSql = sSql & "CodMunicipio " & fTpDado(4, 0, True, 0)
			sSql = sSql & "Valor " & fTpDado(7, 0, False, 0)
			sSql = sSql & "Constraint PK_MUNBXD "
			sSql = sSql & "Primary Key(CodEmpresa,Filial,TpBenef, CodMunicipio)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(33)
			GoTo Proximo
		End If
		
AlteraPrestadorClinica: 
		If fSeJaExisteColuna("PRESTADOR_BENEFICIO", "prsClinica") = False Then
			sEtapa = "Alterando PRESTADOR_BENEFICIO"
			sSql = "ALTER TABLE PRESTADOR_BENEFICIO" & sCriaCampo & sAP
			sSql = sSql & "prsClinica " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(34)
			GoTo Proximo
		End If
		
CriaCadAlojamento: 
		If fSeJaExisteTabela("ALJ_CAD_ALOJAMENTO") = False Then
			sEtapa = "Criando ALJ_CAD_ALOJAMENTO"
			sSql = "CREATE " & mTableComplemento & " TABLE ALJ_CAD_ALOJAMENTO ("
			' Keyed by company and accommodation code, so the same code may exist under different
			' companies.
			sSql = sSql & "alcCodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "alcCodAlojamento " & fTpDado(10, 10, True, 0)
			sSql = sSql & "alcRazaoSocial " & fTpDado(10, 70, False, 0)
			sSql = sSql & "alcTipoAlojamento " & fTpDado(10, 10, False, 0)
			sSql = sSql & "alcNomeFantasia " & fTpDado(10, 70, False, 0)
			sSql = sSql & "alcTipoEmpresa " & fTpDado(3, 0, False, 0)
			sSql = sSql & "alcCGCCompleto " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcCEINumero " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcCPFNumeroDigito " & fTpDado(10, 15, False, 0)
			sSql = sSql & "alcInscrEstadual " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcInscrMunicipal " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcEndRua " & fTpDado(10, 70, False, 0)
			sSql = sSql & "alcEndNumero " & fTpDado(10, 10, False, 0)
			sSql = sSql & "alcEndComplem " & fTpDado(10, 30, False, 0)
			sSql = sSql & "alcEndBairro " & fTpDado(10, 40, False, 0)
			sSql = sSql & "alcEndCidade " & fTpDado(10, 40, False, 0)
			sSql = sSql & "alcEndEstado " & fTpDado(10, 2, False, 0)
			sSql = sSql & "alcEndCEP " & fTpDado(10, 8, False, 0)
			sSql = sSql & "alcTelefone " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcRamal " & fTpDado(10, 10, False, 0)
			sSql = sSql & "alcFax " & fTpDado(10, 20, False, 0)
			sSql = sSql & "alcNomeContato " & fTpDado(10, 70, False, 0)
			sSql = sSql & "alcReserva " & fTpDado(10, 30, False, 0)
			sSql = sSql & "alcEmail " & fTpDado(10, 100, False, 0)
			sSql = sSql & "alcNroVagas " & fTpDado(4, 0, False, 0)
			sSql = sSql & "alcVagasOcup " & fTpDado(4, 0, False, 0)
			sSql = sSql & "alcNroVagasDisp " & fTpDado(4, 0, False, 0)
			sSql = sSql & "Constraint PK_ALJCADALOJ "
			sSql = sSql & "Primary Key(alcCodEmpresa,alcCodAlojamento)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(35)
			GoTo Proximo
		End If
		
CriaCtrlAlojamento: 
		If fSeJaExisteTabela("ALJ_CTRL_ALOJAMENTO") = False Then
			sEtapa = "Criando ALJ_CTRL_ALOJAMENTO"
			sSql = "CREATE " & mTableComplemento & " TABLE ALJ_CTRL_ALOJAMENTO ("
			sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "NroEstacao " & fTpDado(4, 0, True, 0)
			sSql = sSql & "Dia " & fTpDado(3, 0, True, 0)
			sSql = sSql & "Antigo " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Entrada " & fTpDado(3, 0, False, 0)
			sSql = sSql & "Saida " & fTpDado(3, 0, False, 0)
			' CodAlojamento is declared last, yet it is marked True and sits third in the key
			' clause. Key order follows the Primary Key text, not the column order.
			sSql = sSql & "CodAlojamento " & fTpDado(10, 10, True, 0)
			sSql = sSql & "Constraint PK_CTRLALOJ "
			sSql = sSql & "Primary Key(CodEmpresa,NroEstacao,CodAlojamento,Dia)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(36)
			GoTo Proximo
		End If
		
CriaVincAlojamento: 
		If fSeJaExisteTabela("ALJ_VINC_ALOJAMENTO") = False Then
			sEtapa = "Criando ALJ_VINC_ALOJAMENTO"
			sSql = "CREATE " & mTableComplemento & " TABLE ALJ_VINC_ALOJAMENTO ("
			' The entry date is part of the key, so one person can have several links to the same
			' accommodation with different entry dates.
			sSql = sSql & "alvCodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "alvCodEmpresa " & fTpDado(10, 3, True, 0)
			sSql = sSql & "alvCodAlojamento " & fTpDado(10, 10, True, 0)
			sSql = sSql & "alvDataEntrada " & fTpDado(8, 0, True, 0)
			sSql = sSql & "alvDataSaida " & fTpDado(8, 0, False, 0)
			sSql = sSql & "alvObservacao1 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao2 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao3 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao4 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao5 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao6 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao7 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao8 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao9 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "alvObservacao10 " & fTpDado(10, 250, False, 0)
			sSql = sSql & "Constraint PK_ALJVINCALOJ "
			sSql = sSql & "Primary Key(alvCodPessoa,alvCodEmpresa,alvCodAlojamento,alvDataEntrada)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(37)
			GoTo Proximo
		End If
		
AlteraCursoExigido: 
		' The two TRN_CURSO columns are guarded and added separately, like the other single-column
		' additions.
		If fSeJaExisteColuna("TRN_CURSO", "crsExigido") = False Then
			sEtapa = "Alterando TRN_CURSO"
			sSql = "ALTER TABLE TRN_CURSO" & sCriaCampo & sAP
			sSql = sSql & "crsExigido " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(38)
			GoTo Proximo
		End If
		
AlteraCursoTreinamento: 
		If fSeJaExisteColuna("TRN_CURSO", "crsTreinamento") = False Then
			sEtapa = "Alterando TRN_CURSO"
			sSql = "ALTER TABLE TRN_CURSO" & sCriaCampo & sAP
			sSql = sSql & "crsTreinamento " & fTpDado(3, 0, False, 2)
			sSql = sSql & sFP
			FileList.Push(39)
			GoTo Proximo
		End If
		
AlteraFuncSubContratado: 
		If fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSubContratado") = False Then
			sEtapa = "Alterando PESSOA_FUNC"
			sSql = "ALTER TABLE PESSOA_FUNC" & sCriaCampo & sAP
			sSql = sSql & "pfuCodSubContratado " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(40)
			GoTo Proximo
		End If
		
AlteraLoteSubContratado: 
		If fSeJaExisteColuna("LOTE_INFO_ADM", "liaCodSubContratado") = False Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			sSql = "ALTER TABLE LOTE_INFO_ADM" & sCriaCampo & sAP
			sSql = sSql & "liaCodSubContratado " & fTpDado(10, 10, False, 2)
			sSql = sSql & sFP
			FileList.Push(41)
			GoTo Proximo
		End If
		
CriaSubContr: 
		If fSeJaExisteTabela("SUBCONTR") = False Then
			sEtapa = "Criando SUBCONTR"
			sSql = "CREATE " & mTableComplemento & " TABLE SUBCONTR ("
			' The code width 10 matches pfuCodSubContratado and liaCodSubContratado added just
			' above.
			sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
			sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 0)
			sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
			sSql = sSql & "Constraint PK_SUBCONTR "
			sSql = sSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(42)
			GoTo Proximo
		End If
		
AlteraCaracteristicaDetalhe: 
		' Unconditional column change that sets cadDenominacao to width 100. It runs on every
		' execution, like the first two steps.
		sEtapa = "Alterando CARACTERISTICA_DETALHE"
		sSql = "ALTER TABLE CARACTERISTICA_DETALHE" & sAlteraCampo & sAP
		sSql = sSql & "cadDenominacao " & fTpDado(10, 100, False, 2)
		sSql = sSql & sFP
		FileList.Push(43)
		GoTo Proximo
		
AlteraEntrDeslTabImp: 
		' Also unconditional, with the same width 80 as etcTituloColuna in the first step.
		sEtapa = "Alterando RES_ENTRDESL_TABIMP"
		sSql = "ALTER TABLE RES_ENTRDESL_TABIMP" & sAlteraCampo & sAP
		sSql = sSql & "etiTituloColuna " & fTpDado(10, 80, False, 2)
		sSql = sSql & sFP
		FileList.Push(44)
		GoTo Proximo
		
CriaEmlAviso: 
		If fSeJaExisteTabela("EML_AVISO") = False Then
			sEtapa = "Criando EML_AVISO"
			sSql = "CREATE " & mTableComplemento & " TABLE EML_AVISO ("
			' The key of person and notice code allows only one send-date row for each notice per
			' person.
			sSql = sSql & "emlCodPessoa " & fTpDado(4, 0, True, 0)
			sSql = sSql & "emlCodAviso " & fTpDado(3, 0, True, 0)
			sSql = sSql & "emlDataEnvio " & fTpDado(8, 0, False, 0)
			sSql = sSql & "Constraint PK_EML_AVISO "
			sSql = sSql & "Primary Key(emlCodPessoa, emlCodAviso)"
			If mClasseBD = 1 Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
			FileList.Push(45)
			GoTo Proximo
		End If
		
AlteraDbVersao: 
		' Deleting any existing '7750SP11' row first means the following INSERT leaves one version
		' row even when the update is run again.
		sEtapa = "Alterando DB_VERSAO"
		sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP11'"
		FileList.Push(46)
		GoTo Proximo
		
SetaVersao: 
		' The INSERT has no column list, so its two values must match DB_VERSAO's column count and
		' order: the version text, then the date.
		sSql = "INSERT INTO DB_VERSAO VALUES("
		' Today's date is first formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit
		' with mClasseBD, so the date literal is built for the current database class.
		sSql = sSql & "'7750SP11'," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
		' Pushing 47 sends control to FimSetaVersao after the insert, which ends the chain.
		FileList.Push(47)
		GoTo Proximo
		
FimSetaVersao: 
		' Forces the bar to 100 whatever iSequencia reached, since skipped steps never added their
		' points.
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		' An empty string is the success result. Both error exits return non-empty text.
		fSvcPack11 = ""
		
' Shared by the success path and by the No answer in Erro, so the progress window is closed on
' both.
Termina: 
		oProg.CR_Termina()
		Exit Function
		
Erro: 
		' The message shows "(number)-description", then the step description and the failing SQL
		' on their own lines. The user can see exactly which statement broke.
		sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sEtapa & vbCrLf & sSql
		
		' The question is appended directly to the message. Yes continues the update and No aborts
		' it with the message as the result.
		If MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resumes at the statement after the one that failed. For a failed Execute this means
			' the step is still counted and the chain moves on without that change being applied.
			Resume Next
		Else
			fSvcPack11 = sMsgErro
			' Clears the error and jumps to Termina, so the progress window closes and the caller
			' receives sMsgErro.
			Resume Termina
		End If
		
' Shared execution block that every step reaches by GoTo after pushing its number. It acts as a
' subroutine whose return address is on FileList.
Proximo: 
		' Runs on every statement before it is executed, whatever mClasseBD is.
		Call AtualizaPostgres(sSql)
		' Executes the statement on the ADO connection. If it fails, control goes to Erro before
		' the progress counter is advanced.
		mHdlADO.Execute(sSql)
		
		' The table-name handling below applies only to mClasseBD = 0.
		If (mClasseBD = 0) Then
			
			' InStr returns 0 for the ALTER, DELETE and INSERT statements, so only CREATE
			' statements continue into the block.
			iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
			
			' A nonzero position counts as True, which is why the numeric result can be tested
			' directly.
			If (iPos) Then
				' The first "(" is the one right after the table name, because every column
				' definition comes after it.
				iTemp = InStr(sSql, "(")
				' The name is cut from just after the "CREATE ... TABLE" prefix up to the first "(",
				' so the prefix length follows the "CREATE " text and mTableComplemento.
				sNomeTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iTemp - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
				' Called only right after a table has been created, with the name taken from that
				' statement's own text.
				Call sSetPermiteStrNula(sNomeTabela)
			End If
			
		End If
		
		' Counted only after a successful Execute, or after the user chose to continue from an
		' error.
		iSequencia = iSequencia + 1
		
		' Each executed statement moves the bar by fFim points and shows the current step's
		' description.
		iPos = oProg.CR_SetProgresso(sEtapa, iSequencia * fFim)
		DoEvents6()
		GoTo proximorecord
		
proximorecord: 
		' The stack is empty only if Proximo was reached without a push. Raising error 3 sends
		' control to Erro in that case.
		If FileList.Count = 0 Then Err.Raise(3)
		' Pop returns the number of the step just executed. Each case jumps to the label written
		' after that step, so case k resumes at step k + 1 and case 47 leads to FimSetaVersao.
		Select Case FileList.Pop
			Case 1
				GoTo AlteraRais
			Case 2
				GoTo AlteraEntrDeslQuestao
			Case 3
				GoTo CriaCadastroEmail
			Case 4
				GoTo CriaEmailCorporativo
			Case 5
				GoTo CriaServidorEmail
			Case 6
				GoTo CriaPessoaPreferencia
			Case 7
				GoTo AlteraPrestadorHabilitado
			Case 8
				GoTo AlteraPrestadorTipoFornec
			Case 9
				GoTo AlteraSindicato
			Case 10
				GoTo AlteraTipoPlano
			Case 11
				GoTo CriaTpFornec
			Case 12
				GoTo AlteraFuncRequisVaga
			Case 13
				GoTo AlteraFuncDireitoBaixada
			Case 14
				GoTo AlteraFuncAlojar
			Case 15
				GoTo AlteraFuncTipoAlojamento
			Case 16
				GoTo AlteraFuncCodAlojamento
			Case 17
				GoTo AlteraLoteRequisVaga
			Case 18
				GoTo AlteraLoteDireitoBaixada
			Case 19
				GoTo AlteraLoteAlojar
			Case 20
				GoTo AlteraLoteTipoAlojamento
			Case 21
				GoTo AlteraLoteCodAlojamento
			Case 22
				GoTo AlteraProcSeletivo
			Case 23
				GoTo AlteraPessoaCandidato
			Case 24
				GoTo CriaCandidatoTrein
			Case 25
				GoTo CriaCandidatoHistSit
			Case 26
				GoTo CriaCandidatoHistSel
			Case 27
				GoTo CriaTipoAloj
			Case 28
				GoTo CriaBxdBenef
			Case 29
				GoTo CriaBaixada
			Case 30
				GoTo CriaBaixadaDet
			Case 31
				GoTo CriaHistBaixada
			Case 32
				GoTo CriaBxdMunicipio
			Case 33
				GoTo AlteraPrestadorClinica
			Case 34
				GoTo CriaCadAlojamento
			Case 35
				GoTo CriaCtrlAlojamento
			Case 36
				GoTo CriaVincAlojamento
			Case 37
				GoTo AlteraCursoExigido
			Case 38
				GoTo AlteraCursoTreinamento
			Case 39
				GoTo AlteraFuncSubContratado
			Case 40
				GoTo AlteraLoteSubContratado
			Case 41
				GoTo CriaSubContr
			Case 42
				GoTo AlteraCaracteristicaDetalhe
			Case 43
				GoTo AlteraEntrDeslTabImp
			Case 44
				GoTo CriaEmlAviso
			Case 45
				GoTo AlteraDbVersao
			Case 46
				GoTo SetaVersao
			Case 47
				GoTo FimSetaVersao
		End Select
	End Function
End Module
