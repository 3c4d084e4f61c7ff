' Holds database update routines, each run as one numbered update under a progress window; each
' returns an empty string on success or an error text otherwise. fSvcPack751, 752 and 753 check
' for a table or column and build a CREATE or ALTER statement from fTpDado column types and the
' InicializaVariaveis fragments. They push a step number on a stack, jump to a shared ExecutaSQL
' block, and that block runs the statement, advances the progress bar and pops the number to jump
' to the next step. fSvcPack748 and 761 rebuild one web portal menu entry through Executa. Every
' routine asks for tablespaces first when mClasseBD is 1, and shares the same TrataErro pattern of
' continuing or stopping.
Partial Module Pack2

    ''' <summary>
    ''' Runs up to four schema steps in a fixed order. A step whose check finds nothing to do falls
    ''' through to the next label, so a fully updated database runs no SQL and returns "".
    ''' </summary>
    Public Function fSvcPack751() As String
        ' Works as a return address for the GoTo-based ExecutaSQL block. Each step pushes its
        ' number just before jumping, and ExecutaSQL pops it, so the stack never holds more than
        ' one entry.
        Dim vAcao As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim vSql As String = ""
        Dim vPosIni As Int16, vPosFim As Int16
        Dim vTabela As String = ""
        Dim vProcesso As String = "", vMsgErro As String = ""
        Dim vIndice As Int16, vPerc As Double
        ' Filled by InicializaVariaveis and joined around column definitions to form ALTER TABLE
        ' statements: vInc when a column is added, vAlt when an existing one is changed, with vAP
        ' after the table name and vFP closing the statement.
        Dim vAlt = "", vFP = "", vInc = "", vAP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 751"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Four shares of 25: the initial "Verificação" mark plus up to three executed statements
        ' reach 100. A fourth statement would ask for 100 as well.
        vPerc = 100 / 4
        vIndice = 0

        '   Inicializacao da Barra de Progresso
        Call oProg.CR_SetProgresso("Verificação", vPerc * 1)
        Call VBLibrary.VB6Methods.DoEvents6()

        If mClasseBD = 1 Then
            ' The tablespace names are only needed when mClasseBD is 1, where CREATE statements
            ' append USING INDEX TABLESPACE and TABLESPACE clauses. Once set, the globals are
            ' reused, so later updates skip the dialog.
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                '       Pede para o usario escolher a Tablespace Default para tabelas e indices
                vProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1, Nothing)
                ' If the dialog ends without success, the progress window is closed and the
                ' routine returns before any statement is built or run.
                If gfTSStatus = False Then Call oProg.CR_Termina() : fSvcPack751 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        '*** Inicializa Variaveis
        Call InicializaVariaveis(vAlt, vInc, vAP, vFP)

        ' Step 1 creates the table only when it is missing. After it is created, the check at
        ' vAltTab finds bieNroPosicao already present, so step 2 runs only on databases where the
        ' table existed without that column.
        If fSeJaExisteTabela("BNF_IMP_ESTRUT") = False Then
            '       Criando tabela
            vProcesso = "Criando BNF_IMP_ESTRUT"
            vSql = "CREATE " & mTableComplemento & " TABLE BNF_IMP_ESTRUT ("
            ' No comma is added between column definitions or before the constraint clause, so
            ' each fTpDado result must carry whatever separates it from the text that follows.
            vSql = vSql & "bieNroCampo " & fTpDado(3, 0, True, 0)
            vSql = vSql & "bieNomeCampo " & fTpDado(10, 50, False, 0)
            vSql = vSql & "bieNroPosicao " & fTpDado(3, 0, False, 0)

            vSql = vSql & "Constraint PK_BNFIMPESTR "
            vSql = vSql & "Primary Key(bieNroCampo )"
            ' Only when mClasseBD is 1 does the primary key index go to gsTSINDEX and the table to
            ' gsTSDADOS. Otherwise, the column list is just closed.
            If mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            ' Step number 1 makes ExecutaSQL continue at vAltTab after the CREATE runs.
            vAcao.Push(1)
            GoTo ExecutaSQL
        End If
