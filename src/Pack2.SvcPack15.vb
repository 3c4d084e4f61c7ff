' Applies service pack 15 to the database schema. It adds missing columns to existing tables,
' creates missing tables, redefines one column on two tables, and finally records the pack in
' DB_VERSAO. Each step builds one SQL statement in lSQLExec, pushes the number of its return label
' on lA and jumps to L0Executar. L0Executar runs the statement, advances the progress window and
' passes to L0, where the popped number picks the label to continue from. Most steps are skipped
' when a probe column or table already exists, so the routine can run again on a partly updated
' database.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Partial Module Pack2
	
    ''' <summary>
    ''' Works on the shared connection mHdlADO, with the database class in mClasseBD. Class 1 gets
    ''' tablespace clauses on every CREATE, and class 0 gets the table-name handling after each
    ''' CREATE in L0Executar. The result is an empty string when every step ran, and otherwise the
    ''' message that stopped the run.
    ''' </summary>
    Public Function fSvcPack15() As String
        ' Return points of an emulated subroutine call, numbered 1 to 30 to match labels L1 to L30
        ' in the Select Case at L0. Each step pushes exactly one number and L0 pops exactly one,
        ' so between steps the stack is always empty.
        Dim lA As New Generic.Stack(Of Integer)
        ' Any runtime error goes to Erro_Executar, including a failed statement and the
        ' empty-stack error raised at L0. There the user chooses between skipping the failing
        ' statement and stopping the whole pack.
        On Error GoTo Erro_Executar
		
		Dim lSQLExec As String = ""
		Dim lProcesso As String = ""
		Dim lTabela As String = ""
		Dim lProg As Short
		Dim lHndTexto As Double
		Dim lStrTabela As String = ""
		Dim lInstr As Short
		Dim lInstrf As Short
		Dim lMsg As String = ""
		Dim lInc As String = ""
		Dim lAlt As String = ""
		Dim lAP As String = ""
		Dim lFP As String = ""

		' The progress window set up here is closed by CR_Termina at L1Executar on every normal
		' path: success, refused tablespaces, and a stop after an error.
		oProg.CR_iAtivaGlobal = False
		oProg.CR_iPermiteInterromper = False
		oProg.CR_iTituloJanela = "Atualização #15"
		oProg.CR_iTituloProcesso = "Atualizando tabelas..."
		
		' Progress step per executed statement. The bar is set to lProg * 2, so 30 executed
		' statements would show 60 before the final call at the end sets 100.
		lHndTexto = 2
		
		lProg = 0
		' Starts the bar one step in (2) before any statement has run.
		oProg.CR_SetProgresso("Verificação", lHndTexto * 1)
		DoEvents6()
		
		' Class 1 needs both a data and an index tablespace for the CREATE statements below. If
		' either global name is blank, SPTablespace is shown modally to collect them. If
		' gfTSStatus is False afterwards, the pack stops before any schema change is made.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			lProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				' The non-empty result marks the run as not completed, and the jump to L1Executar
				' still closes the progress window.
				fSvcPack15 = "Tablespaces não informadas!"
				GoTo L1Executar
			End If
		End If
		
		' Fills in the ADD and MODIFY keywords and the opening and closing fragments for the
		' current database. It must run before the first ALTER. The table name is joined to
		' lInc directly, so that fragment carries its own leading space.
		Call InicializaVariaveis(lAlt, lInc, lAP, lFP)
    	
		'*************** SAU_PERFIL_PROF_CAT
		If fSeJaExisteColuna("SAU_PERFIL_PROF_CAT", "spcIdGer") = False Then
			' Only the probe column is checked; if it exists, the whole ALTER is skipped. All
			' ALTER steps follow this shape: table name, lInc, lAP, one name plus fTpDado type per
			' new column, then lFP.
			lProcesso = "Alterando SAU_PERFIL_PROF_CAT"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_CAT" & lInc & lAP
			lSQLExec = lSQLExec & "spcIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			' Pushes 1 and jumps away. After the statement runs, L0 pops 1 and control resumes at
			' L1, the next check. A skipped step simply falls through to its label.
			lA.Push(1) : GoTo L0Executar
		End If
