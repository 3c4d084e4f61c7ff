' These functions are update steps for the database. Each one opens a progress window and, when
' mClasseBD is 1 and either tablespace global is blank, asks for the tablespaces before changing
' anything. Each step works only on tables that already exist, and returns an empty string on
' success or an error text. fSvcPack790 inserts three portal menu rows and enables them for each
' row of EMPRESA. fSvcPack791 and fSvcPack809 add columns by sending each statement through one
' shared execution block, which uses a stack of integer codes to jump back to the right step.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Partial Module Pack2


    ''' <summary>
    ''' Runs the menu step; it is written so that running it again does nothing once menu 14004
    ''' exists.
    ''' </summary>
    Function fSvcPack790() As String
        'TREINAMENTO VIRTUAL
        '--------------------------------------------------------------------------
        On Error GoTo Trata_Erro
        '                         DECLARACAO DE VARIAVEIS
        '--------------------------------------------------------------------------
        Dim PilhaProcesso As New Stack(Of Integer)
        Dim sSQL As String
        Dim sProcessando As String
        Dim sProcessoAux As String
        Dim sMsg As String
        Dim sTabAux As String
        Dim iCont As Short
        Dim pos_fecha As Short
        Dim Progresso As Double
        Dim sSP As String
        Dim oADOConnAux As New ADODB.ConnectionClass
        oADOConnAux = mHdlADO

        Dim rsWMC As ADODB.Recordset

        '--------------------------------------------------------------------------
        '                ATRIBUI VALORES INICIAIS A VARIAVEIS

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 790"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        Progresso = 100
        iCont = 0
        Call oProg.CR_SetProgresso("Verificação", Progresso * 1)
        DoEvents6()
        ' SPTablespace is shown modally, so gfTSStatus is read only after that form closes; a
        ' False status ends the step before any SQL runs.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcessoAux = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack790 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        'TREINAMENTO VIRTUAL
        'CHAMADO : CR30187
        sSP = "WEB_MENU_PORTAL"
        ' Both portal tables must exist, because every insert below writes to one of them; if
        ' either is missing, the step jumps to cleanup without writing anything.
        If fSeJaExisteTabela(sSP) = False Then
            GoTo LABEL_RETORNO
        End If
        sSP = "WEB_MENU_PORTAL_CONFIG"
        If fSeJaExisteTabela(sSP) = False Then
            GoTo LABEL_RETORNO
        End If


        ' The array grows by one slot per company row through ReDim Preserve; with an empty
        ' EMPRESA table it stays empty, and the loop further down inserts no config rows.
        Dim sCodEmp2() As String = {}
        Dim sEmp As Object = Nothing
        Dim iPos As Int16


        sSQL = "SELECT empCodEmpresa FROM EMPRESA"
        iPos = 0
        Dim rsFil As ADODB.Recordset = mHdlADO.Execute(sSQL, , 0)

        While Not rsFil.EOF
            ReDim Preserve sCodEmp2(iPos)
            sCodEmp2(iPos) = rsFil.Fields("empCodEmpresa").Value
            iPos = iPos + 1
            rsFil.MoveNext()
        End While

        sSQL = "SELECT * FROM WEB_MENU_PORTAL WHERE wmpcodmenu = 14004"
        rsWMC = mHdlADO.Execute(sSQL, , 0)

        ' Only menu 14004 is checked; its presence is taken to mean that all three menus and their
        ' config rows were already added, so a second run inserts no duplicates.
        If Not rsWMC.EOF Then GoTo LABEL_RETORNO

        sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(14004, 'Solicitação do 13o Salário')"
        Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)
        sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(14005, 'Inclusão de Dependente')"
        Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)
        sSQL = "INSERT INTO WEB_MENU_PORTAL(wmpcodmenu, wmpNome) VALUES(14006, 'Solicitações de Benefícios')"
        Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)

        sSQL = ""

        ' Each company gets three config rows with wmcExibe set to 1, one for each new menu code.
        ' Single quotes in the code are doubled for the SQL literal, so a code O'B is written as
        ' 'O''B'.
        For Each sEmp In sCodEmp2
            sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(sEmp, "'", "''") & "', 14004, 1)"
            Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)

            sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(sEmp, "'", "''") & "', 14005, 1)"
            Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)

            sSQL = "INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(sEmp, "'", "''") & "', 14006, 1)"
            Call Executa(sSQL, sTabAux, iCont, sProcessoAux, Progresso, 0)
        Next


        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack790 = ""

' Cleanup is reached on success, on the early skip paths and when the user stops after an error,
' so both recordsets are closed and the progress window is ended on every one of those exits.
LABEL_RETORNO:
        sFechaRecordset769(rsFil)
        sFechaRecordset769(rsWMC)
        Call oProg.CR_Termina()
        Exit Function

