' Five schema-update routines, one per service pack from 622 to 626, each bring the database up to
' a given level by running DDL and DML through ADO and reporting progress on oProg. Each routine
' checks first and only changes a table, column or version row when the check says it is needed.
' Each one emulates VB6 GoSub/Return with a local integer stack: a step pushes a return code and
' jumps to the shared Tratar_Tabela block, which runs sSql, advances the progress bar, pops the
' code and jumps back to the matching label. Every exit path ends at Fechar_Progresso, so
' CR_Termina always closes the progress window. An empty return string means success; anything
' else is the error text shown to the user.
Imports VBLibrary

Partial Module Pack1
    ' fTpDado type codes: 3 small integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Const tpINT As Short = 3
    Private Const tpMOEDA As Short = 7
    Private Const tpDATA As Short = 8
    Private Const tpSTRING As Short = 10

    ''' <summary>
    ''' Adds six columns to PESSOA_FIS_FUNC in one ALTER, unless pffEStrabNaoResidente already
    ''' exists. That column is the only one checked, so a partial earlier run that created it makes
    ''' the routine skip the whole ALTER.
    ''' </summary>
    Public Function fSvcPack622() As String
        ' Each push must be followed by GoTo Tratar_Tabela, and each pushed code needs a matching
        ' Case in the dispatcher at the end of the routine, or control falls out of the Select and
        ' the function ends without closing the progress window.
        Dim pilhaGoSub As New Stack(Of Integer)
        ' The handler is set before any work, so errors from the ALTER, the tablespace prompt or
        ' the progress calls all reach TrataErro.
        On Error GoTo TrataErro

        Dim sSql           As String = ""
        Dim iPos1          As Short
        Dim lPos2          As Short
        Dim sNomeTabela    As String = ""
        Dim sNomeTab       As String = ""
        Dim sMsgErro       As String = ""
        Dim i              As Short
        Dim nQtdeReg       As Double
        Dim sInc  As String = ""
        Dim sAP    As String = ""
        Dim sAlt  As String = ""
        Dim sFP    As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 622"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress step per executed statement. With one statement it reports 100 after the first
        ' and only step.
        nQtdeReg = 100
        i = 0
        Call oProg.CR_SetProgresso("Verificação", nQtdeReg * 1)
        VB6Methods.DoEvents6()

        ' For database class 1 the CREATE statements need both tablespace names. If either is
        ' blank, a modal form asks for them, and the routine stops with a message unless
        ' gfTSStatus comes back True.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack622 = "Tablespaces não informadas!"
                GoTo Fechar_Progresso
            End If
        End If

        ' Fills the statement fragments sAlt, sInc, sAP and sFP that wrap column lists in the
        ' ALTER statements below. It must run before any ALTER is built.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '-- Alterando PESSOA_FIS_FUNC
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffEStrabNaoResidente") Then
            sNomeTab = "Alterando PESSOA_FIS_FUNC"
            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            ' In every ALTER built with sInc, each column before the last passes 3 as the final
            ' fTpDado argument and the last column passes 4. Keep that pairing when adding or
            ' removing a column.
            sSql = sSql & "pffEStrabNaoResidente " & fTpDado(tpINT, 0, False, 3)
            sSql = sSql & "pffESindNIF " & fTpDado(tpINT, 0, False, 3)
            sSql = sSql & "pffESnifBeneficiario " & fTpDado(tpSTRING, 20, False, 3)
            sSql = sSql & "pffESrelFontePagadora " & fTpDado(4, 0, False, 3)
            sSql = sSql & "pffESindSuspExigibilidade " & fTpDado(tpINT, 0, False, 3)
            sSql = sSql & "pffESdtLaudoMolestia " & fTpDado(tpDATA, 0, False, 4)
            sSql = sSql & sFP
            ' Return code 1 sends control back to Vinculo_Atualizacao once the ALTER has run.
            pilhaGoSub.Push(1)
            GoTo Tratar_Tabela
        End If

' Reached after the ALTER or straight from the check when the column already exists. This routine
' writes no SIS_CONTROLE_SERVICO row.
Vinculo_Atualizacao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)

Vinculo_Final:
        fSvcPack622 = ""

Fechar_Progresso:
        Call oProg.CR_Termina

        Exit Function

' Sits after Exit Function, so normal flow never falls into it. The message carries the error
' number, description, step name and the exact SQL so the user can judge whether to go on.
TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTab & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resumes at the statement after the one that failed. A failed Execute inside
            ' Tratar_Tabela therefore still advances progress and pops the return code, so the
            ' sequence continues with the next step.
            Resume Next
        End If
        ' On No, the error text becomes the return value and control jumps to the cleanup.
        fSvcPack622 = sMsgErro
        Resume Fechar_Progresso
' Shared statement runner, reached only by GoTo after a push. AtualizaPostgres receives each
' statement before ADO executes it.
Tratar_Tabela:
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        ' Only for database class 1 are tablespaces added, and only for class 0 are newly created
        ' tables passed to sSetPermiteStrNula. ALTER, DROP, DELETE and INSERT texts do not contain
        ' the CREATE marker, so InStr returns 0 for them.
        If mClasseBD = 0 Then
            '-- tratamento para permitir strings nulas
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                lPos2 = InStr(sSql, "(")
                ' The table name is the text between the end of the CREATE marker and the first
                ' "(". If the marker starts at position 1 and is L characters long, Mid starts at
                ' 1+L and takes lPos2-1-L characters, giving " CONTABIL_TRAB_DETALHE ", which Trim
                ' reduces to the name. The positions are held in Short, so the SQL text must stay
                ' under 32,768 characters.
                sNomeTabela = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        i = i + 1
        ' Progress is cumulative: step i reports i × nQtdeReg.
        iPos1 = oProg.CR_SetProgresso(sNomeTab, i * nQtdeReg)
        VB6Methods.DoEvents6()

        ' Raises error 3 when Tratar_Tabela is reached with nothing pushed, which sends control to
        ' TrataErro.
        If pilhaGoSub.Count = 0 Then Err.Raise(3)
        Select Case pilhaGoSub.Pop()
            Case 1 : GoTo Vinculo_Atualizacao
        End Select
End Function

''' <summary>
''' Rebuilds CONTABIL_TRAB_DETALHE from scratch and records service 623 in SIS_CONTROLE_SERVICO. It
''' runs fSvcPack608 first and aborts if that returns any non-blank text.
''' </summary>
Public Function fSvcPack623() As String
        Dim pilhaGoSub As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSql           As String = ""
        Dim iPos1          As Short
        Dim lPos2          As Short
        Dim sNomeTabela    As String = ""
        Dim sNomeTab       As String = ""
        Dim sMsgErro       As String = ""
        Dim i              As Short
        Dim nQtdeReg       As Double
        Dim sInc  As String = ""
        Dim sAP    As String = ""
        Dim sAlt  As String = ""
        Dim sFP    As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 623"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Four statements are expected (drop, create, delete the version row, insert the version
        ' row), so the steps report 25, 50, 75 and 100.
        nQtdeReg = 100 / 4
        i = 0
        Call oProg.CR_SetProgresso("Verificação", nQtdeReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack623 = "Tablespaces não informadas!"
                GoTo Fechar_Progresso
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Script do SP 608
        sMsgErro = fSvcPack608()
        ' Trim makes a result of only spaces count as success. Any other text is passed back
        ' unchanged as this routine's error.
        If Trim(sMsgErro) <> "" Then
            fSvcPack623 = sMsgErro
            GoTo Fechar_Progresso
        End If

        '-- Deletando CONTABIL_TRAB_DETALHE
        If fSeJaExisteTabela("CONTABIL_TRAB_DETALHE") Then
            sNomeTab = "Dropando CONTABIL_TRAB_DETALHE"
            sSql = "DROP TABLE CONTABIL_TRAB_DETALHE"
            ' Return code 1 goes back to Criar_Tabelas1, which checks for the table again after
            ' the drop.
            pilhaGoSub.Push(1)
            GoTo Tratar_Tabela
        End If
Criar_Tabelas1:

        '-- Criando CONTABIL_TRAB_DETALHE
        If Not fSeJaExisteTabela("CONTABIL_TRAB_DETALHE") Then
            sNomeTab = "Criando CONTABIL_TRAB_DETALHE"
            sSql = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_DETALHE "
            sSql = sSql & "("
            sSql = sSql & "CodEmpresa " & fTpDado(tpSTRING, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(tpINT, 0, True, 0)
            sSql = sSql & "CodCentroCusto " & fTpDado(tpSTRING, 17, True, 0)
            sSql = sSql & "CodLotacao " & fTpDado(tpSTRING, 17, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodGrupo " & fTpDado(tpINT, 0, True, 0)
            sSql = sSql & "CodSubGrupo " & fTpDado(tpINT, 0, True, 0)
            sSql = sSql & "CodContaEstrutMestra " & fTpDado(tpSTRING, 17, True, 0)
            sSql = sSql & "CodContabilExportado " & fTpDado(tpSTRING, 17, True, 0)
            sSql = sSql & "TipoFolha " & fTpDado(tpSTRING, 4, True, 0)
            sSql = sSql & "TipoFolhaSecund " & fTpDado(tpSTRING, 4, True, 0)
            sSql = sSql & "DataCompet " & fTpDado(4, 0, True, 0)
            sSql = sSql & "DtInicVigencia " & fTpDado(tpDATA, 0, True, 0)
            sSql = sSql & "DtFimVigencia " & fTpDado(tpDATA, 0, False, 0)
            sSql = sSql & "CaracFolha " & fTpDado(tpINT, 0, True, 0)
            sSql = sSql & "CodigoRubrica " & fTpDado(tpINT, 0, True, 0)
            sSql = sSql & "ValorReferencia " & fTpDado(tpMOEDA, 0, False, 0)
            sSql = sSql & "ValorMonetario " & fTpDado(tpMOEDA, 0, False, 0)
            sSql = sSql & "CONSTRAINT PK_CNT_CBL_DET "
            ' The primary key covers every column except DtFimVigencia, ValorReferencia and
            ' ValorMonetario. Those three are also the only columns passed False as the third
            ' argument of fTpDado.
            sSql = sSql & "PRIMARY KEY(CodEmpresa, NroFilial, CodCentroCusto, CodLotacao, CodPessoa, CodGrupo, CodSubGrupo, CodContaEstrutMestra, CodContabilExportado, TipoFolha, TipoFolhaSecund, DataCompet, DtInicVigencia, CaracFolha, CodigoRubrica)"
            ' The closing parenthesis is added after the tablespace clause for the index, and the
            ' data tablespace follows it, so the clause order matters for class 1.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 2 continues with the version bookkeeping only after the CREATE has run.
            pilhaGoSub.Push(2)
            GoTo Tratar_Tabela
        Else
            GoTo Vinculo_Atualizacao
        End If

' DATA DA VERSÃO

Atualizar_versao:

    ' Deleting before inserting keeps at most one row per version and service number, so a rerun
    ' does not add a duplicate.
    sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 623"
    pilhaGoSub.Push(3)
    GoTo Tratar_Tabela


Inclui_versao:

    sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
    sSql = sSql & " VALUES "
    sSql = sSql & "("
    sSql = sSql & "'7770'"
    sSql = sSql & "," & "623"
    ' Today's date is formatted as day/month/year and then passed, with mClasseBD, to
    ' oLib.CR_fFormatDataEdit to build the date value for the INSERT.
    sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
    sSql = sSql & ")"
    pilhaGoSub.Push(4)
    GoTo Tratar_Tabela

Vinculo_Atualizacao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)

Vinculo_Final:
        fSvcPack623 = ""

Fechar_Progresso:
        Call oProg.CR_Termina

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTab & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack623 = sMsgErro
        Resume Fechar_Progresso
Tratar_Tabela:
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            '-- tratamento para permitir strings nulas
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                lPos2 = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        i = i + 1
        iPos1 = oProg.CR_SetProgresso(sNomeTab, i * nQtdeReg)
        VB6Methods.DoEvents6()

        If pilhaGoSub.Count = 0 Then Err.Raise(3)
        ' Each code resumes the step after the one that pushed it: 1 re-checks after the drop, 2
        ' deletes the version row, 3 inserts it, and 4 finishes.
        Select Case pilhaGoSub.Pop()
            Case 1 : GoTo Criar_Tabelas1
            Case 2 : GoTo Atualizar_versao
            Case 3 : GoTo Inclui_versao
            Case 4 : GoTo Vinculo_Atualizacao
        End Select

End Function

''' <summary>
''' Adds the single column TempoIndeterminado to WEB_AVALDESEMP_PARAMETRO when it is missing and
''' records no version row.
''' </summary>
Public Function fSvcPack624() As String
        Dim pilhaGoSub As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSql           As String = ""
        Dim iPos1          As Short
        Dim lPos2          As Short
        Dim sNomeTabela    As String = ""
        Dim sNomeTab       As String = ""
        Dim sMsgErro       As String = ""
        Dim i              As Short
        Dim nQtdeReg       As Double
        Dim sInc  As String = ""
        Dim sAP    As String = ""
        Dim sAlt  As String = ""
        Dim sFP    As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 624"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nQtdeReg = 100
        i = 0
        Call oProg.CR_SetProgresso("Verificação", nQtdeReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack624 = "Tablespaces não informadas!"
                GoTo Fechar_Progresso
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '-- Alterando WEB_AVALDESEMP_PARAMETRO
        If Not fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "TempoIndeterminado") Then
            sNomeTab = "Alterando WEB_AVALDESEMP_PARAMETRO"
            sSql = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP
            ' As the only column in the ALTER it is also the last, so it takes the final-column
            ' value 4.
            sSql = sSql & "TempoIndeterminado " & fTpDado(tpINT, 0, False, 4)
            sSql = sSql & sFP
            ' After the ALTER, control returns to Vinculo_Atualizacao. When the column already
            ' exists, flow reaches that label directly.
            pilhaGoSub.Push(1)
            GoTo Tratar_Tabela
        End If

Vinculo_Atualizacao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)

Vinculo_Final:
        fSvcPack624 = ""

Fechar_Progresso:
        Call oProg.CR_Termina

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTab & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack624 = sMsgErro
        Resume Fechar_Progresso
Tratar_Tabela:
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            '-- tratamento para permitir strings nulas
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                lPos2 = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        i = i + 1
        iPos1 = oProg.CR_SetProgresso(sNomeTab, i * nQtdeReg)
        VB6Methods.DoEvents6()

        If pilhaGoSub.Count = 0 Then Err.Raise(3)
        Select Case pilhaGoSub.Pop()
            Case 1 : GoTo Vinculo_Atualizacao
        End Select
End Function

''' <summary>
''' Runs fSvcPack608, then adds rfxDataDesconto and rfxDataPagamento to RUBRICA_FIXA and records
''' service 625. The version row is written only when the ALTER ran.
''' </summary>
Public Function fSvcPack625() As String
        Dim pilhaGoSub As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSql           As String = ""
        Dim iPos1          As Short
        Dim lPos2          As Short
        Dim sNomeTabela    As String = ""
        Dim sNomeTab       As String = ""
        Dim sMsgErro       As String = ""
        Dim i              As Short
        Dim nQtdeReg       As Double
        Dim sInc  As String = ""
        Dim sAP    As String = ""
        Dim sAlt  As String = ""
        Dim sFP    As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 625"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Three statements (alter, delete the version row, insert it) give steps of about 33.33,
        ' so the third step reports 100.
        nQtdeReg = 100 / 3
        i = 0
        Call oProg.CR_SetProgresso("Verificação", nQtdeReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack625 = "Tablespaces não informadas!"
                GoTo Fechar_Progresso
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Script do SP 608
        sMsgErro = fSvcPack608()
        If Trim(sMsgErro) <> "" Then
            fSvcPack625 = sMsgErro
            GoTo Fechar_Progresso
        End If


        '-- Alterando RUBRICA_FIXA
        If Not fSeJaExisteColuna("RUBRICA_FIXA", "rfxDataDesconto") Then
            sNomeTab = "Alterando RUBRICA_FIXA"
            sSql = "ALTER TABLE RUBRICA_FIXA" & sInc & sAP
            sSql = sSql & "rfxDataDesconto " & fTpDado(tpDATA, 0, False, 3)
            sSql = sSql & "rfxDataPagamento " & fTpDado(tpDATA, 0, False, 4)
            sSql = sSql & sFP
            pilhaGoSub.Push(1)
            GoTo Tratar_Tabela
        Else
            GoTo Vinculo_Atualizacao
        End If

Atualizar_versao:

    ' Same delete-then-insert pairing as in 623, so the row for service 625 is never duplicated.
    sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 625"
    pilhaGoSub.Push(2)
    GoTo Tratar_Tabela


Inclui_versao:

    sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
    sSql = sSql & " VALUES "
    sSql = sSql & "("
    sSql = sSql & "'7770'"
    sSql = sSql & "," & "625"
    sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
    sSql = sSql & ")"
    ' Code 3 ends the sequence after the INSERT.
    pilhaGoSub.Push(3)
    GoTo Tratar_Tabela

Vinculo_Atualizacao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)

Vinculo_Final:
        fSvcPack625 = ""

Fechar_Progresso:
        Call oProg.CR_Termina

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTab & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack625 = sMsgErro
        Resume Fechar_Progresso
Tratar_Tabela:
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            '-- tratamento para permitir strings nulas
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                lPos2 = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        i = i + 1
        iPos1 = oProg.CR_SetProgresso(sNomeTab, i * nQtdeReg)
        VB6Methods.DoEvents6()

        If pilhaGoSub.Count = 0 Then Err.Raise(3)
        ' 1 follows the ALTER, 2 follows the delete, and 3 follows the insert.
        Select Case pilhaGoSub.Pop()
            Case 1 : GoTo Atualizar_versao
            Case 2 : GoTo Inclui_versao
            Case 3 : GoTo Vinculo_Atualizacao
        End Select

End Function

''' <summary>
''' Adds pclESDtAcordo to PARAMCALC, deciding by querying for rows where that column is not null
''' rather than by checking the schema. It is the only routine here that holds an ADO recordset,
''' which the cleanup block closes.
''' </summary>
Public Function fSvcPack626() As String
        Dim pilhaGoSub As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim rRs            As ADODB.Recordset
        Dim sSql           As String = ""
        Dim iPos1          As Short
        Dim lPos2          As Short
        Dim sNomeTabela    As String = ""
        Dim sNomeTab       As String = ""
        Dim sMsgErro       As String = ""
        Dim i              As Short
        Dim nQtdeReg       As Double
        Dim sInc  As String = ""
        Dim sAP    As String = ""
        Dim sAlt  As String = ""
        Dim sFP    As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 626"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' One statement at step 2 means the running bar shows 2 after the ALTER. The "Setando
        ' Versão" call then sets it to 100.
        nQtdeReg = 2
        i = 0
        Call oProg.CR_SetProgresso("Verificação", nQtdeReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack626 = "Tablespaces não informadas!"
                GoTo Fechar_Progresso
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '-- Alterando PARAMCALC
        sSql = "SELECT * FROM PARAMCALC"
        sSql = sSql & " WHERE pclESDtAcordo Is Not Null"
        ' The ALTER below runs only when the query returns no rows, that is, when no PARAMCALC row
        ' has a value in pclESDtAcordo.
        rRs = mHdlADO.Execute(sSql, , 0)
        If rRs.EOF Then
            sNomeTab = "Alterando PARAMCALC"
            ' This ALTER is built with sAlt, not sInc.
            sSql = "ALTER TABLE PARAMCALC" & sAlt & sAP
            ' This column takes 2 as the final argument, unlike the 3/4 pattern used in the sInc
            ' ALTERs.
            sSql = sSql & "pclESDtAcordo " & fTpDado(tpDATA, 0, False, 2)
            sSql = sSql & sFP
            pilhaGoSub.Push(1)
            GoTo Tratar_Tabela
        End If


Vinculo_Atualizacao:
        Call oProg.CR_SetProgresso("Setando Versão", 100)

Vinculo_Final:
        fSvcPack626 = ""

Fechar_Progresso:
        ' rRs is Nothing when the tablespace prompt aborts before the query, hence the check.
        ' Closing it here covers the success, abort and error exits, because all of them pass
        ' through Fechar_Progresso.
        If Not rRs Is Nothing AndAlso rRs.State <> ADODB.ObjectStateEnum.adStateClosed Then rRs.Close()
        Call oProg.CR_Termina

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTab & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack626 = sMsgErro
        Resume Fechar_Progresso
Tratar_Tabela:
        Call AtualizaPostgres(sSql)

        ' The statement handed to AtualizaPostgres is the same text that ADO then executes.
        mHdlADO.Execute(sSql)

        If mClasseBD = 0 Then
            '-- tratamento para permitir strings nulas
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                lPos2 = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        i = i + 1
        iPos1 = oProg.CR_SetProgresso(sNomeTab, i * nQtdeReg)
        VB6Methods.DoEvents6()

FimRotina:
        ' With only code 1 ever pushed, the dispatcher always returns to Vinculo_Atualizacao after
        ' the ALTER.
        If pilhaGoSub.Count = 0 Then Err.Raise(3)
        Select Case pilhaGoSub.Pop()
            Case 1 : GoTo Vinculo_Atualizacao
        End Select
End Function
End Module