L1:
		'*************** SAU_PERFIL_PROF_CARGOS
		If fSeJaExisteColuna("SAU_PERFIL_PROF_CARGOS", "sfpIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF_CARGOS"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_CARGOS" & lInc & lAP
			lSQLExec = lSQLExec & "sfpIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(2) : GoTo L0Executar
		End If
L2:
		'*************** SAU_PERFIL_PROF_DESCR
		If fSeJaExisteColuna("SAU_PERFIL_PROF_DESCR", "sdpIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF_DESCR"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_DESCR" & lInc & lAP
			lSQLExec = lSQLExec & "sdpIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(3) : GoTo L0Executar
		End If
L3:
		'*************** SAU_PERFIL_PROF_LOTAC
		If fSeJaExisteColuna("SAU_PERFIL_PROF_LOTAC", "spgIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF_LOTAC"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_LOTAC" & lInc & lAP
			lSQLExec = lSQLExec & "spgIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(4) : GoTo L0Executar
		End If
L4:
		'*************** SAU_PERFIL_PROF_EXPOS
		If fSeJaExisteColuna("SAU_PERFIL_PROF_EXPOS", "speIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF_EXPOS"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_EXPOS" & lInc & lAP
			lSQLExec = lSQLExec & "speIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(5) : GoTo L0Executar
		End If
L5:
		'*************** SAU_PERFIL_PROF_EXAMES
		If fSeJaExisteColuna("SAU_PERFIL_PROF_EXAMES", "spxIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF_EXAMES"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF_EXAMES" & lInc & lAP
			lSQLExec = lSQLExec & "spxIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(6) : GoTo L0Executar
		End If
L6:
		'*************** SAU_PERFIL_PROF
		If fSeJaExisteColuna("SAU_PERFIL_PROF", "sppIdGer") = False Then
			lProcesso = "Alterando SAU_PERFIL_PROF"
			lSQLExec = "ALTER TABLE SAU_PERFIL_PROF" & lInc & lAP
			lSQLExec = lSQLExec & "sppIdGer " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(7) : GoTo L0Executar
		End If
L7:
		'*************** CES_CARGO_DESCRICAO
		If fSeJaExisteColuna("CES_CARGO_DESCRICAO", "DescrSumaria4") = False Then
			' Only DescrSumaria4 is probed; DescrSumaria5 and DescrSumaria6 are added in the same
			' statement. A table that already has DescrSumaria4 but lacks the other two is
			' therefore left as it is.
			lProcesso = "Alterando CES_CARGO_DESCRICAO"
			lSQLExec = "ALTER TABLE CES_CARGO_DESCRICAO" & lInc & lAP
			' In every multi-column ALTER list, each column except the last passes 3 as the fourth
			' fTpDado argument, and the last passes 2 or 4. A single new column passes 2 or 4. A
			' column added to a list has to keep that pattern, and CREATE steps pass 0 throughout.
			lSQLExec = lSQLExec & "DescrSumaria4 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "DescrSumaria5 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "DescrSumaria6 " & fTpDado(10, 250, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(8) : GoTo L0Executar
		End If
L8:
		'*************** CRL_EXPERIENCIA
		If fSeJaExisteColuna("CRL_EXPERIENCIA", "Observacao1") = False Then
			' Five columns are added in one statement, and only Observacao1 is probed.
			lProcesso = "Alterando CRL_EXPERIENCIA"
			lSQLExec = "ALTER TABLE CRL_EXPERIENCIA" & lInc & lAP
			lSQLExec = lSQLExec & "Observacao1 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "Observacao2 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "Observacao3 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "Observacao4 " & fTpDado(10, 250, False, 3)
			lSQLExec = lSQLExec & "Observacao5 " & fTpDado(10, 250, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(9) : GoTo L0Executar
		End If
L9:
		'*************** CES_CONHECIMENTO
		If fSeJaExisteTabela("CES_CONHECIMENTO") = False Then
			' CREATE steps probe the table itself. In each one, the columns that pass True as the
			' third fTpDado argument are exactly the columns listed in that table's primary key.
			lProcesso = "Criando CES_CONHECIMENTO"
			' Between the CREATE prefix and the first "(" there must be only the table name,
			' because for class 0 L0Executar cuts the name out of that span.
			lSQLExec = "CREATE " & mTableComplemento & " TABLE CES_CONHECIMENTO ("
			lSQLExec = lSQLExec & "P_EmpCargo " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "CodCargo " & fTpDado(10, 8, True, 0)
			lSQLExec = lSQLExec & "TipoConhecimento " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "NumeroSequencia " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "TextoSequencia " & fTpDado(10, 250, False, 0)
			lSQLExec = lSQLExec & "Constraint PK_CES_CONHECIM "
			lSQLExec = lSQLExec & "Primary Key(P_EmpCargo, CodCargo, TipoConhecimento, NumeroSequencia)"
			' For class 1, USING INDEX TABLESPACE follows the key columns inside the parentheses.
			' The ")" that closes the column list is then followed by TABLESPACE and the data
			' tablespace, both collected at the start. Other classes just close the list.
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(10) : GoTo L0Executar
		End If
L10:
		'*************** SAU_CTL_EML_EXAME
		If fSeJaExisteTabela("SAU_CTL_EML_EXAME") = False Then
			' Here the "(" is appended on the next line, so the name is followed by a space that
			' Trim removes during the class 0 name cut.
			lProcesso = "Criando SAU_CTL_EML_EXAME"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE SAU_CTL_EML_EXAME "
			lSQLExec = lSQLExec & "("
			lSQLExec = lSQLExec & "P_EmpExMed " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "CodExameMedico " & fTpDado(10, 10, True, 0)
			lSQLExec = lSQLExec & "CodPessoa " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "DataExame " & fTpDado(8, 0, True, 0)
			lSQLExec = lSQLExec & "TipoVcto " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "CONSTRAINT PK_SAU_CTL_EML "
			lSQLExec = lSQLExec & "PRIMARY KEY(P_EmpExMed, CodExameMedico, CodPessoa, DataExame, TipoVcto) "
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS & ""
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(11) : GoTo L0Executar
		End If
L11:
		'***************** SINDICATO
		If fSeJaExisteColuna("SINDICATO", "sinForCalcMed13") = False Then
			lProcesso = "Alterando SINDICATO"
			' Twelve columns are added in one statement, and only sinForCalcMed13 is probed.
			lSQLExec = "ALTER TABLE SINDICATO" & lInc & lAP
			lSQLExec = lSQLExec & "sinForCalcMed13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinForApurBase13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinQtdeMeses13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinMaioresMeses13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinForCalcMedFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinForApurBaseFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinQtdeMesesFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinMaioresMesesFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinForCalcMedAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinForApurBaseAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinQtdeMesesAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "sinMaioresMesesAvPrv " & fTpDado(3, 0, False, 4)
			lSQLExec = lSQLExec & lFP
			lA.Push(12) : GoTo L0Executar
		End If
L12:
		'*************** SELECAO_RESCISAO
		If fSeJaExisteColuna("SELECAO_RESCISAO", "rscForCalcMed13") = False Then
			lProcesso = "Alterando SELECAO_RESCISAO"
			' Nineteen columns are added in one statement, probed by rscForCalcMed13. The next
			' three steps probe and add further SELECAO_RESCISAO columns one at a time, so each of
			' those is added even when this group already exists.
			lSQLExec = "ALTER TABLE SELECAO_RESCISAO" & lInc & lAP
			lSQLExec = lSQLExec & "rscForCalcMed13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscForApurBase13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscQtdeMeses13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscMaioresMeses13 " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscForCalcMedFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscForApurBaseFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscQtdeMesesFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscMaioresMesesFer " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscForCalcMedAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscForApurBaseAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscQtdeMesesAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscMaioresMesesAvPrv " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscJorSemAfastCumpr " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscJorSabCumprSemAfast " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscComprovNovoEmpr " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscDispCumprAvPrevio " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscContrTempoParcial " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscTipoTrabUrbanoRural " & fTpDado(3, 0, False, 3)
			lSQLExec = lSQLExec & "rscSalMesAntPago " & fTpDado(3, 0, False, 4)
			lSQLExec = lSQLExec & lFP
			lA.Push(13) : GoTo L0Executar
		End If
L13:
		' A separate probe for a single column. It runs after the group above and does not depend
		' on whether the group was added.
		If fSeJaExisteColuna("SELECAO_RESCISAO", "rscCausaRscHomologNet") = False Then
			lProcesso = "Alterando SELECAO_RESCISAO"
			lSQLExec = "ALTER TABLE SELECAO_RESCISAO" & lInc & lAP
			lSQLExec = lSQLExec & "rscCausaRscHomologNet " & fTpDado(10, 3, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(14) : GoTo L0Executar
		End If
L14:
		If fSeJaExisteColuna("SELECAO_RESCISAO", "rscGeracaoHomologNet") = False Then
			lProcesso = "Alterando SELECAO_RESCISAO"
			lSQLExec = "ALTER TABLE SELECAO_RESCISAO" & lInc & lAP
			lSQLExec = lSQLExec & "rscGeracaoHomologNet " & fTpDado(3, 0, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(15) : GoTo L0Executar
		End If
L15:
		If fSeJaExisteColuna("SELECAO_RESCISAO", "rscTipoContrTRCT") = False Then
			lProcesso = "Alterando SELECAO_RESCISAO"
			lSQLExec = "ALTER TABLE SELECAO_RESCISAO" & lInc & lAP
			lSQLExec = lSQLExec & "rscTipoContrTRCT " & fTpDado(10, 2, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(16) : GoTo L0Executar
		End If
L16:
		'***************** TIPO_AFASTAMENTO
		If fSeJaExisteColuna("TIPO_AFASTAMENTO", "tafCodHomologNet") = False Then
			' Two columns are added in one statement, probed only by tafCodHomologNet.
			' HIST_AFASTAMENTO below receives the matching pair with the same fTpDado arguments.
			lProcesso = "Alterando TIPO_AFASTAMENTO"
			lSQLExec = "ALTER TABLE TIPO_AFASTAMENTO" & lInc & lAP
			lSQLExec = lSQLExec & "tafCodHomologNet " & fTpDado(10, 3, False, 3)
			lSQLExec = lSQLExec & "tafCodRetHomologNet " & fTpDado(10, 3, False, 4)
			lSQLExec = lSQLExec & lFP
			lA.Push(17) : GoTo L0Executar
		End If
L17:
		'***************** TPAFHNET
		If fSeJaExisteTabela("TPAFHNET") = False Then
			' Single-column key on cadCodDetAssunto. RUBHOMLG below has the same column names but
			' passes different fTpDado arguments.
			lProcesso = "Criando TPAFHNET"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE TPAFHNET ("
			lSQLExec = lSQLExec & "cadCodDetAssunto " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "cadDenominacao " & fTpDado(10, 100, False, 0)
			lSQLExec = lSQLExec & "cadCausaRescHumanus " & fTpDado(10, 2, False, 0)
			lSQLExec = lSQLExec & "Constraint PK_TPAFHNET "
			lSQLExec = lSQLExec & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(18) : GoTo L0Executar
		End If
L18:
		'***************** HOMOLOG_HEADER
		If fSeJaExisteTabela("HOMOLOG_HEADER") = False Then
			' The key is company, person, competence and rescission type. HOMOLOG_DETALHE repeats
			' those four and adds NroRegistro, so one header key can match many detail rows.
			lProcesso = "Criando HOMOLOG_HEADER"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE HOMOLOG_HEADER ("
			lSQLExec = lSQLExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "DataGeracao " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "HoraGeracao " & fTpDado(10, 8, False, 0)
			lSQLExec = lSQLExec & "NroFilial " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "CodPessoa " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "Competencia " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "TipoRescisao " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "ChaveAgrupamento " & fTpDado(10, 250, False, 0)
			lSQLExec = lSQLExec & "JorSemAfastCumpr " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "JorSabCumprSemAfast " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForCalcMed13 " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForApurBase13 " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "QtdeMeses13 " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "MaioresMeses13 " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForCalcMedFer " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForApurBaseFer " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "QtdeMesesFer " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "MaioresMesesFer " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForCalcMedAvPrv " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "ForApurBaseAvPrv " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "QtdeMesesAvPrv " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "MaioresMesesAvPrv " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "PIS " & fTpDado(10, 15, False, 0)
			lSQLExec = lSQLExec & "CPF " & fTpDado(10, 15, False, 0)
			lSQLExec = lSQLExec & "NomeColaborador " & fTpDado(10, 70, False, 0)
			lSQLExec = lSQLExec & "DataNascimento " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "DataAdmissao " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "DataRescisao " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "TpInscrEmpr " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "InscrEmpr " & fTpDado(10, 20, False, 0)
			lSQLExec = lSQLExec & "TpInscrTom " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "InscrTom " & fTpDado(10, 20, False, 0)
			lSQLExec = lSQLExec & "NroDiasAviso " & fTpDado(7, 0, False, 0)
			lSQLExec = lSQLExec & "Constraint PK_HMLGHEA "
			lSQLExec = lSQLExec & "Primary Key(CodEmpresa, CodPessoa, Competencia, TipoRescisao) "
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS & ""
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(19) : GoTo L0Executar
		End If
L19:
		'***************** HOMOLOG_DETALHE
		If fSeJaExisteTabela("HOMOLOG_DETALHE") = False Then
			' Same leading key columns and generation fields as HOMOLOG_HEADER, with NroRegistro
			' as the last key column.
			lProcesso = "Criando HOMOLOG_DETALHE"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE HOMOLOG_DETALHE ("
			lSQLExec = lSQLExec & "CodEmpresa " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "DataGeracao " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "HoraGeracao " & fTpDado(10, 8, False, 0)
			lSQLExec = lSQLExec & "NroFilial " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "CodPessoa " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "Competencia " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "TipoRescisao " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "NroRegistro " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "TagInicio " & fTpDado(10, 100, False, 0)
			lSQLExec = lSQLExec & "Informacao " & fTpDado(10, 250, False, 0)
			lSQLExec = lSQLExec & "TagFim " & fTpDado(10, 100, False, 0)
			lSQLExec = lSQLExec & "Constraint PK_HMLGDET "
			lSQLExec = lSQLExec & "Primary Key(CodEmpresa, CodPessoa, Competencia, TipoRescisao, NroRegistro) "
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS & ""
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(20) : GoTo L0Executar
		End If
L20:
		'***************** RUBHOMLG
		If fSeJaExisteTabela("RUBHOMLG") = False Then
			lProcesso = "Criando RUBHOMLG"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE RUBHOMLG ("
			lSQLExec = lSQLExec & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
			lSQLExec = lSQLExec & "cadDenominacao " & fTpDado(10, 50, False, 0)
			lSQLExec = lSQLExec & "cadReserva " & fTpDado(10, 20, False, 0)
			lSQLExec = lSQLExec & "Constraint PK_RUBHOMLG "
			lSQLExec = lSQLExec & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(21) : GoTo L0Executar
		End If
L21:
		'***************** HOMOLOG_TRAB
		If fSeJaExisteTabela("HOMOLOG_TRAB") = False Then
			' The key is grtCodEmpresa and grtCodPessoa, so this table holds at most one row per
			' person within a company.
			lProcesso = "Criando HOMOLOG_TRAB"
			lSQLExec = "CREATE " & mTableComplemento & " TABLE HOMOLOG_TRAB ("
			lSQLExec = lSQLExec & "grtCodEmpresa " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "grtCodPessoa " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "grtTpInscrEmpr " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "grtNroFilial " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "grtInscrEmpr " & fTpDado(10, 20, False, 0)
			lSQLExec = lSQLExec & "grtTpInscrTom " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "grtInscrTom " & fTpDado(10, 20, False, 0)
			lSQLExec = lSQLExec & "grtInscrColab " & fTpDado(10, 15, False, 0)
			lSQLExec = lSQLExec & "grtDtAdmissao " & fTpDado(8, 0, False, 0)
			lSQLExec = lSQLExec & "grtCodGrps " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "grtReserva " & fTpDado(10, 30, False, 0)

			lSQLExec = lSQLExec & "Constraint PK_HMLGTRA "
			lSQLExec = lSQLExec & "Primary Key(grtCodEmpresa, grtCodPessoa) "
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS & ""
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(22) : GoTo L0Executar
		End If
L22:
		'***************** HOMOLOG_OCORR
		If fSeJaExisteTabela("HOMOLOG_OCORR") = False Then
			lProcesso = "Criando HOMOLOG_OCORR"
			' Six key columns. groCodPessoa and groNroFilialAtu are outside the key and pass False
			' as the third argument.
			lSQLExec = "CREATE " & mTableComplemento & " TABLE HOMOLOG_OCORR ("
			lSQLExec = lSQLExec & "groFaseProc " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "groCodEmpresa " & fTpDado(10, 3, True, 0)
			lSQLExec = lSQLExec & "groNroFilial " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "groCodTipoPessoa " & fTpDado(10, 2, True, 0)
			lSQLExec = lSQLExec & "groNroMatrExterno " & fTpDado(4, 0, True, 0)
			lSQLExec = lSQLExec & "groNroSeql " & fTpDado(3, 0, True, 0)
			lSQLExec = lSQLExec & "groCodPessoa " & fTpDado(4, 0, False, 0)
			lSQLExec = lSQLExec & "groNroFilialAtu " & fTpDado(3, 0, False, 0)
			lSQLExec = lSQLExec & "groOcorrencia " & fTpDado(10, 250, False, 0)

			lSQLExec = lSQLExec & "Constraint PK_HMLGOCR "
			lSQLExec = lSQLExec & "Primary Key(groFaseProc, groCodEmpresa,groNroFilial,groCodTipoPessoa,groNroMatrExterno,groNroSeql) "
			If mClasseBD = 1 Then
				lSQLExec = lSQLExec & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQLExec = lSQLExec & ") TABLESPACE " & gsTSDADOS & ""
			Else
				lSQLExec = lSQLExec & ")"
			End If
			lA.Push(23) : GoTo L0Executar
		End If
L23:
		'**************** HIST_AFASTAMENTO
		If fSeJaExisteColuna("HIST_AFASTAMENTO", "hafCodHomologNet") = False Then
			lProcesso = "Alterando HIST_AFASTAMENTO"
			' Probed only by hafCodHomologNet, and the second column is added in the same
			' statement.
			lSQLExec = "ALTER TABLE HIST_AFASTAMENTO" & lInc & lAP
			lSQLExec = lSQLExec & "hafCodHomologNet " & fTpDado(10, 3, False, 3)
			lSQLExec = lSQLExec & "hafCodRetHomologNet " & fTpDado(10, 3, False, 4)
			lSQLExec = lSQLExec & lFP
			lA.Push(24) : GoTo L0Executar
		End If
L24:
		'*************** TIPOSAL
		If fSeJaExisteColuna("TIPOSAL", "cadTipoSalHmlg") = False Then
			lProcesso = "Alterando TIPOSAL"
			' A single column, probed by its own name.
			lSQLExec = "ALTER TABLE TIPOSAL" & lInc & lAP
			lSQLExec = lSQLExec & "cadTipoSalHmlg " & fTpDado(10, 2, False, 2)
			lSQLExec = lSQLExec & lFP
			lA.Push(25) : GoTo L0Executar
		End If
L25:
		'************** TPCTTRCT
		lProcesso = "Alterando TPCTTRCT"
		' No probe: lAlt is used instead of lInc, so this statement runs on every execution. It
		' sets cadDenominacao with the same fTpDado arguments as TPAFHNET.cadDenominacao above.
		lSQLExec = "ALTER TABLE TPCTTRCT" & lAlt & lAP
		lSQLExec = lSQLExec & "cadDenominacao " & fTpDado(10, 100, False, 2)
		lSQLExec = lSQLExec & lFP
		lA.Push(26) : GoTo L0Executar
L26:
		lProcesso = "Alterando CARACTERISTICA_DETALHE"
		' Also unconditional, with the same column definition as the TPCTTRCT step.
		lSQLExec = "ALTER TABLE CARACTERISTICA_DETALHE" & lAlt & lAP
		lSQLExec = lSQLExec & "cadDenominacao " & fTpDado(10, 100, False, 2)
		lSQLExec = lSQLExec & lFP
		lA.Push(27) : GoTo L0Executar
L27:
		'*************** CES_CARGO_DESCRICAO
		If fSeJaExisteColuna("CES_CARGO_DESCRICAO", "Papel") = False Then
			' A second probe on CES_CARGO_DESCRICAO, separate from the DescrSumaria group, so
			' Papel is added even when that group was already present.
			lProcesso = "Alterando CES_CARGO_DESCRICAO"
			lSQLExec = "ALTER TABLE CES_CARGO_DESCRICAO" & lInc & lAP
			lSQLExec = lSQLExec & "Papel " & fTpDado(10, 80, False, 4)
			lSQLExec = lSQLExec & lFP
			lA.Push(28) : GoTo L0Executar
		End If
L28:
        ''Isso teria que ser o último comando a ser executado no SP atual
        lProcesso = "Alterando DB_VERSAO"
        ' Deleting any existing '7750SP15' row first means a repeated run leaves one row for this
        ' pack instead of adding another.
        lSQLExec = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP15'"
        lA.Push(29) : GoTo L0Executar
L29:
        'Insere no DB_VERSAO para garantir que o SP já executado nâo volte a ser executado
        lSQLExec = "INSERT INTO DB_VERSAO VALUES("
        ' Without a column list, the two values must match DB_VERSAO's column order. The date
        ' comes from Format6 with the dd/mm/yyyy pattern and is passed with mClasseBD to
        ' CR_fFormatDataEdit. Its result is appended unquoted, so it has to be a complete literal
        ' for the database.
        lSQLExec = lSQLExec & "'7750SP15'," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        lA.Push(30) : GoTo L0Executar
L30:
        ' Reached only after return point 30. It forces 100 whatever lProg reached, because
        ' skipped steps never advance the bar.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack15 = ""
' Common exit for success, refused tablespaces, and a stop chosen after an error.
L1Executar:
        oProg.CR_Termina()
        Exit Function
Erro_Executar:
        ' Combines the error number and description, the step name in lProcesso, and the SQL being
        ' built or run at the time, so the user can see which statement failed.
        lMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lSQLExec
        If (MsgBox6(lMsg & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes) Then
            ' Continues with the statement after the one that raised. When mHdlADO.Execute failed,
            ' that is the class 0 check in L0Executar. Progress then still advances and L0 still
            ' pops the pushed label, so the failing step is skipped and the pack goes on.
            Resume Next
        End If
        fSvcPack15 = lMsg
        ' On No, the message becomes the result. Resume, unlike GoTo, clears the error state while
        ' leaving through L1Executar.
        Resume L1Executar
L0Executar:
		' Every statement, ALTER, CREATE, DELETE or INSERT, goes to AtualizaPostgres and is then
		' executed on mHdlADO.
		Call AtualizaPostgres(lSQLExec)
		mHdlADO.Execute(lSQLExec)
        ' Only for class 0: after a CREATE TABLE, the table name is cut out of the statement and
        ' passed to sSetPermiteStrNula. The cut starts right after the searched prefix, so it
        ' depends on CREATE statements being built with the same prefix as above.
        If mClasseBD = 0 Then
            ' Example: for a statement built as CREATE, mTableComplemento, TABLE, HOMOLOG_TRAB,
            ' "(", lInstr is 1 because the prefix starts the text. lInstrf is the first "(". Mid
            ' takes exactly the characters from just after the prefix up to that "(", and Trim
            ' leaves HOMOLOG_TRAB. For ALTER, DELETE and INSERT, InStr returns 0 and nothing is
            ' cut.
            lInstr = InStr(lSQLExec, "CREATE " & mTableComplemento & " TABLE")
            If lInstr Then
                lInstrf = InStr(lSQLExec, "(")
                lStrTabela = Trim(Mid(lSQLExec, lInstr + Len("CREATE " & mTableComplemento & " TABLE"), (lInstrf - lInstr - Len("CREATE " & mTableComplemento & " TABLE"))))
                Call sSetPermiteStrNula(lStrTabela)
            End If
        End If
		' Only executed statements count. The four unconditional steps (26, 27, 29, 30) make lProg
		' at least 4 on a full run, and at most 30 when every step runs.
		lProg = lProg + 1
		' Reports the step name at position lProg * 2. The returned value overwrites lInstr, which
		' is set again by InStr before it is next read.
		lInstr = oProg.CR_SetProgresso(lProcesso, lProg * lHndTexto)
		DoEvents6()
		GoTo L0
		'**************************************************************************
L0:
        ' An empty stack means L0 was reached without a matching push. Err.Raise(3) sends that
        ' case to Erro_Executar like any other failure.
        If lA.Count = 0 Then
            Err.Raise(3) ' #3 Pilha Vazia.
        End If
        ' Pop takes the single pending return point and empties the stack before the next step
        ' pushes.
        Select Case lA.Pop
            Case 1 : GoTo L1
            Case 2 : GoTo L2
            Case 3 : GoTo L3
            Case 4 : GoTo L4
            Case 5 : GoTo L5
            Case 6 : GoTo L6
            Case 7 : GoTo L7
            Case 8 : GoTo L8
            Case 9 : GoTo L9
            Case 10 : GoTo L10
            Case 11 : GoTo L11
            Case 12 : GoTo L12
            Case 13 : GoTo L13
            Case 14 : GoTo L14
            Case 15 : GoTo L15
            Case 16 : GoTo L16
            Case 17 : GoTo L17
            Case 18 : GoTo L18
            Case 19 : GoTo L19
            Case 20 : GoTo L20
            Case 21 : GoTo L21
            Case 22 : GoTo L22
            Case 23 : GoTo L23
            Case 24 : GoTo L24
            Case 25 : GoTo L25
            Case 26 : GoTo L26
            Case 27 : GoTo L27
            Case 28 : GoTo L28
            Case 29 : GoTo L29
            Case 30 : GoTo L30
            Case Else : Exit Function
        End Select

    End Function

End Module
