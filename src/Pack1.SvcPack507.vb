' Applies schema update 507: it adds missing columns to existing tables and creates missing
' tables, checking each one before building its DDL. Each step that has work to do sets lSQL and
' lNomeProcesso, pushes the number of its resume label onto lPilha and jumps to ExecutaProcesso.
' ExecutaProcesso runs the statement, advances the progress bar and pops that number to jump back.
' Steps run in a fixed order, and a step whose table or column already exists is skipped without
' advancing the counter. Errors go to fErro, where the user chooses to continue or abort.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Partial Module Pack1
	
	
	Function fSvcPack507() As String
		' Serves as a return-address stack. Each step pushes one label number before jumping, and
		' ExecutaProcesso pops it, so at most one entry is held at a time.
		Dim lPilha As New Stack(Of Integer)
		On Error GoTo fErro
		
		Dim lSQL As String = ""
		Dim lNomeProcesso As String = ""
		Dim lContador As Short
		Dim lPercPasso As Double
		Dim lNomeFisico As String = ""
		Dim p As Short
		Dim q As Short
		Dim lMsgErro As String = ""
		Dim lInc As String = ""
		Dim lAlt As String = ""
		Dim lAP As String = ""
		Dim lFP As String = ""
		
		CRRotinas.oProg.CR_iAtivaGlobal = False 
		CRRotinas.oProg.CR_iPermiteInterromper = False
		CRRotinas.oProg.CR_iTituloJanela = "Atualização #507"
		CRRotinas.oProg.CR_iTituloProcesso = "Atualizando tabelas..."
		
		'INICIALIZA ALGUMAS VARIAVEIS
		Const cStepsDif As Double = 100 / 8
		lPercPasso = cStepsDif
		
		lContador = 0
		
		' INICIANDO BARRA
		CRRotinas.oProg.CR_SetProgresso("Verificação", lPercPasso * 1)
		VBLibrary.VB6Methods.DoEvents6()
		
		' When mClasseBD is 1, the CREATE statements need both tablespace names. A modal dialog
		' asks for them if either is blank, and gfTSStatus False aborts before any DDL runs.
		If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
			lNomeProcesso = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If gfTSStatus = False Then
				fSvcPack507 = "Tablespaces não informadas!"
				CRRotinas.oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' The ALTER statements below are assembled from lAlt or lInc, then lAP, the column clause,
		' and lFP.
		Call InicializaVariaveis(lAlt, lInc, lAP, lFP)
		
		'REM_CONTROLE_CALCULO
		If fSeJaExisteColuna("REM_CONTROLE_CALCULO", "SelCodLotacao") Then
			lNomeProcesso = "Alterando REM_CONTROLE_CALCULO"
			lSQL = "ALTER TABLE REM_CONTROLE_CALCULO" & lAlt & lAP
			lSQL = lSQL & "SelCodLotacao " & fTpDado(10, 50, False, 2)
			lSQL = lSQL & lFP
			lPilha.Push(1)
			GoTo ExecutaProcesso
		End If
		
