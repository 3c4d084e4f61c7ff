' Applies schema update #500: it creates the ENCARGOS, CES_QL_ENCARGOS, FONTEREC and MANAD tables,
' refreshes two CARACTERISTICA_HEADER rows and adds columns to PESSOA_CANDIDATO and PESSOA_FUNC.
' Each step builds a statement in xSql, pushes the number of its resume point onto Stack and jumps
' to a shared block that executes it, advances progress and pops the number to jump back. Table
' and column steps are skipped when fSeJaExisteColuna finds the column. Errors reach a handler
' that lets the user continue or stop; the result is "" on success and the error text otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module Pack1
	
	Function fSvcPack500() As String
		Dim xSql As String
		Dim sNomeTabela As String = ""
		Dim sTask As String = ""
		Dim StrErr As String = ""
		Dim TTMov, CtaV, CtaT As Short
		Dim Prog As Double
		Dim sAlt As String = "", sInc As String = "", sAP As String = "", sFP As String = ""
        ' Return stack for the shared execute block: each step pushes one number from 1 to 16 and
        ' the block pops exactly one, so pushes and pops must stay paired.
        Dim Stack As New Stack(Of Integer)
        On Error GoTo ErrorHandler
		xSql = ""
		' The progress window comes from CRRotinas.oProg and is closed with CR_Termina on every
		' exit, by the early return below or through Sail.
		Dim oProgVerif As CRProg80.CRProgresso = CRRotinas.oProg
		oProgVerif.CR_iAtivaGlobal = False
		oProgVerif.CR_iPermiteInterromper = False
		oProgVerif.CR_iTituloJanela = "Atualização #500"
		oProgVerif.CR_iTituloProcesso = "Atualizando tabelas..."
		' Sixteen is the most statements one run can execute, so each adds 6.25 percent.
		Prog = 100 / 16
		TTMov = 0
		CRRotinas.oProg.CR_SetProgresso("Verificação", 1 * Prog)
		VBLibrary.VB6Methods.DoEvents6()
		' Class-1 databases need data and index tablespace names for the CREATE statements; a
		' modal form asks for missing ones, and the update stops if gfTSStatus is still false.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sTask = "Solicitação Tablespaces"
			My.Forms.SPTablespace.Show(1, Nothing)
			If Not gfTSStatus Then
				fSvcPack500 = "Tablespaces não informadas!"
				CRRotinas.oProg.CR_Termina()
				Exit Function
			End If
		End If
		' Fills sInc, sAP and sFP, which the ALTER TABLE steps splice around each new column
		' definition.
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		' A table counts as existing when its key column exists.
		If Not fSeJaExisteColuna("ENCARGOS", "cadCodDetAssunto") Then
			sTask = "Criando ENCARGOS"
			xSql = "CREATE " & mTableComplemento & " TABLE ENCARGOS ("
			xSql = xSql & "cadCodDetAssunto " & fTpDado(10, 10, True)
			xSql = xSql & "cadDenominacao " & fTpDado(10, 50)
			xSql = xSql & "cadReserva " & fTpDado(10, 20)
			xSql = xSql & "Constraint PK_ENCARGOS "
			xSql = xSql & "Primary Key(cadCodDetAssunto)"
			' Only class-1 databases put the key index and table data in the chosen tablespaces;
			' other classes just close the column list.
			If mClasseBD = 1 Then
				xSql = xSql & " USING INDEX TABLESPACE " & gsTSINDEX
				xSql = xSql & ") TABLESPACE " & gsTSDADOS
			Else
				xSql = xSql & ")"
			End If
            Stack.Push(1)
            GoTo AtualizaBase
        End If
' This delete-then-insert pair runs on every execution, so a repeated update replaces the ENCARGOS
' header row instead of duplicating it; when the table exists, control falls straight in here.
L0:
			sTask = "Atualizando Características..."
			xSql = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='ENCARGOS'"
            Stack.Push(2)
            GoTo AtualizaBase
L1:
			xSql = "INSERT INTO CARACTERISTICA_HEADER VALUES ('ENCARGOS','Encargos do Quadro de Lotação',1,NULL)"
            Stack.Push(3)
            GoTo AtualizaBase
