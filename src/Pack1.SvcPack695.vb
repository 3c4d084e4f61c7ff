' Creates the CST_APURDIFCONTR table when it is missing, reporting progress through oProg. When
' mClasseBD is 1 and a tablespace name is blank, it first shows SPTablespace modally and stops if
' gfTSStatus stays false. The CREATE statement is built by concatenation, then control jumps to
' the shared Sql_Grupo block. That block executes it, adjusts the new table when mClasseBD is 0,
' and pops a marker from nSteps to know where to jump back. It returns an empty string on success,
' or the error text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Module Pack1
	Public Function fSvcPack695() As String
		' Return-point stack for the GoTo-based Sql_Grupo subroutine: push a marker before jumping
		' there, and Sql_Grupo pops it to pick the label to resume at.
		Dim nSteps As Stack(Of Integer) = New Stack(Of Integer)
		On Error GoTo Err_fSvcPack695
		Dim sSql As String = ""
		Dim nPosAux As Short
        Dim nPosAux1 As Short
        Dim sProcesso As String = ""
		Dim sTabela As String = ""
		Dim sMsg As String = ""
		Dim nContador As Short
        Dim nIncremento As Double
		Dim sInc As String = ""
		Dim sAlt As String = ""
		Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 695"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
		' One SQL step is expected, so after it nContador * nIncremento = 1 * 100 fills the bar.
		nIncremento = 100
		nContador = 0
		oProg.CR_SetProgresso("Verificação", nIncremento * 1)
			VB6Methods.DoEvents6()

			If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
				sProcesso = "Solicitação Tablespaces"
				Call SPTablespace.Show(1, Nothing)
				If Not gfTSStatus Then
					fSvcPack695 = "Tablespaces não informadas!"
					GoTo Function_Exit
				End If
			End If
		Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' If the table already exists, nothing is executed and control falls through to
        ' Grupo_Proximo, so rerunning the pack is harmless.
        If Not fSeJaExisteTabela("CST_APURDIFCONTR") Then
            sProcesso = "Criando CST_APURDIFCONTR"
            sSql = "CREATE " & mTableComplemento & " TABLE CST_APURDIFCONTR ("
            sSql = sSql & "memCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "memTipoFolha " & fTpDado(10, 4, True, 0)
            sSql = sSql & "memTipoFolhaSecund " & fTpDado(10, 4, True, 0)
            sSql = sSql & "memDataCompet " & fTpDado(4, 0, True, 0)
            sSql = sSql & "memDtInicVigencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "memDtFimVigencia " & fTpDado(8, 0, False, 0)
            sSql = sSql & "memCaracFolha " & fTpDado(3, 0, True, 0)
            sSql = sSql & "memCodEmpresa " & fTpDado(10, 3, False, 0)
            sSql = sSql & "memNroFilial " & fTpDado(3, 0, False, 0)
            sSql = sSql & "memCodLotacao " & fTpDado(10, 17, False, 0)
            sSql = sSql & "memRubricaPrincipal " & fTpDado(3, 0, True, 0)
            sSql = sSql & "memCodigoRubrica " & fTpDado(3, 0, True, 0)
            sSql = sSql & "memCompetValor " & fTpDado(4, 0, True, 0)
            sSql = sSql & "memCampoRefValor " & fTpDado(3, 0, False, 0)
            sSql = sSql & "memValorCalculado " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memValorCorrigido " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memMediaOriginal " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memMediaRecalc " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memMediaDif " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memVlrRubOriginal " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memVlrRubRecalc " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memVlrRubDif " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncEmpresaOriginal " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncTerceirosOriginal " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncSATOriginal " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncEmpresaRecalc " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncTerceirosRecalc " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncSATRecalc " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncEmpresaDif " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncTerceirosDif " & fTpDado(7, 0, False, 0)
            sSql = sSql & "memEncSATDif " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_APURDIF "
            sSql = sSql & "Primary Key(memCodPessoa, memTipoFolha, memTipoFolhaSecund, memDataCompet, memDtInicVigencia, memCaracFolha, memRubricaPrincipal,memCodigoRubrica, memCompetValor)"
            ' With mClasseBD = 1, the primary-key index and the table are placed in the
            ' tablespaces gathered above; otherwise only the column list is closed.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Marker 1 makes Sql_Grupo return to Grupo_Proximo.
            nSteps.Push(1)
            GoTo Sql_Grupo
        End If

    Grupo_Proximo:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack695 = ""
    Function_Exit:
        oProg.CR_Termina()
        Exit Function
' The message carries the error number, description, current step and the failing SQL. Yes resumes
' at the statement after the failing one; No returns the message and leaves through Function_Exit
' so the progress window is closed.
Err_fSvcPack695:
		sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
    If VB6Methods.MsgBox6(sMsg + "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
      Resume Next
    End If
    fSvcPack695 = sMsg
    Resume Function_Exit
Sql_Grupo:
    ' The statement is passed to AtualizaPostgres before mHdlADO executes it.
    Call AtualizaPostgres(sSql)
    mHdlADO.Execute(sSql)
    If mClasseBD = 0 Then
      ' The table name is the trimmed text between the CREATE ... TABLE prefix and the first "(".
      ' Here that gives CST_APURDIFCONTR, which is handed to sSetPermiteStrNula.
      nPosAux = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
      If nPosAux Then
        nPosAux1 = InStr(sSql, "(")
        sTabela = Trim(Mid(sSql, nPosAux + Len("CREATE " & mTableComplemento & " TABLE"), nPosAux1 - nPosAux - Len("CREATE " & mTableComplemento & " TABLE")))
        Call sSetPermiteStrNula(sTabela)
      End If
    End If
    nContador = nContador + 1
    nPosAux = oProg.CR_SetProgresso(sProcesso, (nContador * nIncremento))
    VB6Methods.DoEvents6()
    ' Reaching here without a pushed marker is treated as an error (number 3) and sent to the
    ' handler.
    If nSteps.Count = 0 Then Err.Raise(3)
    Dim nStepReturn As Integer = nSteps.Pop
    Select Case nStepReturn
      Case 1 : GoTo Grupo_Proximo
    End Select
    ' Reached only when the popped marker matches no Case.
    Exit Function
	End Function
End Module