' Each RetornoN label is reached in two ways: when ExecutaProcesso pops N, or by falling through
' when the previous step is skipped.
Retorno1:
		If Not fSeJaExisteTabela("DOCUMENTO_GRUPO") Then
			lNomeProcesso = "Criando DOCUMENTO_GRUPO"
			lSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_GRUPO ("
			lSQL = lSQL & "CodGrupo " & fTpDado(10, 10, True, 0)
			lSQL = lSQL & "Denominacao " & fTpDado(10, 70, False, 0)
			lSQL = lSQL & "Constraint PK_DOCCOLGRUPO "
			lSQL = lSQL & "Primary Key(CodGrupo)"
			' For mClasseBD 1, the primary-key index and the table data go into the tablespaces
			' collected at the start. Other classes just close the parenthesis.
			If mClasseBD = 1 Then
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			
			lPilha.Push(2)
			GoTo ExecutaProcesso
			
		End If
		
Retorno2:
		If Not fSeJaExisteTabela("DOCUMENTO_DETALHE") Then
			lNomeProcesso = "Criando DOCUMENTO_DETALHE"
			lSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_DETALHE ("
			lSQL = lSQL & "CodGrupo " & fTpDado(10, 10, True, 0)
			lSQL = lSQL & "CodDocumento " & fTpDado(10, 10, True, 0)
			lSQL = lSQL & "Denominacao " & fTpDado(10, 70, False, 0)
			lSQL = lSQL & "CodIdentificacao " & fTpDado(10, 10, False, 0)
			lSQL = lSQL & "Localizacao " & fTpDado(10, 250, False, 0)
			lSQL = lSQL & "Constraint PK_DOCCOLDETALH "
			lSQL = lSQL & "Primary Key(CodGrupo,CodDocumento)"
			If mClasseBD = 1 Then
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			
			lPilha.Push(3)
			GoTo ExecutaProcesso
			
		End If
		
Retorno3:
		If Not fSeJaExisteTabela("DOCUMENTO_PARAMETROS") Then
			lNomeProcesso = "Criando DOCUMENTO_PARAMETROS"
			lSQL = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_PARAMETROS ("
			lSQL = lSQL & "TipoArquivo " & fTpDado(10, 10, True, 0)
			lSQL = lSQL & "Denominacao " & fTpDado(10, 70, False, 0)
			lSQL = lSQL & "ProgramaVisualizador " & fTpDado(10, 250, False, 0)
			lSQL = lSQL & "Constraint PK_DOCCOLPARAM "
			lSQL = lSQL & "Primary Key(TipoArquivo)"
			If mClasseBD = 1 Then
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			lPilha.Push(4)
			GoTo ExecutaProcesso
		End If
		
Retorno4:
		' Each CES_CARGO column is checked and added by its own ALTER, so a rerun adds only the
		' columns still missing.
		If Not fSeJaExisteColuna("CES_CARGO", "IdCotaMenorAprendiz") Then
			lNomeProcesso = "Alterando CES_CARGO"
			lSQL = "ALTER TABLE CES_CARGO" & lInc & lAP
			lSQL = lSQL & "IdCotaMenorAprendiz " & fTpDado(3, 0, False, 4)
			lSQL = lSQL & lFP
			lPilha.Push(5)
			GoTo ExecutaProcesso
		End If

Retorno5:
		If Not fSeJaExisteColuna("CES_CARGO", "IdCargo1") Then
			lNomeProcesso = "Alterando CES_CARGO"
			lSQL = "ALTER TABLE CES_CARGO" & lInc & lAP
			lSQL = lSQL & "IdCargo1 " & fTpDado(3, 0, False, 4)
			lSQL = lSQL & lFP
			lPilha.Push(6)
			GoTo ExecutaProcesso
		End If

Retorno6:
		If Not fSeJaExisteColuna("CES_CARGO", "IdCargo2") Then
			lNomeProcesso = "Alterando CES_CARGO"
			lSQL = "ALTER TABLE CES_CARGO" & lInc & lAP
			lSQL = lSQL & "IdCargo2 " & fTpDado(3, 0, False, 4)
			lSQL = lSQL & lFP
			lPilha.Push(7)
			GoTo ExecutaProcesso
		End If

Retorno7:
		If Not fSeJaExisteTabela("TPCONHEN") Then
			lNomeProcesso = "Criando TPCONHEN"
			lSQL = "CREATE " & mTableComplemento & " TABLE TPCONHEN ("
			lSQL = lSQL & "CodTipoConhecimento " & fTpDado(10, 10, True, 0)
			lSQL = lSQL & "tceDenominacao " & fTpDado(10, 100, False, 0)
			lSQL = lSQL & "tceReserva " & fTpDado(10, 20, False, 0)
			lSQL = lSQL & "Constraint PK_TPCONHEN "
			lSQL = lSQL & "Primary Key(CodTipoConhecimento)"
			If mClasseBD = 1 Then
				lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
				lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
			Else
				lSQL = lSQL & ")"
			End If
			lPilha.Push(8)
			GoTo ExecutaProcesso
		End If

Retorno8:
		' Sets the bar to 100 however many steps ran, because skipped steps never advance
		' lContador.
		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack507 = ""
		
Finaliza:
		CRRotinas.oProg.CR_Termina()
		Exit Function
		
fErro: 
		' The message is "(number)-description", followed by the process name and the failing SQL
		' on separate lines.
		lMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lNomeProcesso & vbNewLine & lSQL
		
		' Yes resumes at the statement after the failing one, so a failed Execute still updates
		' progress and pops the stack. No returns the message and ends through Finaliza, which
		' calls CR_Termina.
		If VBLibrary.VB6Methods.MsgBox6(lMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
			Resume Next
		End If
		
		fSvcPack507 = lMsgErro
		Resume Finaliza
		
		'**********************************************************************************
		'  INICIO ROTINA EXECUCAO
		'**********************************************************************************
ExecutaProcesso:
		Call AtualizaPostgres(lSQL)
		
		mHdlADO.Execute((lSQL))
		
		' For mClasseBD 0, the table name is cut out of CREATE statements. With a prefix of length
		' L, p is 1, q points at "(", and Mid takes the q - 1 - L characters after the prefix,
		' which Trim reduces to, for example, "TPCONHEN". ALTER statements give p = 0 and skip
		' this.
		If mClasseBD = 0 Then
			p = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
			If p <> 0 Then
				q = InStr(lSQL, "(")
				lNomeFisico = Trim(Mid(lSQL, p + Len("CREATE " & mTableComplemento & " TABLE"), q - p - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(lNomeFisico)
			End If
		End If
		
		' For example, after the third executed step lContador is 3 and the bar shows 37.5.
		lContador = lContador + 1
		' The bar grows by cStepsDif (100 / 8) for each executed step, so all eight steps reach
		' 100.
		p = CRRotinas.oProg.CR_SetProgresso((lNomeProcesso), lContador * lPercPasso)
		VBLibrary.VB6Methods.DoEvents6()
		
RetornaProcesso:
		' An empty stack means ExecutaProcesso was reached without a pushed label, so error 3 is
		' raised into fErro rather than popping nothing.
		If lPilha.Count = 0 Then
			Err.Raise(3)
		End If
		Select Case lPilha.Pop()
			Case 1
				GoTo Retorno1
			Case 2
				GoTo Retorno2
			Case 3
				GoTo Retorno3
			Case 4
				GoTo Retorno4
			Case 5
				GoTo Retorno5
			Case 6
				GoTo Retorno6
			Case 7
				GoTo Retorno7
			Case 8
				GoTo Retorno8
		End Select
		
	End Function
End Module