L2:
		If Not fSeJaExisteColuna("CES_QL_ENCARGOS", "CodEmpresa") Then
			sTask = "Criando CES_QL_ENCARGOS"
			xSql = "CREATE " & mTableComplemento & " TABLE CES_QL_ENCARGOS ("
			xSql = xSql & "CodEmpresa " & fTpDado(10, 3, True)
			xSql = xSql & "TipoPessoa " & fTpDado(10, 2, True)
			xSql = xSql & "CodEncargo " & fTpDado(10, 10, True)
			xSql = xSql & "PercEncargo " & fTpDado(7, 0, False)
			xSql = xSql & "VlrEncargo1 " & fTpDado(7, 0, False)
			xSql = xSql & "VlrEncargo2 " & fTpDado(7, 0, False)
			xSql = xSql & "VlrEncargo3 " & fTpDado(7, 0, False)
			xSql = xSql & "Constraint PK_QLP_ENCARGO "
			xSql = xSql & "Primary Key(CodEmpresa,TipoPessoa,CodEncargo)"
			If mClasseBD = 1 Then
				xSql = xSql & " USING INDEX TABLESPACE " & gsTSINDEX
				xSql = xSql & ") TABLESPACE " & gsTSDADOS
			Else
				xSql = xSql & ")"
			End If
            Stack.Push(4)
            GoTo AtualizaBase
        End If
L3:
		If Not fSeJaExisteColuna("FONTEREC", "cadCodDetAssunto") Then
			sTask = "Criando FONTEREC"
			xSql = "CREATE " & mTableComplemento & " TABLE FONTEREC ("
			xSql = xSql & "cadCodDetAssunto " & fTpDado(10, 10, True)
			xSql = xSql & "cadDenominacao " & fTpDado(10, 50)
			xSql = xSql & "cadReserva " & fTpDado(10, 20)
			xSql = xSql & "Constraint PK_FONTEREC "
			xSql = xSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = 1 Then
				xSql = xSql & " USING INDEX TABLESPACE " & gsTSINDEX
				xSql = xSql & ") TABLESPACE " & gsTSDADOS
			Else
				xSql = xSql & ")"
			End If
            Stack.Push(5)
            GoTo AtualizaBase
        End If
L4:
			sTask = "Atualizando Características..."
			xSql = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='FONTEREC'"
            Stack.Push(6)
            GoTo AtualizaBase
L5:
			xSql = "INSERT INTO CARACTERISTICA_HEADER VALUES ('FONTEREC','Fonte de Recrutamento',1,NULL)"
            Stack.Push(7)
			GoTo AtualizaBase
L6:
        ' Each column has its own guard and resume label inside the If, so an existing column is
        ' skipped without affecting the others.
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaFonteRecrutamento") Then
			sTask = "Alterando PESSOA_CANDIDATO"
			xSql = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
			xSql = xSql & "pcaFonteRecrutamento " & fTpDado(10, 10, False, 4)
			xSql = xSql & sFP
			xSql = xSql
            Stack.Push(8)
            GoTo AtualizaBase
L7:
        End If
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao1") Then
            sTask = "Alterando PESSOA_CANDIDATO"
            xSql = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            xSql = xSql & "pcaObservacao1 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(9)
            GoTo AtualizaBase
L8:
        End If
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao2") Then
            sTask = "Alterando PESSOA_CANDIDATO"
            xSql = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            xSql = xSql & "pcaObservacao2 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(10)
            GoTo AtualizaBase
L9:
        End If
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao3") Then
            sTask = "Alterando PESSOA_CANDIDATO"
            xSql = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            xSql = xSql & "pcaObservacao3 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(11)
            GoTo AtualizaBase
L10:
        End If
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao1") Then
            sTask = "Alterando PESSOA_FUNC"
            xSql = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            xSql = xSql & "pfuObservacao1 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(12)
            GoTo AtualizaBase
L11:
        End If
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao2") Then
            sTask = "Alterando PESSOA_FUNC"
            xSql = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            xSql = xSql & "pfuObservacao2 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(13)
            GoTo AtualizaBase
L12:
        End If
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao3") Then
            sTask = "Alterando PESSOA_FUNC"
            xSql = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            xSql = xSql & "pfuObservacao3 " & fTpDado(10, 255, False, 4)
            xSql = xSql & sFP
            xSql = xSql
            Stack.Push(14)
            GoTo AtualizaBase
L13:
        End If
		' MANAD is dropped and rebuilt on every run. If the drop fails, say because the table is
		' absent, and the user continues, Resume Next carries on inside the execute block, number
		' 15 is still popped and L14 creates the table.
		sTask = "Removendo MANAD"
		xSql = "DROP TABLE MANAD"
        Stack.Push(15)
        GoTo AtualizaBase
