' Applies schema update 602 to the database: after making sure Oracle tablespace names are known,
' it creates each of four tables only if absent, then replaces the NVLIDIOM row of
' CARACTERISTICA_HEADER. Every statement is built into sSql and run through the shared Executa0
' block. Each step reaches that block with GoTo after pushing its step number on Pilha, and
' Executa0 executes the statement, updates progress and pops that number to jump back to the
' following NEXTSTEPn label. Errors go to the NextStep handler, which lets the user continue or
' stop; stopping and normal completion both leave through fim0, which closes the progress window.
Partial Module Pack1
	' Database classes (mClasseBD): 0 Access, 1 Oracle.
	Private Const ACESSO_ As Short = 0
	Private Const ORACLE_ As Short = 1
	' fTpDado type codes: 3 small integer, 4 long integer, 8 date, 10 VARCHAR(pTam).
	Private Const TpTiny_ As Short = 3
	Private Const TpLong_ As Short = 4
	Private Const TpData_ As Short = 8
	Private Const TpTexto_ As Short = 10

	''' <summary>
	''' Returns "" when all steps ran or the user chose to continue past errors; otherwise the error
	''' text shown in the prompt, or the tablespace message.
	''' </summary>
	Public Function fSvcPack602(
		) As String
		Dim sSql As String
		Dim nPos1, nPos2 As Short
		Dim sProcesso, sPack60, sObs As String
		Dim n_Produto, nPos As Short
		Dim nPesoProg, nCountProg As Double
		Dim sErro, sParam As String
		Dim sFP As String
		Dim sAP As String
		Dim sOldTabela, sInc As String
		Dim nVezes As Short
        Dim iStatus As Short

		' Errors anywhere below jump to NextStep, including the one Executa0 raises on an empty
		' Pilha.
		On Error GoTo NextStep
		' Holds the step number Executa0 must return to; each GoTo Executa0 is preceded by one
		' Push, which Executa0 pops.
		Dim Pilha As New Stack(Of Integer)
		
		' Each executed statement advances progress by this amount, one sixth, so the sixth
		' statement reports 100.
		nCountProg = 100 / 6
		
		sPack60 = ""
		With oProg
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 602"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		nPesoProg = 0
		
		oProg.CR_SetProgresso("Verificação", nPesoProg * nCountProg)
		DoEvents6()
		
		' Oracle only: the CREATE statements below append gsTSINDEX and gsTSDADOS, so when either
		' is missing the dialog asks for them; if the dialog fails, the update ends before
		' anything is executed.
		If mClasseBD = ORACLE_ And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = ("Solicitação Tablespaces")
			SPTablespace.ShowDialog()
			If Not gfTSStatus Then
				fSvcPack602 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		InicializaVariaveis(sOldTabela, sInc, sAP, sFP)
		
		' Each table is created only when fSeJaExisteTabela reports it absent, so rerunning skips
		' existing tables; a skipped step also skips its progress increment, so with all four
		' tables present progress reaches only 2 × 16.67 ≈ 33.3.
		If Not fSeJaExisteTabela("CST_CRL_HIST_PROFISSIONAL") Then
			sProcesso = "Criando CST_CRL_HIST_PROFISSIONAL"
			sSql = "CREATE " & mTableComplemento & " TABLE CST_CRL_HIST_PROFISSIONAL ("
			' No comma is added here between columns or before the Constraint clause, so the
			' separator has to come from the text fTpDado returns.
			sSql = sSql & "CodPessoa " & fTpDado(TpLong_, 0, True) 'NÃO NULO
			sSql = sSql & "NroSequencial " & fTpDado(TpTiny_, 0, True) 'NÃO NULO
			sSql = sSql & "CodArea " & fTpDado(TpTexto_, 3)
			sSql = sSql & "NomeEmpresa " & fTpDado(TpTexto_, 70)
			sSql = sSql & "NomeCargo " & fTpDado(TpTexto_, 70)
			sSql = sSql & "Cidade " & fTpDado(TpTexto_, 30)
			sSql = sSql & "Estado " & fTpDado(TpTexto_, 2)
			sSql = sSql & "Pais " & fTpDado(TpTexto_, 20)
			sSql = sSql & "DataAdmissao " & fTpDado(TpData_, 0)
			sSql = sSql & "DataSaida " & fTpDado(TpData_, 0)
			sSql = sSql & "CodMotivoSaida " & fTpDado(TpTexto_, 3)
			sSql = sSql & "Observacao " & fTpDado(TpTexto_, 255)
			sSql = sSql & "Status " & fTpDado(TpTiny_, 0)
			sSql = sSql & "Observacao1 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Observacao2 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Observacao3 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Observacao4 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Observacao5 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Constraint PK_CSTHPROF "
			sSql = sSql & "Primary Key(CodPessoa, NroSequencial)"
			' Oracle places the primary-key index in the index tablespace and the table in the
			' data tablespace; Access just closes the column list.
			If mClasseBD = ORACLE_ Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
            Pilha.Push(1)
            GoTo Executa0
		End If
        '
NEXTSTEP1:
        If Not fSeJaExisteTabela("CST_DIVULGACOES_TEC") Then
			sProcesso = "Criando CST_DIVULGACOES_TEC"
			sSql = "CREATE " & mTableComplemento & " TABLE CST_DIVULGACOES_TEC ("
			sSql = sSql & "CodPessoa " & fTpDado(TpLong_, 0, True) 'NÃO NULO
			sSql = sSql & "NroSequencial " & fTpDado(TpTiny_, 0, True) 'NÃO NULO
			sSql = sSql & "Titulo " & fTpDado(TpTexto_, 70)
			sSql = sSql & "Status " & fTpDado(TpTiny_, 0)
			sSql = sSql & "Descricao " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Descricao1 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Descricao2 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Descricao3 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Descricao4 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Descricao5 " & fTpDado(TpTexto_, 250)
			sSql = sSql & "Constraint PK_CSTDIVULGTEC "
			sSql = sSql & "Primary Key(CodPessoa, NroSequencial)"
			If mClasseBD = ORACLE_ Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
            Pilha.Push(2)
            GoTo Executa0
		End If
        '