vAltTab:
        If fSeJaExisteColuna("BNF_IMP_ESTRUT", "bieNroPosicao") = False Then

            vProcesso = "Alterando BNF_IMP_ESTRUT"
            ' The statement is assembled as table name, vInc, vAP, one column definition and then
            ' vFP, so the column is added rather than changed.
            vSql = "ALTER TABLE BNF_IMP_ESTRUT" & vInc & vAP
            vSql = vSql & "bieNroPosicao " & fTpDado(3, 0, False, 4)
            vSql = vSql & vFP
            vAcao.Push(2)
            GoTo ExecutaSQL
        End If
vAltTab1:
        ' Unlike the neighbouring steps, this one runs only when the column already exists. It
        ' builds the statement from vAlt instead of vInc.
        If fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finCodigoIdentificacao") Then

            vProcesso = "Alterando FICHAFINANC_DETALHE_BENEF"
            vSql = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & vAlt & vAP
            vSql = vSql & "finCodigoIdentificacao " & fTpDado(10, 100, False, 2)
            vSql = vSql & vFP
            vAcao.Push(3)
            GoTo ExecutaSQL
        End If
vAltTab2:
        If fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF_CORE", "finCodigoIdentificacao") = False Then

            vProcesso = "Alterando FICHAFINANC_DETALHE_BENEF_CORE"
            ' Unlike the other ALTER statements, this one leaves a space between the table name
            ' and vInc.
            vSql = "ALTER TABLE FICHAFINANC_DETALHE_BENEF_CORE " & vInc & vAP
            vSql = vSql & "finCodigoIdentificacao " & fTpDado(10, 100, False, 4)
            vSql = vSql & vFP
            vAcao.Push(4)
            GoTo ExecutaSQL
        End If


' Reached either by falling through when no step ran or from ExecutaSQL after step 4. It only sets
' the bar to 100 and marks success with "".
GravaVersao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack751 = ""