L14:
		sTask = "Criando MANAD"
		xSql = "CREATE " & mTableComplemento & " TABLE MANAD ("
		xSql = xSql & "manCodEmpresa " & fTpDado(10, 3, True)
		xSql = xSql & "manChavePrincipal " & fTpDado(10, 20, True)
		xSql = xSql & "manNroSequencia " & fTpDado(4, 0, True)
		xSql = xSql & "manChaveAux1 " & fTpDado(10, 40, True)
		xSql = xSql & "manChaveAux2 " & fTpDado(10, 40, True)
		xSql = xSql & "manChaveAux3 " & fTpDado(10, 40, True)
		xSql = xSql & "manChaveAux4 " & fTpDado(10, 40, True)
		xSql = xSql & "manRegParte1 " & fTpDado(10, 250, False)
		xSql = xSql & "manRegParte2 " & fTpDado(10, 250, False)
		xSql = xSql & "Constraint PK_MANAD "
		xSql = xSql & "Primary Key(manCodEmpresa, manChavePrincipal, manNroSequencia, manChaveAux1, manChaveAux2, manChaveAux3, manChaveAux4)"
		If mClasseBD = 1 Then
			xSql = xSql & " USING INDEX TABLESPACE " & gsTSINDEX
			xSql = xSql & ") TABLESPACE " & gsTSDADOS
		Else
			xSql = xSql & ")"
		End If
        ' No GoTo follows this push: execution falls through AtualizaBase into the execute block,
        ' and number 16 leads to L16.
        Stack.Push(16)
AtualizaBase:
        GoTo ConfimaSvcPack
L16:
        ' Set explicitly because skipped steps leave TTMov below 16.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack500 = ""
Sail:
        CRRotinas.oProg.CR_Termina()
		Exit Function
ErrorHandler: 
		StrErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTask & vbCrLf & xSql
		If VBLibrary.VB6Methods.MsgBox6(StrErr & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			' Resume Next continues after the failed statement; when that is Execute, the rest of
			' the execute block still runs and the step's number is popped as usual.
			Resume Next
		End If
		fSvcPack500 = StrErr
		' Answering No returns the error text and passes through Sail so the progress window is
		' closed.
		Resume Sail

ConfimaSvcPack: 
		' The statement goes to AtualizaPostgres before it runs on the ADO connection mHdlADO.
		AtualizaPostgres(xSql)
        mHdlADO.Execute(xSql)
		' Only class-0 databases get this follow-up. It runs only for CREATE TABLE statements, and
		' the text between the word TABLE and the first "(" is passed to sSetPermiteStrNula.
		If mClasseBD = 0 Then
			CtaV = InStr(xSql, "CREATE " & mTableComplemento & " TABLE")
			If CtaV <> 0 Then
				CtaT = InStr(xSql, "(")
				' With P the CREATE prefix, CtaV is 1 for statements built here and CtaT marks the
				' first "("; for "P ENCARGOS (" Mid starts just past P, stops before "(", and Trim
				' yields ENCARGOS.
				sNomeTabela = Trim(Mid(xSql, CtaV + Len("CREATE " & mTableComplemento & " TABLE"), CtaT - CtaV - Len("CREATE " & mTableComplemento & " TABLE")))
				sSetPermiteStrNula(sNomeTabela)
			End If
		End If
		TTMov = TTMov + 1
		' Progress grows by Prog (100 / 16) per executed statement, reaching 100 only when all 16
		' run. CtaV is reused here only to hold the return value.
		CtaV = CRRotinas.oProg.CR_SetProgresso(sTask, TTMov * Prog)
		VBLibrary.VB6Methods.DoEvents6()
        ' An empty stack means the block was reached without a return point; the raised error
        ' hands that to the handler.
        If Stack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each number maps to the label right after the step that pushed it.
        Select Case Stack.Pop
            Case 1
                GoTo L0
            Case 2
                GoTo L1
            Case 3
                GoTo L2
            Case 4
                GoTo L3
            Case 5
                GoTo L4
            Case 6
                GoTo L5
            Case 7
                GoTo L6
            Case 8
                GoTo L7
            Case 9
                GoTo L8
            Case 10
                GoTo L9
            Case 11
                GoTo L10
            Case 12
                GoTo L11
            Case 13
                GoTo L12
            Case 14
                GoTo L13
            Case 15
                GoTo L14
            Case 16
                GoTo L16
        End Select
        ' Reached only if a popped number has no case, which no push here produces.
        Exit Function
	End Function
End Module