' The message holds the error number, the description, the current process name and the last SQL
' text. Yes resumes at the statement after the failing one; No returns the message as the function
' result and goes to cleanup.
Trata_Erro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcessoAux & vbCrLf & sSQL
        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack790 = sMsg
            Resume LABEL_RETORNO
        End If
    End Function

    ''' <summary>
    ''' Adds a column to PESSOA_FUNC and fills it from an existing column. Each statement is built
    ''' here and then handed to the shared block at LABEL_ERRO_SQWL.
    ''' </summary>
    Function fSvcPack791() As String
        '--------------------------------------------------------------------------
        '    TREINAMENTO VIRTUAL
        '--------------------------------------------------------------------------
        On Error GoTo Trata_Erro
        '                         DECLARACAO DE VARIAVEIS
        '--------------------------------------------------------------------------
        Dim PilhaProcesso As New Stack(Of Integer)
        Dim sSQL As String
        Dim iPos As Short, iPos_Aux As Short
        Dim sProcessando As String
        Dim sProcessoAux As String
        Dim sInCreate As String
        Dim sCampo As String
        Dim sMsg As String
        Dim sTabAux As String
        Dim iCont As Short
        Dim pos_fecha As Short
        Dim Progresso As Double
        Dim sSP As String
        Dim sNomeTabela As String
        Dim oADOConnAux As New ADODB.ConnectionClass
        oADOConnAux = mHdlADO

        Dim sCreate As String
        Dim sInc As String
        Dim sFP As String
        Dim sAlt As String
        Dim sAP As String
        '--------------------------------------------------------------------------
        '                ATRIBUI VALORES INICIAIS A VARIAVEIS

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 791"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        Progresso = 100 / 2
        iCont = 0
        Call oProg.CR_SetProgresso("Verificação", Progresso * 1)
        DoEvents6()
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcessoAux = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack791 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '09/05/2019
        '/*  PESSOA_FUNC-campo novo */
        sSP = "PESSOA_FUNC"
        If fSeJaExisteTabela(sSP) = False Then GoTo LABEL_RETORNO
        ' When the column is missing, code 1 is pushed so that, after the ALTER runs, the
        ' execution block comes back to LABEL_ALTER_1. When the column already exists, the copying
        ' UPDATE is skipped as well.
        If fSeJaExisteColuna("PESSOA_FUNC", "pfuCodPessoaSupervAux") = False Then
            sProcessoAux = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuCodPessoaSupervAux " & fTpDado(4, 0, False, 2)
            sSQL = sSQL & sFP
            PilhaProcesso.Push(1)
            GoTo LABEL_ALTER_FIM
        Else
            GoTo LABEL_ALTER_FIM2
        End If
' Reached only by popping code 1 after the ALTER has run, so the new column exists before this
' UPDATE copies pfuCodPessoaSuperv into it; code 2 sends control to the success exit afterwards.
LABEL_ALTER_1:
        sSQL = "UPDATE PESSOA_FUNC set pfuCodPessoaSupervAux = pfuCodPessoaSuperv"
        PilhaProcesso.Push(2)
LABEL_ALTER_FIM:
        GoTo LABEL_ERRO_SQWL


' The success exit is reached either right after the column check or through code 2, and in both
' cases it sets the bar to 100.
LABEL_ALTER_FIM2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack791 = ""
LABEL_RETORNO:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcessoAux & vbCrLf & sSQL
        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack791 = sMsg
            Resume LABEL_RETORNO
        End If
        '***************** INICIO DO TRATAMENTO EM LOTE *************************************