NEXTSTEP2:
        If Not fSeJaExisteTabela("CST_IDIOMAS") Then
			sProcesso = "Criando CST_IDIOMAS"
			sSql = "CREATE " & mTableComplemento & " TABLE CST_IDIOMAS ("
			sSql = sSql & "CodPessoa " & fTpDado(TpLong_, 0, True) 'NÃO NULO
			sSql = sSql & "NroSequencial " & fTpDado(TpTiny_, 0, True) 'NÃO NULO
			sSql = sSql & "Idioma " & fTpDado(TpTexto_, 70)
			sSql = sSql & "Nivel " & fTpDado(TpTexto_, 8)
			sSql = sSql & "NivelEntende " & fTpDado(TpTexto_, 8)
			sSql = sSql & "NivelLe " & fTpDado(TpTexto_, 8)
			sSql = sSql & "NivelEscreve " & fTpDado(TpTexto_, 8)
			sSql = sSql & "NivelFala " & fTpDado(TpTexto_, 8)
			sSql = sSql & "Status " & fTpDado(TpTiny_, 0)
			sSql = sSql & "Constraint PK_CSTIDIOMAS "
			sSql = sSql & "Primary Key(CodPessoa, NroSequencial)"
			If mClasseBD = ORACLE_ Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
            Pilha.Push(3)
            GoTo Executa0
		End If
        '
NEXTSTEP3:
        If Not fSeJaExisteTabela("NVLIDIOM") Then
			sProcesso = "Criando NVLIDIOM"
			sSql = "CREATE " & mTableComplemento & " TABLE NVLIDIOM ("
			sSql = sSql & "cadCodDetAssunto " & fTpDado(TpTexto_, 10, True) 'NÃO NULO
			sSql = sSql & "cadDenominacao " & fTpDado(TpTexto_, 50)
			sSql = sSql & "cadReserva " & fTpDado(TpTexto_, 20)
			sSql = sSql & "Constraint PK_NVLIDIOM "
			sSql = sSql & "Primary Key(cadCodDetAssunto)"
			If mClasseBD = ORACLE_ Then
				sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
				sSql = sSql & ") TABLESPACE " & gsTSDADOS
			Else
				sSql = sSql & ")"
			End If
            Pilha.Push(4)
            GoTo Executa0
		End If
        '
NEXTSTEP4:
        sProcesso = "Atualizando Características..."
		' Deleting before inserting leaves one NVLIDIOM header row however many times the update
		' runs; unlike the CREATE steps, these two statements run every time.
		sSql = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='NVLIDIOM'"
        Pilha.Push(5)
        GoTo Executa0
NEXTSTEP5:
        sSql = "INSERT INTO CARACTERISTICA_HEADER VALUES ('NVLIDIOM','Nível do Idioma',1,NULL)"
        Pilha.Push(6)
        GoTo Executa0
NEXTSTEP6:
        '
        '----------------------------------------------------------
        '
        fSvcPack602 = ""
fim0:
        oProg.CR_Termina()
        Exit Function
        '
NextStep:
		' The message combines the error, the current step and the SQL text being built or run.
		sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
		' Yes resumes at the statement after the failing one, so a failed Execute in Executa0
		' still counts progress and returns to its step; No returns the message and closes the
		' progress window.
		If MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
			Resume Next
		End If
		fSvcPack602 = sErro
		Resume fim0
        '
Executa0:
        AtualizaPostgres(sSql) '05.04.2017
        mHdlADO.Execute(sSql)
        If mClasseBD = ACESSO_ Then
            ' Access only: the created table's name is cut from the text between the CREATE …
            ' TABLE prefix and the first "(", for example CST_IDIOMAS, and passed to
            ' sSetPermiteStrNula; DELETE and INSERT statements give nPos1 = 0 and are skipped.
            nPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If nPos1 Then
                nPos2 = InStr(sSql, "(")
                ' With the prefix at position 1 and of length L, the name starts at 1 + L and
                ' spans nPos2 − 1 − L characters before Trim.
                sOldTabela = Trim(Mid(sSql, nPos1 + Len("CREATE " & mTableComplemento & " TABLE"), nPos2 - nPos1 - Len("CREATE " & mTableComplemento & " TABLE"))) 'CREATE TABLE tabela()
                sSetPermiteStrNula(sOldTabela)
            End If
        End If
        '
        nVezes = nVezes + 1
        ' nVezes counts executed statements, so progress is nVezes × 100/6; the third executed
        ' statement reports 50.
        nPos = oProg.CR_SetProgresso(sProcesso, nVezes * nCountProg)
        DoEvents6()
        '
        If Pilha.Count = 0 Then
            ' Every jump into Executa0 follows a Push, so an empty stack means no step is waiting
            ' for the return; the raised error is handled by NextStep.
            Err.Raise(vbObjectError + 3,,)
        Else
            ' The popped number selects the NEXTSTEPn label that follows the step which pushed it.
            Select Case Pilha.Pop
                Case 1
                    GoTo NEXTSTEP1
                Case 2
                    GoTo NEXTSTEP2
                Case 3
                    GoTo NEXTSTEP3
                Case 4
                    GoTo NEXTSTEP4
                Case 5
                    GoTo NEXTSTEP5
                Case 6
                    GoTo NEXTSTEP6
            End Select
        End If

    End Function
End Module