' Every normal path ends here, and so does an error the user declines to continue, so the progress
' window is always closed before leaving.
Saida:
        '******  Finaliza a Barra de Progresso
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        ' The message combines the error number and description, the current step from vProcesso,
        ' and the SQL text that failed, so the user sees which statement broke.
        vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSql
        If VBLibrary.VB6Methods.MsgBox6(vMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Answering Yes resumes at the statement after the failing one. If that was
            ' mHdlADO.Execute inside ExecutaSQL, the progress update and the stack pop still run,
            ' so the routine moves on to the next step.
            Resume Next
        End If
        fSvcPack751 = vMsgErro
        ' Answering No returns the error text as the routine's result and closes the progress
        ' window through Saida.
        Resume Saida


ExecutaSQL:
        ' The statement goes to AtualizaPostgres and is then executed on the mHdlADO connection,
        ' both inside the error handler's range.
        AtualizaPostgres(vSql)
        mHdlADO.Execute(vSql)

        If mClasseBD = 0 Then
            '       Verifica se o SQL contem a criacao de tabela e salva o nome dela
            vPosIni = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPosIni Then
                vPosFim = InStr(vSql, "(")
                ' Extracts the table name between the CREATE prefix and the first "(". For
                ' example, if the prefix starts at 1 and is 20 characters long, and "(" sits at
                ' 37, Mid starts at 21 and takes 37 - 1 - 20 = 16 characters, and Trim strips the
                ' surrounding spaces. ALTER statements make InStr return 0 and skip this.
                vTabela = Trim(Mid(vSql, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), vPosFim - vPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(vTabela)
            End If
        End If
        vIndice = vIndice + 1
        ' Progress grows by vPerc (100 / 4) per executed statement. For example, after the third
        ' statement it is set to 75, following the initial 25 for "Verificação".
        vPosIni = oProg.CR_SetProgresso(vProcesso, vIndice * vPerc)
        Call VBLibrary.VB6Methods.DoEvents6()

        ' An empty stack means ExecutaSQL was reached without a pushed step; the raised error goes
        ' to TrataErro rather than returning to an arbitrary label.
        If vAcao.Count = 0 Then Err.Raise(3)
        ' Each step number maps to the label after that step, so adding a step needs a new push
        ' value, a new Case and a new label in matching order.
        Select Case vAcao.Pop()
            Case 1
                GoTo vAltTab
            Case 2
                GoTo vAltTab1
            Case 3
                GoTo vAltTab2
            Case 4
                GoTo GravaVersao
        End Select

    End Function

    ''' <summary>
    ''' Re-creates menu 10002 ('Editar Minhas Metas') in WEB_MENU_PORTAL, then deletes its rows in
    ''' WEB_MENU_PORTAL_CONFIG and adds one row per company from EMPRESA with wmcExibe 1. Deleting
    ''' before inserting lets the update run again without duplicate rows.
    ''' </summary>
    Public Function fSvcPack748() As String
        Dim vAcao As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim vSql As String = ""
        Dim vProcesso As String = "", vTabAux As String = ""
        Dim vMsgTrataErro As String = ""
        Dim vIndice As Int16, vPerc As Double
        Dim vTabelaName = ""
        Dim vRs As ADODB.Recordset, v As Int16

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 748"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With vPerc at 100, the bar starts full. Executa receives vPerc and vIndice along with
        ' each statement.
        vPerc = 100
        vIndice = 0

        '   Inicializacao da Barra de Progresso
        Call oProg.CR_SetProgresso("Verificação", vPerc * 1)
        Call VBLibrary.VB6Methods.DoEvents6()

        If mClasseBD = 1 Then
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                '       Pede para o usario escolher a Tablespace Default para tabelas e indices
                vProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1, Nothing)
                If gfTSStatus = False Then Call oProg.CR_Termina() : fSvcPack748 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        If mClasseBD = 1 Then
        End If

        '*** Inicializar Tabelas Web
        vTabelaName = "WEB_MENU_PORTAL"
        ' A missing table stops the update with a message instead of raising an error, and Saida
        ' still closes the recordset and the progress window.
        If Not fSeJaExisteTabela(vTabelaName) Then
            fSvcPack748 = "Tabela " & vTabelaName & " não existe! " : GoTo Saida
        End If

        vSql = "delete from " & vTabelaName & " where wmpcodmenu = 10002;"
        Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

        vSql = "insert into " & vTabelaName & "(wmpcodmenu, wmpNome) values(10002,'Editar Minhas Metas') ;"
        Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

        '*** Empresas 
        vTabelaName = "WEB_MENU_PORTAL_CONFIG"
        If Not fSeJaExisteTabela(vTabelaName) Then
            fSvcPack748 = "Tabela " & vTabelaName & " não existe! " : GoTo Saida
        End If
        ' Starts as an empty array. If EMPRESA has no rows, the loop below inserts nothing, but
        ' the delete before it still runs.
        Dim vEmpresas As String() = {}
        Dim vEmpresa
        vEmpresa = Nothing


        If fSeJaExisteTabela(vTabelaName) Then
            vSql = "SELECT empCodEmpresa FROM EMPRESA"
            v = 0
            vRs = mHdlADO.Execute(vSql, , 0)
            While Not vRs.EOF
                ' Grows the array by one element per row, keeping earlier codes. This lets the
                ' full company list be read before any config row is deleted.
                ReDim Preserve vEmpresas(v)
                vEmpresas(v) = vRs.Fields("empCodEmpresa").Value
                v = v + 1
                vRs.MoveNext()
            End While
            '*** Monta SQL
            vSql = ""
            vSql = "delete from " & vTabelaName & " where wmcCodMenu = 10002;"
            Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

            For Each vEmpresa In vEmpresas
                ' Doubling single quotes keeps a company code containing an apostrophe inside the
                ' SQL string literal.
                vSql = "INSERT INTO " & vTabelaName & "(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(vEmpresa, "'", "''") & "', 10002, 1)"
                Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)
            Next
        End If


        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack748 = ""


Saida:
        ' Also reached from the early missing-table exits, before vRs was ever assigned.
        sFechaRecordset769(vRs)
        '******  Finaliza a Barra de Progresso
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        vMsgTrataErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSql
        If VBLibrary.VB6Methods.MsgBox6(vMsgTrataErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack748 = vMsgTrataErro
        Resume Saida
        Resume

    End Function

    ''' <summary>
    ''' Same flow as fSvcPack748, but for menu 10003 ('Controle de Metas da Equipe'), and it writes
    ''' wmcExibe 2 for every company instead of 1.
    ''' </summary>
    Public Function fSvcPack761() As String
        Dim vAcao As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim vSql As String = ""
        Dim vProcesso As String = "", vTabAux As String = ""
        Dim vMsgTrataErro As String = ""
        Dim vIndice As Int16, vPerc As Double
        Dim vTabelaName = ""
        Dim vRs As ADODB.Recordset, v As Int16

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 761"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' The bar starts at 100, as in fSvcPack748.
        vPerc = 100
        vIndice = 0

        '   Inicializacao da Barra de Progresso
        Call oProg.CR_SetProgresso("Verificação", vPerc * 1)
        Call VBLibrary.VB6Methods.DoEvents6()

        If mClasseBD = 1 Then
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                '       Pede para o usario escolher a Tablespace Default para tabelas e indices
                vProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1, Nothing)
                If gfTSStatus = False Then Call oProg.CR_Termina() : fSvcPack761 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        If mClasseBD = 1 Then
        End If

        '*** Inicializar Tabelas Web
        vTabelaName = "WEB_MENU_PORTAL"
        If Not fSeJaExisteTabela(vTabelaName) Then
            fSvcPack761 = "Tabela " & vTabelaName & " não existe! " : GoTo Saida
        End If

        vSql = "delete from " & vTabelaName & " where wmpcodmenu = 10003;"
        Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

        vSql = "insert into " & vTabelaName & "(wmpcodmenu, wmpNome) values(10003,'Controle de Metas da Equipe') ;"
        Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

        '*** Empresas 
        vTabelaName = "WEB_MENU_PORTAL_CONFIG"
        If Not fSeJaExisteTabela(vTabelaName) Then
            fSvcPack761 = "Tabela " & vTabelaName & " não existe! " : GoTo Saida
        End If
        Dim vEmpresas As String() = {}
        Dim vEmpresa
        vEmpresa = Nothing

        If fSeJaExisteTabela(vTabelaName) Then
            vSql = "SELECT empCodEmpresa FROM EMPRESA"
            v = 0
            vRs = mHdlADO.Execute(vSql, , 0)
            While Not vRs.EOF
                ReDim Preserve vEmpresas(v)
                vEmpresas(v) = vRs.Fields("empCodEmpresa").Value
                v = v + 1
                vRs.MoveNext()
            End While
            '*** Monta SQL
            vSql = ""
            vSql = "delete from " & vTabelaName & " where wmcCodMenu = 10003;"
            Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)

            For Each vEmpresa In vEmpresas
                ' The company code is quoted as text, and menu code 10003 and wmcExibe 2 are fixed
                ' literals.
                vSql = "INSERT INTO " & vTabelaName & "(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(vEmpresa, "'", "''") & "', 10003, 2)"
                Executa(vSql, vTabAux, vIndice, vProcesso, vPerc, 300)
            Next
        End If


        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack761 = ""


Saida:
        sFechaRecordset769(vRs)
        '******  Finaliza a Barra de Progresso
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        vMsgTrataErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSql
        If VBLibrary.VB6Methods.MsgBox6(vMsgTrataErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack761 = vMsgTrataErro
        Resume Saida
        Resume

    End Function


    ''' <summary>
    ''' Runs four schema steps on SAU_EXAME_AUDIOMETRICO, MEATOTOS and INTEXAUD through the same
    ''' stack-and-ExecutaSQL pattern as fSvcPack751. Steps whose check fails fall through to the
    ''' next label.
    ''' </summary>
    Public Function fSvcPack752() As String
        Dim vAcao As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim vSql As String = ""
        Dim vPosIni As Int16, vPosFim As Int16
        Dim vTabela As String = ""
        Dim vProcesso As String = "", vMsgErro As String = ""
        Dim vIndice As Int16, vPerc As Double
        Dim vAlt = "", vFP = "", vInc = "", vAP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 752"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Four 25-point shares, as in fSvcPack751. If all four statements run, the bar is asked
        ' for 100 after both the third and the fourth.
        vPerc = 100 / 4
        vIndice = 0

        '   Inicializacao da Barra de Progresso
        Call oProg.CR_SetProgresso("Verificação", vPerc * 1)
        Call VBLibrary.VB6Methods.DoEvents6()

        If mClasseBD = 1 Then
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                '       Pede para o usario escolher a Tablespace Default para tabelas e indices
                vProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1, Nothing)
                If gfTSStatus = False Then Call oProg.CR_Termina() : fSvcPack752 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        '*** Inicializa Variaveis
        Call InicializaVariaveis(vAlt, vInc, vAP, vFP)


        ' Runs only when the column already exists, and uses the vAlt prefix. The next
        ' step uses vInc for columns that are missing.
        If fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaMeatoscopia") Then
            vProcesso = "Alterando SAU_EXAME_AUDIOMETRICO"
            vSql = "ALTER TABLE SAU_EXAME_AUDIOMETRICO" & vAlt & vAP
            vSql = vSql & "seaMeatoscopia " & fTpDado(10, 250, False, 2)
            vSql = vSql & vFP

            vAcao.Push(1)
            GoTo ExecutaSQL
        End If
vAltTab:
        ' One ALTER adds four columns at once, all gated on seaMeatoscopia1 alone. If only some of
        ' the four exist, the whole statement is built anyway.
        If Not fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaMeatoscopia1") Then
            vProcesso = "Alterando SAU_EXAME_AUDIOMETRICO"
            vSql = "ALTER TABLE SAU_EXAME_AUDIOMETRICO" & vInc & vAP
            vSql = vSql & "seaMeatoscopia1 " & fTpDado(10, 250, False, 3)
            ' Every column but the last passes 3 as fTpDado's fourth argument, and the last passes
            ' 4 before vFP closes the statement. A new column added here must keep the last one at
            ' 4.
            vSql = vSql & "seaDadosAdicionais1 " & fTpDado(10, 250, False, 3)
            vSql = vSql & "seaDadosAdicionais2 " & fTpDado(10, 250, False, 3)
            vSql = vSql & "seaDadosAdicionais3 " & fTpDado(10, 250, False, 4)
            vSql = vSql & vFP

            vAcao.Push(2)
            GoTo ExecutaSQL
        End If

vAltTab1:
        ' MEATOTOS is created when its key column is not found, rather than by checking whether
        ' the table exists as the other CREATE steps do.
        If Not fSeJaExisteColuna("MEATOTOS", "cadCodDetAssunto") Then
            vProcesso = "Criando MEATOTOS"
            vSql = "CREATE " & mTableComplemento & " TABLE MEATOTOS ("
            vSql = vSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            vSql = vSql & "cadDenominacao " & fTpDado(10, 250, False, 0)
            vSql = vSql & "cadReserva " & fTpDado(10, 20, False, 0)

            ' Unlike fSvcPack753, the constraint keyword has no leading space, so the preceding
            ' fTpDado text must end with one.
            vSql = vSql & "Constraint PK_MEATOTO "
            vSql = vSql & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            vAcao.Push(3)
            GoTo ExecutaSQL
        End If
vAltTab2:
        ' Runs only when the column already exists, and uses the same vAlt prefix as the
        ' first step of this function.
        If fSeJaExisteColuna("INTEXAUD", "cadDenominacao") Then
            vProcesso = "Alterando INTEXAUD"
            vSql = "ALTER TABLE INTEXAUD" & vAlt & vAP
            vSql = vSql & "cadDenominacao " & fTpDado(10, 250, False, 2)
            vSql = vSql & vFP
            vAcao.Push(4)
            GoTo ExecutaSQL
        End If

' Reached after step 4 or by falling through when the INTEXAUD column is absent.
GravaVersao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack752 = ""


Saida:
        '******  Finaliza a Barra de Progresso
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSql
        If VBLibrary.VB6Methods.MsgBox6(vMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack752 = vMsgErro
        Resume Saida

' Same execution block as in fSvcPack751: runs the statement, records created table names when
' mClasseBD is 0, advances progress, then pops the step number.
ExecutaSQL:
        AtualizaPostgres(vSql)
        mHdlADO.Execute(vSql)
        If mClasseBD = 0 Then
            '       Verifica se o SQL contem a criacao de tabela e salva o nome dela
            vPosIni = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPosIni Then
                vPosFim = InStr(vSql, "(")
                vTabela = Trim(Mid(vSql, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), vPosFim - vPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(vTabela)
            End If
        End If
        vIndice = vIndice + 1
        vPosIni = oProg.CR_SetProgresso(vProcesso, vIndice * vPerc)
        Call VBLibrary.VB6Methods.DoEvents6()

        ' Four cases match the four pushes above. A push with no matching Case would leave Select
        ' with no jump and drop out of the function.
        If vAcao.Count = 0 Then Err.Raise(3)
        Select Case vAcao.Pop()
            Case 1
                GoTo vAltTab
            Case 2
                GoTo vAltTab1
            Case 3
                GoTo vAltTab2
            Case 4
                GoTo GravaVersao
        End Select


    End Function

    ''' <summary>
    ''' Creates MAPA_CUSTOALT with a three-column primary key when the table is missing. It is the
    ''' only step, so the success path is the same whether or not the table was created.
    ''' </summary>
    Public Function fSvcPack753() As String
        Dim vAcao As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim vSql As String = ""
        Dim vPosIni As Int16, vPosFim As Int16
        Dim vTabela As String = ""
        Dim vProcesso As String = "", vMsgErro As String = ""
        Dim vIndice As Int16, vPerc As Double
        Dim vAlt = "", vFP = "", vInc = "", vAP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 753"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' A single share of 100: the initial mark and the one possible statement both set the bar
        ' to 100.
        vPerc = 100
        vIndice = 0

        '   Inicializacao da Barra de Progresso
        Call oProg.CR_SetProgresso("Verificação", vPerc * 1)
        Call VBLibrary.VB6Methods.DoEvents6()

        If mClasseBD = 1 Then
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                '       Pede para o usario escolher a Tablespace Default para tabelas e indices
                vProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1, Nothing)
                If gfTSStatus = False Then Call oProg.CR_Termina() : fSvcPack753 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        '*** Inicializa Variaveis
        Call InicializaVariaveis(vAlt, vInc, vAP, vFP)
        If fSeJaExisteTabela("MAPA_CUSTOALT") = False Then
            vProcesso = "Criando MAPA_CUSTOALT"
            vSql = "CREATE " & mTableComplemento & " TABLE MAPA_CUSTOALT ("
            vSql = vSql & "mapCodEmpresa " & fTpDado(10, 3, True, 0)
            vSql = vSql & "mapCodlotacao " & fTpDado(10, 17, True, 0)
            vSql = vSql & "mapCodCentroCusto " & fTpDado(10, 17, True, 0)
            vSql = vSql & "mapParticipacao " & fTpDado(4, 0, False, 0)
            vSql = vSql & "mapReserva " & fTpDado(10, 20, False, 0)
            ' The leading space keeps the constraint clause separate from the last column's
            ' fTpDado text.
            vSql = vSql & " CONSTRAINT PK_MCALT"
            vSql = vSql & " PRIMARY KEY (mapCodEmpresa, mapCodlotacao, mapCodCentroCusto)"
            If mClasseBD = 1 Then
                vSql = vSql & " USING INDEX TABLESPACE " & gsTSINDEX
                vSql = vSql & ") TABLESPACE " & gsTSDADOS
            Else
                vSql = vSql & ")"
            End If
            vAcao.Push(1)
            GoTo ExecutaSQL
        End If

' Both paths meet here: the fall-through when the table already exists, and the return from
' ExecutaSQL after step 1.
vAltTab:

        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack753 = ""


Saida:
        '******  Finaliza a Barra de Progresso
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & vProcesso & vbCrLf & vSql
        If VBLibrary.VB6Methods.MsgBox6(vMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack753 = vMsgErro
        Resume Saida

ExecutaSQL:
        AtualizaPostgres(vSql)
        mHdlADO.Execute(vSql)
        If mClasseBD = 0 Then
            '       Verifica se o SQL contem a criacao de tabela e salva o nome dela
            vPosIni = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPosIni Then
                vPosFim = InStr(vSql, "(")
                vTabela = Trim(Mid(vSql, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), vPosFim - vPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(vTabela)
            End If
        End If
        vIndice = vIndice + 1
        vPosIni = oProg.CR_SetProgresso(vProcesso, vIndice * vPerc)
        Call VBLibrary.VB6Methods.DoEvents6()

        If vAcao.Count = 0 Then Err.Raise(3)
        ' Only step 1 is handled, so any new step added to this routine needs its own Case here
        ' and a label to return to.
        Select Case vAcao.Pop()
            Case 1
                GoTo vAltTab
        End Select


    End Function

End Module
