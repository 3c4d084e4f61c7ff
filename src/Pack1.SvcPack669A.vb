' Upgrades the database schema for this service pack by creating three tables and adding columns
' to existing tables. Each step runs only when a check finds its table or column still missing, so
' running the pack again skips what is already in place. The steps run in a fixed order. A step
' with work builds its DDL in sSQL, pushes a marker and jumps to CONTINUA, which executes the
' statement, advances the progress bar and pops the marker to return to the next step. Errors go
' to a prompt that either skips the error or stops with the error text as the result; an empty
' result means the pack finished.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Module Pack1

	' Database class (mClasseBD) 1: Oracle.
	Private Const BASE_ORACLE As Short = 1
	' fTpDado's last argument (pVirg): 3 nullability and separator, 4 nullability only (last column).
	Private Const NULO_COM_VIRGULA As Short = 3
	Private Const NULO_SEM_VIRGULA As Short = 4
	' fTpDado type codes: 3 small integer, 8 date, 10 VARCHAR(pTam).
	Private Const mdInt As Short = 3
	Private Const mdDta As Short = 8
	Private Const mdChar As Short = 10
	
	''' <summary>
	''' Both the completion path (SetandoVersao) and the stop-on-error path reach Final, which calls
	''' oProg.CR_Termina.
	''' </summary>
	Public Function fSvcPack669A() As String
		Dim sSQL As String
		Dim sTabelaNOVA As String
		Dim iPos As Short
		Dim sProcesso As String
		Dim iAux As Short
		Dim iAux1 As Short
		Dim dIncremento As Double
		
		Dim sInc As String
		Dim sAlt As String
		Dim sAP As String
		Dim sFP As String
		Dim sMsg As String
		
		' Serves as a return address for the shared CONTINUA block. Each step pushes one marker
		' and CONTINUA pops it, so the stack holds exactly one value between a push and its pop.
		Dim Stack_Push As Stack(Of Integer) = New Stack(Of Integer)
		On Error GoTo ErrorHandler
		
		sSQL = ""
		
		sProcesso = ""
		sMsg = ""
		sTabelaNOVA = ""
		
		' Spreads the progress evenly over the 14 steps of this pack.
		dIncremento = 100 / 14
		
		sInc = ""
		sAlt = ""
		sAP = ""
		sFP = ""
		
		' Fills the ALTER TABLE fragments that each step places before (sInc, sAP)
		' and after (sFP) its column list.
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' The True third argument of fTpDado is passed for exactly the primary-key columns of each
		' CREATE.
		If fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL") = False Then
			sProcesso = "Criando PARAMETRO_ESOCIAL_GLOBAL"
			sSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_GLOBAL ("
			sSQL = sSQL & "parGloNroSequencial " & fTpDado(mdInt, 0, True)
			sSQL = sSQL & "parGloNomeParametro " & fTpDado(mdChar, 70, False)
			sSQL = sSQL & "parGloConteudoParam " & fTpDado(mdChar, 250, False)
			sSQL = sSQL & "parGloConteudoData " & fTpDado(mdDta, 0, False)
			sSQL = sSQL & "parGloConteudoValorInt " & fTpDado(4, 0, False)
			sSQL = sSQL & "parGloConteudoValorDbl " & fTpDado(7, 0, False)
			
			sSQL = sSQL & "Constraint PK_PARESGLOBAL "
			sSQL = sSQL & "Primary Key(parGloNroSequencial)"
			
			' On Oracle the primary-key index and the table go to the separate tablespaces
			' gsTSINDEX and gsTSDADOS. Other database classes only close the column list.
			If mClasseBD = BASE_ORACLE Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			
			' Marker 1 makes CONTINUA resume at label 0, the step after this one.
			Stack_Push.Push(1)
			GoTo CONTINUA
		End If
		
0:
		' An ALTER puts sInc and sAP before the column and sFP after it. The single or last column
		' uses NULO_SEM_VIRGULA so no separator trails it.
		If fSeJaExisteColuna("GRAUINST", "cadGrauInstESocial") = False Then
			sProcesso = ("Alterando GRAUINST")
			sSQL = "ALTER TABLE GRAUINST" & sInc & sAP
			sSQL = sSQL & "cadGrauInstESocial " & fTpDado(mdChar, 2, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			
			Stack_Push.Push(2)
			GoTo CONTINUA
		End If
1:
		If fSeJaExisteColuna("RACACOR", "cadCodRAIS") = False Then
			sProcesso = ("Alterando RACACOR")
			sSQL = "ALTER TABLE RACACOR" & sInc & sAP
			sSQL = sSQL & "cadCodRAIS " & fTpDado(mdChar, 2, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(3)
			GoTo CONTINUA
		End If
2:
		If fSeJaExisteTabela("CAD_CNES") = False Then
			sProcesso = "Criando CAD_CNES"
			sSQL = "CREATE " & mTableComplemento & " TABLE CAD_CNES ("
			sSQL = sSQL & "codCNES " & fTpDado(mdChar, 10, True)
			sSQL = sSQL & "NomeUnidade " & fTpDado(mdChar, 80, False)
			
			sSQL = sSQL & "CodTipoLogradouro " & fTpDado(mdChar, 2, False)
			sSQL = sSQL & "TipoLogradouro " & fTpDado(mdChar, 20, False)
			sSQL = sSQL & "EndRua " & fTpDado(mdChar, 80, False)
			sSQL = sSQL & "EndNumero " & fTpDado(mdChar, 10, False)
			sSQL = sSQL & "EndComplem " & fTpDado(mdChar, 60, False)
			sSQL = sSQL & "EndBairro " & fTpDado(mdChar, 60, False)
			sSQL = sSQL & "EndCidade " & fTpDado(mdChar, 60, False)
			sSQL = sSQL & "EndEstado " & fTpDado(mdChar, 2, False)
			sSQL = sSQL & "EndCEP " & fTpDado(mdChar, 8, False)
			
			sSQL = sSQL & "Telefone " & fTpDado(mdChar, 20, False)
			sSQL = sSQL & "Ramal " & fTpDado(mdChar, 10, False)
			
			sSQL = sSQL & "CodMunIBGE " & fTpDado(mdChar, 15, False)
			
			sSQL = sSQL & "email " & fTpDado(mdChar, 100, False)
			sSQL = sSQL & "Habilitado " & fTpDado(mdInt, 0, False)
			
			
			sSQL = sSQL & "Constraint PK_CADCNES "
			sSQL = sSQL & "Primary Key(codCNES)"
			
			If mClasseBD = BASE_ORACLE Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			Stack_Push.Push(4)
			GoTo CONTINUA
		End If
3:
		If fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expESCodCNES") = False Then
			sProcesso = ("Alterando EXAME_MEDICO_PESSOA")
			sSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
			sSQL = sSQL & "expESCodCNES " & fTpDado(mdChar, 20, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(5)
			GoTo CONTINUA
		End If
4:
		If fSeJaExisteColuna("SAU_ASO", "asoESprocRealizado") = False Then
			sProcesso = ("Alterando SAU_ASO")
			sSQL = "ALTER TABLE SAU_ASO" & sInc & sAP
			sSQL = sSQL & "asoESprocRealizado " & fTpDado(mdChar, 20, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(6)
			GoTo CONTINUA
		End If
5:
		If fSeJaExisteColuna("EQUIPAMENTO", "eqiESeficaciaEpi") = False Then
			sProcesso = ("Alterando EQUIPAMENTO")
			sSQL = "ALTER TABLE EQUIPAMENTO" & sInc & sAP
			sSQL = sSQL & "eqiESeficaciaEpi " & fTpDado(mdChar, 1, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(7)
			GoTo CONTINUA
		End If
6:
		If fSeJaExisteColuna("ESO_GPS_COM_PRODUCAO", "tpProc") = False Then
			sProcesso = ("Alterando ESO_GPS_COM_PRODUCAO")
			sSQL = "ALTER TABLE ESO_GPS_COM_PRODUCAO" & sInc & sAP
			' With several columns, every column but the last uses NULO_COM_VIRGULA so the list
			' stays comma-separated.
			sSQL = sSQL & " tpProc " & fTpDado(mdInt, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & " vrCPSusp " & fTpDado(7, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & " vrRatSusp " & fTpDado(7, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & " vrSenarSusp " & fTpDado(7, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(8)
			GoTo CONTINUA
		End If
7:
		If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_AVULSO_NP") = False Then
			
			sProcesso = "Criando ESO_CAD_TRABALHADOR_AVULSO_NP"
			
			sSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_AVULSO_NP ("
			sSQL = sSQL & "CodEmpresa " & fTpDado(mdChar, 3, True)
			sSQL = sSQL & "NroFilial " & fTpDado(mdInt, 0, True)
			
			sSQL = sSQL & "Competencia " & fTpDado(4, 0, True)
			sSQL = sSQL & "CnpjSindic " & fTpDado(mdChar, 20, True)
			sSQL = sSQL & "NomeSindic " & fTpDado(mdChar, 70, False)
			sSQL = sSQL & "fpasSind " & fTpDado(mdChar, 30, False)
			sSQL = sSQL & "codTercs " & fTpDado(mdChar, 30, False)
			
			sSQL = sSQL & "tpInsc " & fTpDado(mdInt, 0, True)
			sSQL = sSQL & "nrInsc " & fTpDado(mdChar, 20, True)
			sSQL = sSQL & "vlrRemun " & fTpDado(7, 0, False)
			sSQL = sSQL & "vr13 " & fTpDado(7, 0, False)
			sSQL = sSQL & "vrDescCP " & fTpDado(7, 0, False)
			
			sSQL = sSQL & "Constraint PK_CADTRAVULNP "
			' The key spans six columns, and each of them was declared with True above.
			sSQL = sSQL & "Primary Key(CodEmpresa, NroFilial, Competencia, CnpjSindic, tpInsc, nrInsc )"
			
			If mClasseBD = BASE_ORACLE Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
			Stack_Push.Push(9)
			GoTo CONTINUA
		End If
8:
		' This step also adds fihDiaInicVigenciaOrig. Label 10 then finds that column and falls
		' through, so label 10 only acts on tables that already had fihESTpAcordo.
		If fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESTpAcordo") = False Then
			sProcesso = ("Alterando FICHAFINANC_HEADER")
			sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
			sSQL = sSQL & "fihESTpAcordo " & fTpDado(mdInt, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & "fihESDtAcordo " & fTpDado(mdDta, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & "fihDiaInicVigenciaOrig " & fTpDado(mdInt, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(10)
			GoTo CONTINUA
		End If
9:
		If fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESMatrESocial") = False Then
			sProcesso = ("Alterando FICHAFINANC_HEADER")
			sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
			sSQL = sSQL & "fihESMatrESocial " & fTpDado(4, 0, False, NULO_COM_VIRGULA)
			sSQL = sSQL & "fihESMatrESocialAnt " & fTpDado(4, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(11)
			GoTo CONTINUA
		End If
10:
		If fSeJaExisteColuna("FICHAFINANC_HEADER", "fihDiaInicVigenciaOrig") = False Then
			sProcesso = ("Alterando FICHAFINANC_HEADER")
			sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
			sSQL = sSQL & "fihDiaInicVigenciaOrig " & fTpDado(mdInt, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(12)
			GoTo CONTINUA
		End If
11:
		If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatrESocial") = False Then
			sProcesso = ("Alterando PESSOA_FIS_FUNC")
			sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
			sSQL = sSQL & "pffESMatrESocial " & fTpDado(4, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(13)
			GoTo CONTINUA
		End If
12:
		' On the last step an existing column jumps straight to SetandoVersao. A missing one
		' pushes 14, which CONTINUA maps to SetandoVersao after executing.
		If fSeJaExisteColuna("HIST_MOVIMENTACAO", "hmvESMatrESocial") = False Then
			sProcesso = ("Alterando HIST_MOVIMENTACAO")
			sSQL = "ALTER TABLE HIST_MOVIMENTACAO" & sInc & sAP
			sSQL = sSQL & "hmvESMatrESocial " & fTpDado(4, 0, False, NULO_SEM_VIRGULA)
			sSQL = sSQL & sFP
			Stack_Push.Push(14)
		Else
			GoTo SetandoVersao
		End If
		
		
		' Reached only after the last step pushes 14.
		GoTo CONTINUA
		
ErrorHandler: 
		' The prompt shows the error, the step being run and the statement text so the user can
		' judge whether to go on.
		sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
		If VB6Methods.MsgBox6(sMsg & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' If the failure was in mHdlADO.Execute, execution resumes at the statement after it.
			' The step is then counted in the progress and its marker is still popped, so the
			' chain moves to the next step.
			Resume Next
		Else
			fSvcPack669A = sMsg
			' Returns the error text as the result and skips the version step by going straight to
			' Final.
			Resume Final
		End If
CONTINUA: 
		' Each statement goes to AtualizaPostgres before mHdlADO executes it.
		Call AtualizaPostgres(sSQL)
		
		mHdlADO.Execute((sSQL))
		
		' Only for database class 0, a CREATE statement's table name is passed to
		' sSetPermiteStrNula. ALTER statements give iPos = 0 and are skipped.
		If mClasseBD = 0 Then
			iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
			
			If iPos <> 0 Then
				iAux = InStr(sSQL, "(")
				
				' The table name is the text between the end of the CREATE prefix and the first
				' "(". For "…TABLE CAD_CNES (" the Mid length is iAux − iPos − prefix length,
				' giving " CAD_CNES ", which Trim reduces to CAD_CNES. This relies on the first
				' "(" following the table name.
				sTabelaNOVA = VB.Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iAux - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula((sTabelaNOVA))
			End If
		End If
		
		' Only executed steps advance the bar. After three statements, CShort(3 × 7.142857) =
		' CShort(21.43) = 21.
		iAux1 = iAux1 + 1
		
		iPos = oProg.CR_SetProgresso(sProcesso, CShort(iAux1 * dIncremento))
		
		' Lets the progress display repaint between statements.
		VB6Methods.DoEvents6()
		
		' An empty stack means CONTINUA was reached without a marker. Raising an error routes that
		' case through the handler instead of popping an empty stack.
		If Stack_Push.Count = 0 Then
			Err.Raise(3)
		End If
		
		' Marker n returns to label n − 1, the step after the one that pushed it. Marker 14 ends
		' the chain at SetandoVersao.
		Select Case Stack_Push.Pop()
			Case 1
				GoTo 0
				
			Case 2
				GoTo 1
				
			Case 3
				GoTo 2
				
			Case 4
				GoTo 3
				
			Case 5
				GoTo 4
				
			Case 6
				GoTo 5
				
			Case 7
				GoTo 6
				
			Case 8
				GoTo 7
				
			Case 9
				GoTo 8
				
			Case 10
				GoTo 9
				
			Case 11
				GoTo 10
				
			Case 12
				GoTo 11
				
			Case 13
				GoTo 12
				
			Case 14
				GoTo SetandoVersao
		End Select
		
		Exit Function
		
SetandoVersao: 
		
		' The bar is set to 100 explicitly because skipped steps never advanced it.
		oProg.CR_SetProgresso("Setando Versão", 100)
		
		' An empty string tells the caller the pack completed.
		fSvcPack669A = ""
		
Final: 
		oProg.CR_Termina()
		
	End Function
End Module