LABEL_ERRO_SQWL:
        ' The shared execution block runs whatever statement is in sSQL, updates the progress and
        ' then pops the return code. Because Resume Next lands on the statement after a failing
        ' one, a failed Execute that the user chooses to continue still moves the progress forward
        ' and follows the same code.
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            ' The table name is the text between the end of the CREATE phrase and the first "(",
            ' trimmed. In this function only ALTER and UPDATE statements arrive here, so iPos
            ' stays 0 and sSetPermiteStrNula is not called.
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos > 0 Then
                iPos_Aux = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos_Aux - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iCont = iCont + 1
        ' The value passed grows by Progresso for each executed statement. After the ALTER iCont is
        ' 1 and 50 is shown, after the UPDATE iCont is 2 and 100 is shown.
        iPos = oProg.CR_SetProgresso(sProcessoAux, Progresso * iCont) : DoEvents6()
        ' An empty stack means the block was entered without a return code, and that is turned
        ' into a runtime error so that it goes through Trata_Erro.
        If PilhaProcesso.Count = 0 Then Err.Raise(3)
        ' The popped code picks the next step: 1 moves on to the UPDATE and 2 finishes.
        Select Case PilhaProcesso.Pop
            Case 1
                GoTo LABEL_ALTER_1
            Case 2
                GoTo LABEL_ALTER_FIM2
        End Select

    End Function

    ''' <summary>
    ''' Adds the CpfDep column to up to three tables, one after another, through the same
    ''' stack-driven execution block.
    ''' </summary>
    Function fSvcPack809() As String
        '--------------------------------------------------------------------------
        '    TREINAMENTO VIRTUAL
        '--------------------------------------------------------------------------
        On Error GoTo Trata_Erro
        '                         DECLARACAO DE VARIAVEIS
        '--------------------------------------------------------------------------
        Dim PilhaProcesso As New Stack(Of Integer)
        Dim sSQL As String
        Dim iPos As Short, iPos_Aux As Short
        Dim sProcessando As String
        Dim sProcessoAux As String
        Dim sInCreate As String
        Dim sCampo As String
        Dim sMsg As String
        Dim sTabAux As String
        Dim iCont As Short
        Dim pos_fecha As Short
        Dim Progresso As Double
        Dim sSP As String
        Dim sNomeTabela As String
        Dim oADOConnAux As New ADODB.ConnectionClass
        oADOConnAux = mHdlADO

        Dim sCreate As String
        Dim sInc As String
        Dim sFP As String
        Dim sAlt As String
        Dim sAP As String
        '--------------------------------------------------------------------------
        '                ATRIBUI VALORES INICIAIS A VARIAVEIS

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 809"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' The step size is a third because at most three ALTERs can run: with all three columns
        ' missing, the bar shows about 33.3, then 66.7, then 100.
        Progresso = 100 / 3
        iCont = 0
        Call oProg.CR_SetProgresso("Verificação", Progresso * 1)
        DoEvents6()
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sProcessoAux = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack809 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sSP = "SOLICITACAO_DEPEND"
        If fSeJaExisteTabela(sSP) = False Then GoTo LABEL_RETORNO

        ' SOLICITACAO_DEPEND is required, and its absence ends the step. If its column already
        ' exists, control falls into LABEL_ALTER_1 with nothing pushed, which matches the path
        ' taken after its ALTER.
        If fSeJaExisteColuna(sSP, "CpfDep") = False Then
            sProcessoAux = "Alterando " & sSP
            sSQL = "ALTER TABLE " & sSP & sInc & sAP
            sSQL = sSQL & "CpfDep " & fTpDado(10, 14, False, 4)
            sSQL = sSQL & sFP
            PilhaProcesso.Push(1)
            GoTo LABEL_ALTER_FIM
        End If
LABEL_ALTER_1:
        '/*  WEB_SOLICITACAO_DEPEND-campo novo */
        sSP = "WEB_SOLICITACAO_DEPEND"
        ' The other two tables are optional; a missing table or an existing column skips to the
        ' next label without pushing anything or running any SQL.
        If fSeJaExisteTabela(sSP) = True Then
            If fSeJaExisteColuna(sSP, "CpfDep") = False Then
                sProcessoAux = "Alterando " & sSP
                sSQL = "ALTER TABLE " & sSP & sInc & sAP
                sSQL = sSQL & "CpfDep " & fTpDado(10, 14, False, 4)
                sSQL = sSQL & sFP
                PilhaProcesso.Push(2)
                GoTo LABEL_ALTER_FIM
            End If
        End If
LABEL_ALTER_2:
        '/*  HIST_WEB_SOLIC_DEPEND-campo novo */
        sSP = "HIST_WEB_SOLIC_DEPEND"
        If fSeJaExisteTabela(sSP) = True Then
            If fSeJaExisteColuna(sSP, "CpfDep") = False Then
                sProcessoAux = "Alterando " & sSP
                sSQL = "ALTER TABLE " & sSP & sInc & sAP
                sSQL = sSQL & "CpfDep " & fTpDado(10, 14, False, 4)
                sSQL = sSQL & sFP
                PilhaProcesso.Push(3)
                GoTo LABEL_ALTER_FIM
            End If
        End If
        ' When no ALTER is needed for the last table, this jump goes straight to the success exit
        ' without entering the execution block.
        GoTo LABEL_ALTER_FIM2
LABEL_ALTER_FIM:
        GoTo LABEL_ERRO_SQWL

LABEL_ALTER_FIM2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack809 = ""
LABEL_RETORNO:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcessoAux & vbCrLf & sSQL
        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack809 = sMsg
            Resume LABEL_RETORNO
        End If
        '***************** INICIO DO TRATAMENTO EM LOTE *************************************
LABEL_ERRO_SQWL:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos > 0 Then
                iPos_Aux = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos_Aux - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iCont = iCont + 1
        iPos = oProg.CR_SetProgresso(sProcessoAux, Progresso * iCont) : DoEvents6()
        If PilhaProcesso.Count = 0 Then Err.Raise(3)
        ' Each code resumes at the label after the table just altered: 1 goes to the second table,
        ' 2 goes to the third, and 3 finishes.
        Select Case PilhaProcesso.Pop
            Case 1
                GoTo LABEL_ALTER_1
            Case 2
                GoTo LABEL_ALTER_2
            Case 3
                GoTo LABEL_ALTER_FIM2
        End Select
    End Function

End Module
