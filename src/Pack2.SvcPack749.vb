' Brings the database schema up to date by testing, one after another, for tables and columns and
' issuing a CREATE, ALTER or DROP only where a test fires, then hands over to fSvcPack749A through
' fSvcPack749D. Each block builds one statement in l_CRSql, pushes a resume code on a stack and
' jumps to a shared executor. The executor runs the statement, advances a progress window and pops
' the code to jump to the label after that block. Statements are shaped per database class: Oracle
' tables get tablespace clauses, and on Access a newly created table's name goes to
' sSetPermiteStrNula. An empty return string means success and any other string is error text; the
' normal end and the exits through ErrorExit close the progress window.
Imports VBLibrary

Partial Module Pack2
	' Database classes (mClasseBD). BD_ORACLE is also used in Pack2.SvcPack859-860.
	Private Const BD_ORACLE As Short = 1
	Private Const BD_ACCESS As Short = 0
	' fTpDado type codes.
	Private Const DT_DATA_HORA As Short = 8
	Private Const DT_DECIMAL As Short = 7
	Private Const DT_INTEIRO As Short = 3
	''' <summary>
	''' Only text columns pass a real length as the second fTpDado argument; integer, decimal and
	''' date columns pass 0. Type code 4 is passed as a bare number for several code and period
	''' columns and has no constant here.
	''' </summary>
	Private Const DT_TEXTO As Short = 10
	
	''' <summary>
	''' Returns one of these messages: the tablespace notice, the text left in mMsgErro, a
	''' sub-pack's result or the error text built by LerErro. Each schema step is guarded by an
	''' existence test, so a second run on an upgraded database issues only the steps whose test
	''' still fires.
	''' </summary>
	Public Function fSvcPack749() As String
		Dim l_CRSql As String
		' hdl has two roles: it receives the return of CR_SetProgresso and, in the Access branch
		' of the executor, holds the position of the CREATE prefix.
		Dim hdl As Short
		Dim nPosParenteses As Short
		' cRegTabela and nPosParenteses are used only by the Access branch of the executor, to cut
		' the table name out of a CREATE statement.
		Dim cRegTabela As String
		Dim mNomeTabela As String
		' nStep counts the statements executed so far. nPctStep is the percentage that one
		' statement is worth.
		Dim nStep As Short
		Dim nPctStep As Double
		' l_Alt, l_Inc, l_AP and l_FP are filled once by InicializaVariaveis and are only read
		' after that.
		Dim l_Alt As String
		Dim l_Inc As String
		Dim l_Auxiliar As String
		Dim l_AP As String
		Dim l_FP As String
		
		
		' Every runtime error from here on goes to LerErro, including a statement the database
		' rejects. LerErro lets the user skip the error or stop.
		On Error GoTo LerErro
		
		' The stack stands in for a return address. A block pushes its code just before it jumps
		' to ExecutaSql, and the executor pops that code to choose the label after the block. In
		' normal flow the stack holds at most one entry.
		Dim IrParaErro As Stack(Of Integer) = New Stack(Of Integer)
		
		l_CRSql = ""
		
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 749"
			.CR_iTituloProcesso = "Atualizando tabelas fase 1..."
		End With
		
		' 36 matches the number of resume codes, one for each statement that can run, so nPctStep
		' is about 2.78. After 9 executed statements the bar is at 9 × 2.78 = 25%. When fewer
		' statements are needed, the bar reaches 100 only at the final 'Setando Versão' update.
		nPctStep = 100 / 36
		nStep = 0
		
		' The first update shows one step's share, about 2.78%, before any statement runs.
		' DoEvents6 lets the window repaint.
		oProg.CR_SetProgresso("Verificação", nPctStep * 1)
		VB6Methods.DoEvents6()
		
		' On Oracle every CREATE below needs both tablespace names. If either is empty, the
		' SPTablespace dialog is shown with style 1 and gfTSStatus is read once it returns. A
		' false status ends the function with a message before any schema change is made.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			mNomeTabela = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack749 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' The four pieces are filled here and wrap every ALTER below. l_Inc is used
		' for adding columns. l_Alt is used only for changing an existing column.
		Call InicializaVariaveis(l_Alt, l_Inc, l_AP, l_FP)
		
		' If RUBRICA_ESOCIAL_PROCESSOS exists but lacks rubESTipoProcesso1INSS, the table is
		' dropped so that the next block recreates it with the full column set. Rows held by the
		' old table are not carried over.
		If fSeJaExisteTabela("RUBRICA_ESOCIAL_PROCESSOS") Then
			If Not fSeJaExisteColuna("RUBRICA_ESOCIAL_PROCESSOS", "rubESTipoProcesso1INSS") Then
				mNomeTabela = "Removendo RUBRICA_ESOCIAL_PROCESSOS"
				l_CRSql = "DROP TABLE RUBRICA_ESOCIAL_PROCESSOS"
				IrParaErro.Push(1)
				GoTo ExecutaSql
			End If
		End If
LerTabela_1: 
		' This point is reached either by falling through or through resume code 1 after the drop.
		' Example: the old table is present, so DROP runs, code 1 pops, this test now finds no
		' table, and the CREATE goes through the executor in turn.
		If Not fSeJaExisteTabela("RUBRICA_ESOCIAL_PROCESSOS") Then
			mNomeTabela = "Criando RUBRICA_ESOCIAL_PROCESSOS"
			' mTableComplemento sits between CREATE and TABLE. The Access branch in the
			' executor searches for exactly this prefix, so both places must build it the same
			' way.
			l_CRSql = "CREATE " & mTableComplemento & " TABLE RUBRICA_ESOCIAL_PROCESSOS ("
			' Each column definition comes straight from fTpDado, with no separator added here.
			' The Constraint clause is appended directly after the last column in the same way, so
			' any new column belongs between the existing columns and the Constraint lines.
			l_CRSql = l_CRSql & "rubCodEmpresa " & fTpDado(DT_TEXTO, 3, True) '-- VARCHAR(3) NOT NULL
			l_CRSql = l_CRSql & "rubCodigoRubrica " & fTpDado(DT_INTEIRO, 0, True) '-- INT NOT NULL
			l_CRSql = l_CRSql & "rubCodEmpLocal " & fTpDado(DT_TEXTO, 3, True) '-- VARCHAR(3) NOT NULL
			l_CRSql = l_CRSql & "rubNroFilLocal " & fTpDado(DT_INTEIRO, 0, True) '-- INT NOT NULL
			' The columns repeat one pattern: type and number for INSS plus an extra integer, then
			' type and number pairs for IRRF, FGTS and SIND. That nine-column group appears once
			' without a number and then once for each of groups 1 through 9.
			l_CRSql = l_CRSql & "rubESTipoProcessoINSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcessoINSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcessoINSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcessoIRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcessoIRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcessoFGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcessoFGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcessoSIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcessoSIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			' This first column of group 1 is the marker that the drop test above looks for.
			l_CRSql = l_CRSql & "rubESTipoProcesso1INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso1INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso1INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso1IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso1IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso1FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso1FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso1SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso1SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso2INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso2INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso2INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso2IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso2IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso2FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso2FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso2SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso2SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso3INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso3INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso3INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso3IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso3IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso3FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso3FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso3SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso3SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso4INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso4INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso4INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso4IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso4IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso4FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso4FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso4SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso4SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso5INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso5INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso5INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso5IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso5IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso5FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso5FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso5SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso5SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso6INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso6INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso6INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso6IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso6IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso6FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso6FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso6SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso6SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso7INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso7INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso7INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso7IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso7IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso7FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso7FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso7SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso7SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso8INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso8INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso8INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso8IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso8IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso8FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso8FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso8SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso8SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso9INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso9INSS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESExtDecProcesso9INSS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESTipoProcesso9IRRF " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso9IRRF " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso9FGTS " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso9FGTS " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "rubESTipoProcesso9SIND " & fTpDado(DT_INTEIRO, 0, False) '-- INT
			l_CRSql = l_CRSql & "rubESNroProcesso9SIND " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			
			' The key spans the four NOT NULL columns declared first; every column in the numbered
			' process groups is nullable.
			l_CRSql = l_CRSql & "Constraint PK_RUBRESPROC "
			l_CRSql = l_CRSql & "Primary Key(rubCodEmpresa, rubCodigoRubrica, rubCodEmpLocal, rubNroFilLocal)"
			
			' On Oracle the key's index goes to gsTSINDEX and the table to gsTSDADOS, with the
			' closing parenthesis of the column list placed between the two clauses. Other
			' databases just close the list.
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			' Code 2 brings control back to LerTabela_2 after the executor runs this CREATE.
			IrParaErro.Push(2)
			GoTo ExecutaSql
		End If
		
LerTabela_2: 
		' Only the first new column is tested, so the five columns are added together or not at
		' all. A column appended to this list later would not reach databases that already have
		' rubESAlimFator.
		If Not fSeJaExisteColuna("RUBRICA", "rubESAlimFator") Then
			mNomeTabela = "Alterando RUBRICA"
			l_CRSql = "ALTER TABLE RUBRICA" & l_Inc & l_AP
			' The fourth fTpDado argument follows a fixed pattern in these multi-column ALTERs: 3
			' for each column except the last, and 4 for the last, with l_AP and l_FP wrapping the
			' list. Appending or reordering columns should keep that pattern.
			l_CRSql = l_CRSql & "rubESAlimFator " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "rubESVlUnit " & fTpDado(DT_DECIMAL, 0, False, 3)
			l_CRSql = l_CRSql & "rubESAlimVlUnit " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "rubESCompEvento " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "rubESRefDivCHDia " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(3)
			GoTo ExecutaSql
		End If
LerTabela_3: 
		If Not fSeJaExisteColuna("TPEQUIP", "cadCodRAIS") Then
			mNomeTabela = "Alterando TPEQUIP"
			l_CRSql = "ALTER TABLE TPEQUIP " & l_Inc & l_AP
			' TPEQUIP, LOCACID and HSTSALAR each receive the same two-character cadCodRAIS column,
			' added alone with the last-column value 4.
			l_CRSql = l_CRSql & "cadCodRAIS " & fTpDado(DT_TEXTO, 2, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(4)
			GoTo ExecutaSql
		End If
LerTabela_4: 
		
		' Tested on the first of six columns, so the group is added as a unit, as with RUBRICA.
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP", "sreESReqEPIMedProtecao") Then
			mNomeTabela = "Alterando SAU_LOT_CARGO_RISCO_EQUIP"
			l_CRSql = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP" & l_Inc & l_AP
			l_CRSql = l_CRSql & "sreESReqEPIMedProtecao " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sreESReqEPICodFuncionamento " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sreESReqEPIPrazoValidade " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sreESReqEPIPeriodoTroca " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sreESReqEPIHigienizacao " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sreESEficaciaEpiEpc " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			
			IrParaErro.Push(5)
			GoTo ExecutaSql
		End If
LerTabela_5: 
		' The three integer flags added here also appear in SAU_CAD_RISCO below and in the new
		' SAU_LOT_CARGO_RISCO_PESS table.
		If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescrAmbiente1") Then
			mNomeTabela = "Alterando SAU_LOT_CARGO_RISCO"
			l_CRSql = "ALTER TABLE SAU_LOT_CARGO_RISCO" & l_Inc & l_AP
			l_CRSql = l_CRSql & "slrGerDescrAmbiente1 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "slrGerDescrAmbiente2 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "slrGerDescrAmbiente3 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "slrGerDescrAmbiente4 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "slrInsalubridade " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "slrPericulosidade " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "slrAposEspecial " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(6)
			GoTo ExecutaSql
		End If
LerTabela_6: 
		' srsIdCalorFrio is the last column in this statement and so takes 4, while the three
		' flags before it take 3.
		If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsInsalubridade") Then
			mNomeTabela = "Alterando SAU_CAD_RISCO"
			l_CRSql = "ALTER TABLE SAU_CAD_RISCO" & l_Inc & l_AP
			l_CRSql = l_CRSql & "srsInsalubridade " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "srsPericulosidade " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "srsAposEspecial " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "srsIdCalorFrio " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(7)
			GoTo ExecutaSql
		End If
LerTabela_7: 
		If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expObsProcMedTerap") Then
			mNomeTabela = "Alterando EXAME_MEDICO_PESSOA"
			l_CRSql = "ALTER TABLE EXAME_MEDICO_PESSOA" & l_Inc & l_AP
			l_CRSql = l_CRSql & "expObsProcMedTerap " & fTpDado(DT_TEXTO, 250, False, 4)
			l_CRSql = l_CRSql & l_FP
			l_CRSql = l_CRSql
			IrParaErro.Push(8)
			GoTo ExecutaSql
		End If
LerTabela_8: 
		' FTRSMATR, TPACTRAB, TPBNPRPP and TPCEBNPR share the cadCodDetAssunto key and the
		' denomination and reserve columns. Only FTRSMATR also has cadCodRAIS.
		If Not fSeJaExisteTabela("FTRSMATR") Then
			mNomeTabela = "Criando FTRSMATR"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE FTRSMATR ("
			l_CRSql = l_CRSql & "cadCodDetAssunto " & fTpDado(DT_TEXTO, 10, True) '-- VARCHAR(10) NOT NULL
			l_CRSql = l_CRSql & "cadDenominacao " & fTpDado(DT_TEXTO, 250, False) '-- VARCHAR(250)
			l_CRSql = l_CRSql & "cadReserva " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			l_CRSql = l_CRSql & "cadCodRAIS " & fTpDado(DT_TEXTO, 1, False) '-- VARCHAR(1)
			
			l_CRSql = l_CRSql & "Constraint PK_FTRSMATR "
			l_CRSql = l_CRSql & "Primary Key(cadCodDetAssunto)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(9)
			GoTo ExecutaSql
		End If
LerTabela_9: 
		If Not fSeJaExisteColuna("SAU_MEDICO", "smdEspMedica") Then
			mNomeTabela = "Alterando SAU_MEDICO"
			l_CRSql = "ALTER TABLE SAU_MEDICO" & l_Inc & l_AP
			l_CRSql = l_CRSql & "smdEspMedica " & fTpDado(DT_TEXTO, 10, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(10)
			GoTo ExecutaSql
		End If

LerTabela_10: 
		' Same layout as FTRSMATR without cadCodRAIS; the Oracle clause and the resume pattern are
		' identical.
		If Not fSeJaExisteTabela("TPACTRAB") Then
			mNomeTabela = "Criando TPACTRAB"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE TPACTRAB ("
			l_CRSql = l_CRSql & "cadCodDetAssunto " & fTpDado(DT_TEXTO, 10, True) '-- VARCHAR(10) NOT NULL
			l_CRSql = l_CRSql & "cadDenominacao " & fTpDado(DT_TEXTO, 250, False) '-- VARCHAR(250)
			l_CRSql = l_CRSql & "cadReserva " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			
			l_CRSql = l_CRSql & "Constraint PK_TPACTRAB "
			l_CRSql = l_CRSql & "Primary Key(cadCodDetAssunto)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(11)
			GoTo ExecutaSql
		End If
LerTabela_11: 
		If Not fSeJaExisteTabela("TPBNPRPP") Then
			mNomeTabela = "Criando TPBNPRPP"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE TPBNPRPP ("
			l_CRSql = l_CRSql & "cadCodDetAssunto " & fTpDado(DT_TEXTO, 10, True) '-- VARCHAR(10) NOT NULL
			l_CRSql = l_CRSql & "cadDenominacao " & fTpDado(DT_TEXTO, 250, False) '-- VARCHAR(250)
			l_CRSql = l_CRSql & "cadReserva " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			
			l_CRSql = l_CRSql & "Constraint PK_TPBNPRPP "
			l_CRSql = l_CRSql & "Primary Key(cadCodDetAssunto)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(12)
			GoTo ExecutaSql
		End If
LerTabela_11B: 

		If Not fSeJaExisteTabela("TPCEBNPR") Then
			mNomeTabela = "Criando TPCEBNPR"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE TPCEBNPR ("
			l_CRSql = l_CRSql & "cadCodDetAssunto " & fTpDado(DT_TEXTO, 10, True) '-- VARCHAR(10) NOT NULL
			l_CRSql = l_CRSql & "cadDenominacao " & fTpDado(DT_TEXTO, 250, False) '-- VARCHAR(250)
			l_CRSql = l_CRSql & "cadReserva " & fTpDado(DT_TEXTO, 20, False) '-- VARCHAR(20)
			
			l_CRSql = l_CRSql & "Constraint PK_TPCEBNPR "
			l_CRSql = l_CRSql & "Primary Key(cadCodDetAssunto)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			' Code 13 resumes at LerTabela_12. Because LerTabela_11B sits in between, every later
			' code is one higher than its label number, up to code 36, which leads to Pack2_759.
			IrParaErro.Push(13)
			GoTo ExecutaSql
		End If
		
LerTabela_12: 
		If Not fSeJaExisteColuna("LOCACID", "cadCodRAIS") Then
			mNomeTabela = "Alterando LOCACID"
			l_CRSql = "ALTER TABLE LOCACID " & l_Inc & l_AP
			l_CRSql = l_CRSql & "cadCodRAIS " & fTpDado(DT_TEXTO, 2, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(14)
			GoTo ExecutaSql
		End If
LerTabela_13: 
		' This test has no Not, so the change to a 100-character cadDenominacao is issued whenever
		' the column exists, and every run of the function repeats it. It is the only statement
		' built with l_Alt.
		If fSeJaExisteColuna("LOCACID", "cadDenominacao") Then
			mNomeTabela = "Alterando LOCACID"
			l_CRSql = "ALTER TABLE LOCACID" & l_Alt & l_AP
			l_CRSql = l_CRSql & "cadDenominacao " & fTpDado(DT_TEXTO, 100, False, 2)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(15)
			GoTo ExecutaSql
		End If
LerTabela_14: 
		If Not fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacEspecifTipoAcidente") Then
			mNomeTabela = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
			l_CRSql = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & l_Inc & l_AP
			l_CRSql = l_CRSql & "hacEspecifTipoAcidente " & fTpDado(DT_TEXTO, 10, False, 3)
			l_CRSql = l_CRSql & "hacCodPaisAcidente " & fTpDado(DT_TEXTO, 10, False, 3)
			l_CRSql = l_CRSql & "hacCodPostalAcidente " & fTpDado(DT_TEXTO, 20, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(16)
			GoTo ExecutaSql
		End If
LerTabela_15: 
		If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESOrigemAltMotivo") Then
			mNomeTabela = "Alterando HIST_AFASTAMENTO"
			l_CRSql = "ALTER TABLE HIST_AFASTAMENTO" & l_Inc & l_AP
			l_CRSql = l_CRSql & "hafESOrigemAltMotivo " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "hafESNroProcessoAlt " & fTpDado(DT_TEXTO, 20, False, 3)
			l_CRSql = l_CRSql & "hafESIntegraESocial " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(17)
			GoTo ExecutaSql
		End If
LerTabela_16: 
		If Not fSeJaExisteColuna("DEPENDENTE", "depESPlanPrivSaude") Then
			mNomeTabela = "Alterando DEPENDENTE"
			l_CRSql = "ALTER TABLE DEPENDENTE" & l_Inc & l_AP
			l_CRSql = l_CRSql & "depESPlanPrivSaude " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "depESIncapFisicaMental " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			l_CRSql = l_CRSql
			IrParaErro.Push(18)
			GoTo ExecutaSql
		End If
LerTabela_17: 
		
		If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiNomeSocial") Then
			mNomeTabela = "Alterando PESSOA_FISICA"
			l_CRSql = "ALTER TABLE PESSOA_FISICA" & l_Inc & l_AP
			l_CRSql = l_CRSql & "pfiNomeSocial " & fTpDado(DT_TEXTO, 70, False, 3)
			l_CRSql = l_CRSql & "pfiCodSindCategProf " & fTpDado(DT_TEXTO, 3, False, 4)
			l_CRSql = l_CRSql & l_FP
			
			IrParaErro.Push(19)
			GoTo ExecutaSql
		End If
LerTabela_18: 
		' Sixteen PESSOA_FIS_FUNC columns are added in one ALTER, tested on pffESJustifContr1
		' only. Each justification is split into four 250-character parts, and pffESDtIngrCarreira
		' is the one date column.
		If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESJustifContr1") Then
			mNomeTabela = "Alterando PESSOA_FIS_FUNC"
			l_CRSql = "ALTER TABLE PESSOA_FIS_FUNC" & l_Inc & l_AP
			l_CRSql = l_CRSql & "pffESJustifContr1 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifContr2 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifContr3 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifContr4 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESTipoInclContrato " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "pffESTpInscrEstabVinc " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "pffESNrInscrEstabVinc " & fTpDado(DT_TEXTO, 20, False, 3)
			l_CRSql = l_CRSql & "pffESTAprdTpInscr " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "pffESTAprdNrInscr " & fTpDado(DT_TEXTO, 20, False, 3)
			l_CRSql = l_CRSql & "pffESTTpPlanRP " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "pffESNrProcJudEstat " & fTpDado(DT_TEXTO, 30, False, 3)
			l_CRSql = l_CRSql & "pffESDtIngrCarreira " & fTpDado(DT_DATA_HORA, 0, False, 3)
			l_CRSql = l_CRSql & "pffESJustifProrrogContr1 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifProrrogContr2 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifProrrogContr3 " & fTpDado(DT_TEXTO, 250, False, 3)
			l_CRSql = l_CRSql & "pffESJustifProrrogContr4 " & fTpDado(DT_TEXTO, 250, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(20)
			GoTo ExecutaSql
		End If
LerTabela_19: 
		If Not fSeJaExisteColuna("HSTSALAR", "cadCodRAIS") Then
			mNomeTabela = "Alterando TPEQUIP"
			l_CRSql = "ALTER TABLE HSTSALAR " & l_Inc & l_AP
			l_CRSql = l_CRSql & "cadCodRAIS " & fTpDado(DT_TEXTO, 2, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(21)
			GoTo ExecutaSql
		End If
LerTabela_20: 
		If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihCodSindCategProf") Then
			mNomeTabela = "Alterando FICHAFINANC_HEADER"
			l_CRSql = "ALTER TABLE FICHAFINANC_HEADER" & l_Inc & l_AP
			l_CRSql = l_CRSql & "fihCodSindCategProf " & fTpDado(DT_TEXTO, 3, False, 4)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(22)
			GoTo ExecutaSql
		End If
LerTabela_21: 
		' The key covers eight columns including slrDataRegistro, so rows that match on the other
		' seven key columns must differ in that date.
		If Not fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_PESS") Then
			mNomeTabela = "Criando SAU_LOT_CARGO_RISCO_PESS"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_PESS ("
			l_CRSql = l_CRSql & "slrCodEmpresa " & fTpDado(DT_TEXTO, 3, True)
			l_CRSql = l_CRSql & "slrNroFilial " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "slrCodLotacao " & fTpDado(DT_TEXTO, 17, True)
			l_CRSql = l_CRSql & "slrCodCargo " & fTpDado(DT_TEXTO, 8, True)
			' slrCodGrupoRisco is the only column in this CREATE that passes an explicit fourth
			' argument, 0. sreCodGrupoRisco does the same in the next table.
			l_CRSql = l_CRSql & "slrCodGrupoRisco " & fTpDado(DT_INTEIRO, 0, True, 0)
			l_CRSql = l_CRSql & "slrCodRisco " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "slrDataRegistro " & fTpDado(DT_DATA_HORA, 0, True)
			' Type code 4 is also used for the person-code columns of the other new tables below.
			l_CRSql = l_CRSql & "slrCodPessoa " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "slrGerTipoExposicao " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrGerRiscoEliminado " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrGerDataEliminacaoRisco " & fTpDado(DT_DATA_HORA, 0, False)
			
			l_CRSql = l_CRSql & "slrGerProtecaoEpiEpc " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrGerIntensConcentracao " & fTpDado(DT_TEXTO, 50, False)
			l_CRSql = l_CRSql & "slrGerTecnicaUtilizada " & fTpDado(DT_TEXTO, 50, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco1 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco2 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco3 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco4 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerDescricaoRisco5 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa1 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa2 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa3 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa4 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerCausa5 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao1 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao2 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao3 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao4 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerObservacao5 " & fTpDado(DT_TEXTO, 250, False)
			l_CRSql = l_CRSql & "slrGerEpiNaoUsado " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrInsalubridade " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrPericulosidade " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "slrAposEspecial " & fTpDado(DT_INTEIRO, 0, False)
			
			l_CRSql = l_CRSql & "Constraint PK_SLCRSPESS "
			l_CRSql = l_CRSql & "Primary Key(slrCodEmpresa, slrNroFilial, slrCodLotacao, slrCodCargo, slrCodGrupoRisco,slrCodRisco,slrDataRegistro,slrCodPessoa)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(23)
			GoTo ExecutaSql
		End If
LerTabela_22: 
		
		' Repeats the eight key columns of SAU_LOT_CARGO_RISCO_PESS and adds sreCodEquipamento as
		' a ninth, so each row there can have one row here per equipment code.
		If Not fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_EQUIP_PESS") Then
			mNomeTabela = "Criando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS ("
			l_CRSql = l_CRSql & "sreCodEmpresa " & fTpDado(DT_TEXTO, 3, True)
			l_CRSql = l_CRSql & "sreNroFilial " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "sreCodLotacao " & fTpDado(DT_TEXTO, 17, True)
			l_CRSql = l_CRSql & "sreCodCargo " & fTpDado(DT_TEXTO, 8, True)
			l_CRSql = l_CRSql & "sreCodGrupoRisco " & fTpDado(DT_INTEIRO, 0, True, 0)
			l_CRSql = l_CRSql & "sreCodRisco " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "sreDataRegistro " & fTpDado(DT_DATA_HORA, 0, True)
			l_CRSql = l_CRSql & "sreCodPessoa " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "sreCodEquipamento " & fTpDado(DT_TEXTO, 10, True)
			l_CRSql = l_CRSql & "sreNroCaEpi " & fTpDado(DT_TEXTO, 20, False)
			l_CRSql = l_CRSql & "sreESReqEPIMedProtecao " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "sreESReqEPICodFuncionamento " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "sreESReqEPIPrazoValidade " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "sreESReqEPIPeriodoTroca " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "sreESReqEPIHigienizacao " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "sreESEficaciaEpiEpc " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "Constraint PK_SLCRSEXPESS "
			l_CRSql = l_CRSql & "Primary Key(sreCodEmpresa, sreNroFilial, sreCodLotacao, sreCodCargo, sreCodGrupoRisco,sreCodRisco,sreDataRegistro,sreCodPessoa,sreCodEquipamento)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(24)
			GoTo ExecutaSql
		End If
LerTabela_23: 
		If Not fSeJaExisteColuna("TIPOFOLHA", "tflRegPrev") Then
			mNomeTabela = "Alterando TIPOFOLHA"
			l_CRSql = "ALTER TABLE TIPOFOLHA" & l_Inc & l_AP
			l_CRSql = l_CRSql & "tflRegPrev " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "tflTipoBenPrev " & fTpDado(DT_TEXTO, 10, False, 4)
			l_CRSql = l_CRSql & l_FP
			
			IrParaErro.Push(25)
			GoTo ExecutaSql
		End If
LerTabela_24: 
		' Keyed by person and a sequence number, so one person can hold several benefit rows.
		If Not fSeJaExisteTabela("CAD_BENEF_PREVIDENCIA") Then
			mNomeTabela = "Criando CAD_BENEF_PREVIDENCIA"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE CAD_BENEF_PREVIDENCIA ("
			l_CRSql = l_CRSql & "cbpCodPessoa " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "cbpNroSeqlBenef " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "cbpTipoBenef " & fTpDado(DT_TEXTO, 10, False)
			l_CRSql = l_CRSql & "cbpNroBenef " & fTpDado(DT_TEXTO, 50, False)
			l_CRSql = l_CRSql & "cbpDataInicio " & fTpDado(DT_DATA_HORA, 0, False)
			l_CRSql = l_CRSql & "cbpVlrBenef " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "cbpPenMorteIdQuota " & fTpDado(DT_TEXTO, 100, False)
			l_CRSql = l_CRSql & "cbpPenMorteCpfInst " & fTpDado(DT_TEXTO, 20, False)
			l_CRSql = l_CRSql & "cbpDataAlteracao " & fTpDado(DT_DATA_HORA, 0, False)
			l_CRSql = l_CRSql & "cbpDataFim " & fTpDado(DT_DATA_HORA, 0, False)
			l_CRSql = l_CRSql & "cbpMotivoFim " & fTpDado(DT_TEXTO, 10, False)
			
			l_CRSql = l_CRSql & "Constraint PK_CADBENEFPREV "
			l_CRSql = l_CRSql & "Primary Key(cbpCodPessoa, cbpNroSeqlBenef)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(26)
			GoTo ExecutaSql
		End If
LerTabela_25: 
		If Not fSeJaExisteColuna("SAU_EXM_COMPL_QI", "sq1TipoMonitBiologica") Then
			mNomeTabela = "Alterando SAU_EXM_COMPL_QI"
			l_CRSql = "ALTER TABLE SAU_EXM_COMPL_QI" & l_Inc & l_AP
			l_CRSql = l_CRSql & "sq1TipoMonitBiologica " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "sq1CodProcedimento " & fTpDado(DT_TEXTO, 10, False, 4)
			l_CRSql = l_CRSql & l_FP
			
			IrParaErro.Push(27)
			GoTo ExecutaSql
		End If
LerTabela_26: 
		' The six-column key ends in crrCodLinha. The value and rate columns use DT_DECIMAL with
		' size 0, like the other decimal columns.
		If Not fSeJaExisteTabela("BNF_BENEFICIO_RESUMO_DETALHE") Then
			mNomeTabela = "Criando BNF_BENEFICIO_RESUMO_DETALHE"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE BNF_BENEFICIO_RESUMO_DETALHE ("
			l_CRSql = l_CRSql & "crrCodEmpresa " & fTpDado(DT_TEXTO, 3, True)
			l_CRSql = l_CRSql & "crrNroFilial " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "crrCodLotacao " & fTpDado(DT_TEXTO, 17, True)
			l_CRSql = l_CRSql & "crrCodCargo " & fTpDado(DT_TEXTO, 8, True)
			l_CRSql = l_CRSql & "crrCodPessoa " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "crrCodLinha " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "crrDenomGrupamento " & fTpDado(DT_TEXTO, 50, False)
			l_CRSql = l_CRSql & "crrValor1 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "crrValor2 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "crrValor3 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "crrValor4 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "crrValor5 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "crrTaxa " & fTpDado(DT_DECIMAL, 0, False)
			
			l_CRSql = l_CRSql & " CONSTRAINT PK_BENEF_RESMDE"
			l_CRSql = l_CRSql & " PRIMARY KEY (crrCodEmpresa, crrNroFilial, crrCodLotacao, crrCodCargo, crrCodPessoa, crrCodLinha)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(28)
			GoTo ExecutaSql
		End If
LerTabela_27: 
		' A drop-then-recreate pair like the one for RUBRICA_ESOCIAL_PROCESSOS, with codLotacao as
		' the marker. mNomeTabela is not set here, so the progress text and any error prompt show
		' the previous block's label.
		If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_AVULSO_NP") Then
			If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR_AVULSO_NP", "codLotacao") Then
				l_CRSql = "DROP TABLE ESO_CAD_TRABALHADOR_AVULSO_NP"
				IrParaErro.Push(29)
				GoTo ExecutaSql
			End If
		End If
LerTabela_28: 
		If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_AVULSO_NP") Then
			mNomeTabela = "Criando ESO_CAD_TRABALHADOR_AVULSO_NP"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_AVULSO_NP ("
			l_CRSql = l_CRSql & "CodEmpresa " & fTpDado(DT_TEXTO, 3, True)
			l_CRSql = l_CRSql & "NroFilial " & fTpDado(DT_INTEIRO, 0, True)
			' Competencia and NroSeq use type code 4 and, with company and branch, form the key.
			' codLotacao is an ordinary nullable column that also serves as the marker for the
			' drop above.
			l_CRSql = l_CRSql & "Competencia " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "NroSeq " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "tpInsc " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "nrInsc " & fTpDado(DT_TEXTO, 20, False)
			l_CRSql = l_CRSql & "codLotacao " & fTpDado(DT_TEXTO, 20, False)
			l_CRSql = l_CRSql & "vrBcCp00 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrBcCp15 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrBcCp20 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrBcCp25 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrBcCp13 " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrBcFgts " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "vrDescCP " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "Constraint PK_CADTRAAVLNP "
			l_CRSql = l_CRSql & "Primary Key(CodEmpresa, NroFilial, Competencia, NroSeq)"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(30)
			GoTo ExecutaSql
		End If
LerTabela_29: 
		' This step always runs and issues no statement of its own, so nStep does not advance and
		' the bar is redrawn at the current count.
		mNomeTabela = "Atualizando Tipo de Dependente eSocial"
		
		hdl = oProg.CR_SetProgresso(mNomeTabela, nStep * nPctStep)
		' mMsgErro is cleared first so that only a message set by fAtualizaTipoDependESoclialV22
		' counts. A False result with no message lets the upgrade continue, and a False result
		' with a message ends it through ErrorExit.
		mMsgErro = ""
		If Not fAtualizaTipoDependESoclialV22() AndAlso mMsgErro <> "" Then
			fSvcPack749 = mMsgErro
			GoTo ErrorExit
		End If
		
		' Unlike the earlier ALTER blocks, these two test first that ESO_PROCESSO_ESOCIAL exists
		' and skip without a message when it does not.
		If fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
			If Not fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprCodSusp") Then
				mNomeTabela = "Alterando ESO_PROCESSO_ESOCIAL"
				' eprCodSusp and eprIndMatProc are added in separate statements with separate
				' tests, so either can be added without the other. Both pass 2 as the fourth
				' argument.
				l_CRSql = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & l_Inc & l_AP
				l_CRSql = l_CRSql & "eprCodSusp " & fTpDado(DT_TEXTO, 20, False, 2)
				l_CRSql = l_CRSql & l_FP
				
				IrParaErro.Push(31)
				GoTo ExecutaSql
			End If
		End If
LerTabela_30: 
		If fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
			If Not fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprIndMatProc") Then
				mNomeTabela = "Alterando ESO_PROCESSO_ESOCIAL"
				l_CRSql = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & l_Inc & l_AP
				l_CRSql = l_CRSql & "eprIndMatProc " & fTpDado(DT_INTEIRO, 0, False, 2)
				l_CRSql = l_CRSql & l_FP
				
				IrParaErro.Push(32)
				GoTo ExecutaSql
			End If
		End If
LerTabela_31: 
		' A drop-then-recreate pair keyed on espSerie, which the new definition makes NOT NULL and
		' part of the primary key.
		If fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
			If Not fSeJaExisteColuna("ESO_GPS_COM_PRODUCAO", "espSerie") Then
				l_CRSql = "DROP TABLE ESO_GPS_COM_PRODUCAO"
				IrParaErro.Push(33)
				GoTo ExecutaSql
			End If
		End If
LerTabela_32: 
		If Not fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
			mNomeTabela = "Criando ESO_GPS_COM_PRODUCAO"
			l_CRSql = "CREATE " & mTableComplemento & " TABLE ESO_GPS_COM_PRODUCAO ("
			l_CRSql = l_CRSql & "espCodEmpresa " & fTpDado(DT_TEXTO, 3, True)
			l_CRSql = l_CRSql & "espCodGPS " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "espCompet " & fTpDado(4, 0, True)
			l_CRSql = l_CRSql & "espTpInscricao " & fTpDado(DT_INTEIRO, 0, True)
			l_CRSql = l_CRSql & "espNrInscricao " & fTpDado(DT_TEXTO, 20, True)
			l_CRSql = l_CRSql & "espNmContratante " & fTpDado(DT_TEXTO, 70, False)
			l_CRSql = l_CRSql & "espSerie " & fTpDado(DT_TEXTO, 20, True)
			l_CRSql = l_CRSql & "espNumDocto " & fTpDado(DT_TEXTO, 20, True)
			l_CRSql = l_CRSql & "espDtEmissaoNF " & fTpDado(DT_DATA_HORA, 0, False)
			l_CRSql = l_CRSql & "espIndComercializacao " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "espVlrBruto " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espVlrContribDescPR " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espVlrGilratDescPR " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espVlrSenarDescPR " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espNrProcJud " & fTpDado(DT_TEXTO, 50, False)
			l_CRSql = l_CRSql & "esptpProc " & fTpDado(DT_INTEIRO, 0, False)
			l_CRSql = l_CRSql & "espvrCPSusp " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espvrRatSusp " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "espvrSenarSusp " & fTpDado(DT_DECIMAL, 0, False)
			l_CRSql = l_CRSql & "Constraint PK_ESOGPSCOMPRD "
			' Seven-column key; espSerie and espNumDocto belong to it, which is why both are
			' declared NOT NULL.
			l_CRSql = l_CRSql & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao,espSerie,espNumDocto )"
			
			If mClasseBD = BD_ORACLE Then
				l_CRSql = l_CRSql & " USING INDEX TABLESPACE " & gsTSINDEX
				l_CRSql = l_CRSql & ") TABLESPACE " & gsTSDADOS
			Else
				l_CRSql = l_CRSql & ")"
			End If
			
			IrParaErro.Push(34)
			GoTo ExecutaSql
		End If
LerTabela_33: 
		' Ten PARAMCALC columns are added together, tested on the first one only.
		If Not fSeJaExisteColuna("PARAMCALC", "pclESDtEfAcConv") Then
			mNomeTabela = "Alterando PARAMCALC"
			l_CRSql = "ALTER TABLE PARAMCALC" & l_Inc & l_AP
			l_CRSql = l_CRSql & "pclESDtEfAcConv " & fTpDado(DT_DATA_HORA, 0, False, 3)
			l_CRSql = l_CRSql & "pclESDscAcConv " & fTpDado(DT_TEXTO, 255, False, 3)
			l_CRSql = l_CRSql & "pclESDtLei " & fTpDado(DT_DATA_HORA, 0, False, 3)
			l_CRSql = l_CRSql & "pclESNrLei " & fTpDado(DT_TEXTO, 30, False, 3)
			l_CRSql = l_CRSql & "pclESDtEfLei " & fTpDado(DT_DATA_HORA, 0, False, 3)
			l_CRSql = l_CRSql & "pclESCodFolhaCons " & fTpDado(DT_TEXTO, 4, False, 3)
			l_CRSql = l_CRSql & "pclESDataCompetenciaCons " & fTpDado(4, 0, False, 3)
			l_CRSql = l_CRSql & "pclESInicVigenciaCons " & fTpDado(DT_DATA_HORA, 0, False, 3)
			l_CRSql = l_CRSql & "pclESCaracFolhaCons " & fTpDado(DT_INTEIRO, 0, False, 3)
			l_CRSql = l_CRSql & "pclESValidFolhaCons " & fTpDado(DT_INTEIRO, 0, False, 4)
			l_CRSql = l_CRSql & l_FP
			
			IrParaErro.Push(35)
			GoTo ExecutaSql
		End If
LerTabela_34: 
		' The last block leads to Pack2_759 either way: directly when the column exists, or
		' through the executor with code 36.
		If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscESIndCumprAvPrevio") Then
			mNomeTabela = "Alterando SELECAO_RESCISAO"
			l_CRSql = "ALTER TABLE SELECAO_RESCISAO" & l_Inc & l_AP
			l_CRSql = l_CRSql & "rscESIndCumprAvPrevio " & fTpDado(DT_INTEIRO, 0, False, 2)
			l_CRSql = l_CRSql & l_FP
			IrParaErro.Push(36)
			GoTo ExecutaSql
		Else
			GoTo Pack2_759
		End If
		
' Every block jumps here. The extra hop to PosExecutaSql keeps the success, exit and error code
' that sits between these labels off the normal path.
ExecutaSql: 
		GoTo PosExecutaSql
Pack2_759: 
		' The follow-on packs run in order, and each runs only while the result is still empty.
		' The first non-empty result is treated as the error.
		fSvcPack749 = fSvcPack749A()
		If fSvcPack749 = "" Then fSvcPack749 = fSvcPack749B()
		If fSvcPack749 = "" Then fSvcPack749 = fSvcPack749C()
		If fSvcPack749 = "" Then fSvcPack749 = fSvcPack749D()
		If fSvcPack749 <> "" Then GoTo ErrorExit
		
		' Reached only when all four follow-on packs return empty. The bar is set to 100 however
		' many statements ran.
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack749 = ""
' Shared exit for success and failure: CR_Termina closes the progress window.
ErrorExit: 
		oProg.CR_Termina()
		Exit Function
LerErro: 
		' The prompt carries the error number and description, the current mNomeTabela label and
		' the full statement text, so the failing step can be identified from the prompt alone.
		l_Auxiliar = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & mNomeTabela & vbNewLine & l_CRSql
		
		' Yes resumes at the statement after the one that failed. When mHdlADO.Execute fails, the
		' Access check, the step count and the stack pop still run, so the upgrade moves on to the
		' next block with this step left undone. No returns the message and closes the window.
		If VB6Methods.MsgBox6(l_Auxiliar & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack749 = l_Auxiliar
		Resume ErrorExit
PosExecutaSql: 
		' Each statement is passed to AtualizaPostgres and then run on mHdlADO, in that order.
		Call AtualizaPostgres(l_CRSql)
		mHdlADO.Execute(l_CRSql)
		
		' On Access, the table name of a newly created table is passed to sSetPermiteStrNula.
		' ALTER and DROP statements skip this. Here hdl is reused as a string position, not a
		' progress handle.
		If mClasseBD = BD_ACCESS Then
			' Only CREATE statements contain this prefix, so DROP and ALTER give 0 and are
			' skipped. The prefix is rebuilt from mTableComplemento exactly as the blocks build
			' it.
			hdl = InStr(l_CRSql, "CREATE " & mTableComplemento & " TABLE")
			
			If hdl <> 0 Then
				nPosParenteses = InStr(l_CRSql, "(")
				
				' The table name is whatever lies between the end of the prefix and the first '(',
				' trimmed. Example: with the prefix at position 1, 14 characters long, and '(' at
				' 25, Mid starts at 15 and takes 25 − 1 − 14 = 10 characters, which Trim reduces
				' to the name.
				cRegTabela = Trim(Mid(l_CRSql, hdl + Len("CREATE " & mTableComplemento & " TABLE"), nPosParenteses - hdl - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(cRegTabela)
			End If
		End If
		
		
		' The step is counted after execution, and also after a failed statement that the user
		' chose to skip.
		nStep = nStep + 1
		' hdl now takes the return of the progress call, replacing the string position stored
		' above.
		hdl = oProg.CR_SetProgresso(mNomeTabela, nStep * nPctStep)
		VB6Methods.DoEvents6()
		' An empty stack means control arrived without a block pushing a code. Raising an error
		' sends control to LerErro, so the state is shown to the user instead of jumping to a
		' label.
		If IrParaErro.Count = 0 Then
			Err.Raise(3)
		End If
		' Each code maps to the label right after the block that pushed it. A new block needs its
		' own code, a Push before its jump and a matching Case here.
		Select Case IrParaErro.Pop()
			Case 1
				GoTo LerTabela_1
			Case 2
				GoTo LerTabela_2
			Case 3
				GoTo LerTabela_3
			Case 4
				GoTo LerTabela_4
			Case 5
				GoTo LerTabela_5
			Case 6
				GoTo LerTabela_6
			Case 7
				GoTo LerTabela_7
			Case 8
				GoTo LerTabela_8
			Case 9
				GoTo LerTabela_9
			Case 10
				GoTo LerTabela_10
			Case 11
				GoTo LerTabela_11
			Case 12
				GoTo LerTabela_11B
			Case 13
				GoTo LerTabela_12
			Case 14
				GoTo LerTabela_13
			Case 15
				GoTo LerTabela_14
			Case 16
				GoTo LerTabela_15
			Case 17
				GoTo LerTabela_16
			Case 18
				GoTo LerTabela_17
			Case 19
				GoTo LerTabela_18
			Case 20
				GoTo LerTabela_19
			Case 21
				GoTo LerTabela_20
			Case 22
				GoTo LerTabela_21
			Case 23
				GoTo LerTabela_22
			Case 24
				GoTo LerTabela_23
			Case 25
				GoTo LerTabela_24
			Case 26
				GoTo LerTabela_25
			Case 27
				GoTo LerTabela_26
			Case 28
				GoTo LerTabela_27
			Case 29
				GoTo LerTabela_28
			Case 30
				GoTo LerTabela_29
			Case 31
				GoTo LerTabela_30
			Case 32
				GoTo LerTabela_31
			Case 33
				GoTo LerTabela_32
			Case 34
				GoTo LerTabela_33
			Case 35
				GoTo LerTabela_34
			Case 36
				GoTo Pack2_759
		End Select
		' Reached only by a popped code outside 1 to 36, and it leaves without calling CR_Termina.
		Exit Function
	End Function
End Module
