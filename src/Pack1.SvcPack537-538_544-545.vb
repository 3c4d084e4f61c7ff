' Applies four schema updates to the shared database connection: 537 and 538 add missing columns,
' 545 creates a missing table, and 544 re-issues column statements on two tables. Each function
' follows one pattern. It sets up the CRRotinas progress window, asks for tablespaces when
' mClasseBD is 1 and none are known, and fills the SQL fragments through InicializaVariaveis. It
' then builds one statement per step and jumps to the shared Executa block. Before each jump the
' step pushes an integer onto a local Stack, and Executa pops it to pick the label to continue at,
' standing in for a subroutine return. Errors land in TrataErro, which lets the user continue or
' abort; the result is "" on success and message text otherwise.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Two steps, each skipped when its first column already exists: IdSelecao on BXD_BAIXADA_DET,
    ''' then the four Observacao columns on BXD_HIST_BAIXADA in a single statement.
    ''' </summary>
    Function fSvcPack537() As Object
        ' Holds the label number to resume at after Executa; each step pushes one value before
        ' jumping, and the pop empties the stack again.
        Dim oPilha As New Stack(Of Integer)
        ' Armed before the progress window is touched, so a failure anywhere below, including
        ' inside Executa, reaches the prompt in TrataErro.
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim sTableName As String = ""

        Dim dIncremento As Double, dProg As Short
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 537"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed step adds dIncremento to the bar: with two steps, 100 / 2 = 50, so the bar
        ' reads 50 after the first Executa and 100 after the second.
        dIncremento = 100 / 2
        dProg = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dIncremento * 1)
        VB6Methods.DoEvents6()

        ' Only when mClasseBD is 1 and either tablespace name is blank; once both names are set,
        ' the dialog is not shown again.
        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            ' Shown modally (style 1), so gfTSStatus is read only after the dialog closes; a False
            ' status ends the pack with a message before any SQL runs.
            SPTablespace.Show(1, Nothing)
            If (CRRotinas.gfTSStatus = False) Then
                CRRotinas.oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        ' Fills sAlt, sInc, sAP and sFP, the fragments the statements are joined from, so it must
        ' run before the first sSql is built.
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' The existence check lets a rerun after a partial update skip what was already added.
        If Not (CRRotinas.fSeJaExisteColuna("BXD_BAIXADA_DET", "IdSelecao")) Then
            sProcesso = "Alterando BXD_BAIXADA_DET"
            sSql = "ALTER TABLE BXD_BAIXADA_DET" & sInc & sAP
            sSql &= "IdSelecao " & CRRotinas.fTpDado(10, 20, False, 2)
            sSql &= sFP
            ' Executa pops 1 and jumps to Processa1, resuming as if returning from a call.
            oPilha.Push(1)
            GoTo Executa
        End If
' Reached either from Executa after the IdSelecao step or directly when that column already
' existed.
Processa1:
        If Not (CRRotinas.fSeJaExisteColuna("BXD_HIST_BAIXADA", "Observacao1")) Then
            sProcesso = "Alterando BXD_HIST_BAIXADA"
            sSql = "ALTER TABLE BXD_HIST_BAIXADA" & sInc & sAP
            ' The last of the four columns passes 4 as the fourth fTpDado argument, where the
            ' earlier three pass 3 and the lone column above passes 2.
            sSql &= "Observacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSql &= "Observacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSql &= "Observacao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSql &= "Observacao4 " & CRRotinas.fTpDado(10, 250, False, 4)
            sSql &= sFP
            oPilha.Push(2)
        Else
            ' Only Observacao1 is tested, so if it exists none of the four columns are added and
            ' the pack goes straight to the end.
            GoTo Processo10
        End If
        GoTo Executa

' Processa2 has no statements of its own and falls through to Processo10.
Processa2:
        ''Processo 10-FIM , incluido bxd_hist_baixada
Processo10:
        ' Sets the bar to 100 whatever number of steps actually ran.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string is the success result; TrataErro and the tablespace check return message
        ' text instead.
        fSvcPack537 = ""
Fim:
        CRRotinas.oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The message carries the error number and text, the current step name and the SQL being
        ' run, so the user can judge whether to go on.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement; if Execute failed, control goes
            ' on to the progress update and the pop, so the pack moves to its next step.
            Resume Next
        Else
            fSvcPack537 = sMsgErro
            ' Resume Fim closes the progress window and returns the message to the caller.
            Resume Fim
        End If
' Shared by every step: run the statement, advance progress, then return to the label popped from
' oPilha.
Executa:
        CRRotinas.AtualizaPostgres(sSql)
        CRRotinas.mHdlADO.Execute(sSql)

        ' For mClasseBD 0 only, a CREATE TABLE statement is followed by sSetPermiteStrNula on the
        ' new table; ALTER statements do not match and skip it.
        If CRRotinas.mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSql, "(")
                ' The name is the text between the end of the keyword and the first "(": with the
                ' keyword at position 1 and length L, Mid starts at 1 + L and takes iPos2 - 1 - L
                ' characters, so "CREATE … TABLE CST_RUBRICAS_SIECON (" yields "
                ' CST_RUBRICAS_SIECON ", which Trim cleans.
                sTableName = Trim(Mid(sSql, iPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTableName)
            End If
        End If
        ''
        dProg += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, dProg * dIncremento)
        VB6Methods.DoEvents6()
        ' Reaching here with nothing pushed means a step jumped without a return label, so error 3
        ' is raised and handled by TrataErro.
        If oPilha.Count = 0 Then Err.Raise(3)
        Select Case oPilha.Pop
            Case 1 : GoTo Processa1
            Case 2 : GoTo Processa2
        End Select
    End Function

    ''' <summary>
    ''' Adds ccoCodContabilManad to CONTA_CONTABIL when missing, in a single step.
    ''' </summary>
    Function fSvcPack538() As Object
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim sTableName As String = ""

        Dim dIncremento As Double, dProg As Short
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 538"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' One step, so the increment is the full 100, and the first progress call already shows
        ' 100 before the ALTER runs.
        dIncremento = 100
        dProg = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dIncremento * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If (CRRotinas.gfTSStatus = False) Then
                CRRotinas.oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
        If Not (CRRotinas.fSeJaExisteColuna("CONTA_CONTABIL", "ccoCodContabilManad")) Then
            sProcesso = "Alterando CONTA_CONTABIL"
            sSql = "ALTER TABLE CONTA_CONTABIL" & sInc & sAP
            sSql &= "ccoCodContabilManad " & CRRotinas.fTpDado(10, 17, False, 2)
            sSql &= sFP
            oPilha.Push(1)
            GoTo Executa
        End If
Processo10:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack538 = ""
Fim:
        CRRotinas.oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack538 = sMsgErro
            Resume Fim
        End If
Executa:
        CRRotinas.AtualizaPostgres(sSql)
        CRRotinas.mHdlADO.Execute(sSql)

        If CRRotinas.mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSql, "(")
                sTableName = Trim(Mid(sSql, iPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTableName)
            End If
        End If
        ''
        dProg += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, dProg * dIncremento)
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then Err.Raise(3)
        Select Case oPilha.Pop
            Case 1 : GoTo Processo10
        End Select
    End Function

    ''' <summary>
    ''' Creates CST_RUBRICAS_SIECON when the table does not exist; the check is on the table, so
    ''' columns missing from an existing table are not added.
    ''' </summary>
    Function fSvcPack545() As Object
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim sTableName As String = ""

        Dim dIncremento As Double, dProg As Short
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 545"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        dIncremento = 100
        dProg = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dIncremento * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If (CRRotinas.gfTSStatus = False) Then
                CRRotinas.oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
        If Not (CRRotinas.fSeJaExisteTabela("CST_RUBRICAS_SIECON")) Then
            sProcesso = "Criando CST_RUBRICAS_SIECON"
            ' mTableComplemento sits between CREATE and TABLE, and Executa searches for the same
            ' combined keyword to find the table name.
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE CST_RUBRICAS_SIECON ("
            sSql &= "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql &= "CodRubrica " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql &= "CodGrupo " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql &= "CodSubGrupo " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql &= "Prioritario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSql &= "Agrupado " & CRRotinas.fTpDado(3, 0, False, 0)
            sSql &= "CCusto " & CRRotinas.fTpDado(10, 17, False, 0)
            sSql &= "CNPJ " & CRRotinas.fTpDado(10, 17, False, 0)
            sSql &= "DiaVencto " & CRRotinas.fTpDado(10, 2, False, 0)
            sSql &= "Constraint PK_RUBSIE "
            ' The key is the four code columns, which pass True as the third fTpDado argument,
            ' while the other columns pass False.
            sSql &= "Primary Key(CodEmpresa, CodRubrica, CodGrupo, CodSubGrupo) "
            ' For mClasseBD 1 the index and the table go to the tablespaces gathered at the start,
            ' which is why that prompt must succeed first.
            If CRRotinas.mClasseBD = 1 Then
                sSql &= " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql &= ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql &= ")"
            End If

            oPilha.Push(1)
            GoTo Executa

        End If
Processo10:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack545 = ""
Fim:
        CRRotinas.oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack545 = sMsgErro
            Resume Fim
        End If
Executa:
        CRRotinas.AtualizaPostgres(sSql)
        CRRotinas.mHdlADO.Execute(sSql)

        ' This pack's CREATE statement matches the search, so for mClasseBD 0 sSetPermiteStrNula
        ' runs on CST_RUBRICAS_SIECON after creation.
        If CRRotinas.mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSql, "(")
                sTableName = Trim(Mid(sSql, iPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTableName)
            End If
        End If
        ''
        dProg += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, dProg * dIncremento)
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then Err.Raise(3)
        Select Case oPilha.Pop
            Case 1 : GoTo Processo10
        End Select
    End Function

    ''' <summary>
    ''' Re-issues statements for four columns of DEPENDENTE_SAL_FAMILIA, then for the matching four
    ''' of DEPENDENTE_SAL_FAMILIA_ADM, chaining up to eight steps through oPilha values 1 to 8.
    ''' </summary>
    Function fSvcPack544() As Object
        ''SUBINDO A TAMELAS PARA CORRIGIR, PROBLEMA COM DEPENDENTE_SAL_FAMILIA E DEPENDENTE_SAL_FAMILIA_ADM
        ''NO CAMPO <<CARTORIO>>
        Dim oPilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSql As String = ""
        Dim iPos1, iPos2 As Short
        Dim sProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim sTableName As String = ""

        Dim dIncremento As Double, dProg As Short
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 544"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Eight possible steps: 100 / 8 = 12.5, so the bar reaches 50 after the fourth step and
        ' 100 after the eighth.
        dIncremento = 100 / 8
        dProg = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", dIncremento * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If (CRRotinas.gfTSStatus = False) Then
                CRRotinas.oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'DEPENDENTE_SAL_FAMILIA - primeira parte
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        ' These statements join sAlt where the add-column packs use sInc. A failure here
        ' goes to the user prompt like any other step.
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & sAlt & sAP
        ' Steps 1 to 4 have no existence check, so they run on every call of this pack.
        sSql &= "dsfCartorio " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(1)
        GoTo Executa
Processa1:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & sAlt & sAP
        sSql &= "dsfNroRegistroDep " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(2)
        GoTo Executa
Processa2:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & sAlt & sAP
        sSql &= "dsfNroLivroRegistro " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(3)
        GoTo Executa

Processa3:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & sAlt & sAP
        sSql &= "dsfNroFolhaRegistro " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(4)
        GoTo Executa
Processa4:
        ' The ADM steps run only when dsaCartorio already exists; that one column is checked for
        ' all four statements.
        If CRRotinas.fSeJaExisteColuna("DEPENDENTE_SAL_FAMILIA_ADM", "dsaCartorio") Then
            sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
            sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & sAlt & sAP
            sSql &= "dsaCartorio " & CRRotinas.fTpDado(10, 70, False, 2)
            sSql &= sFP
            oPilha.Push(5)
            GoTo Executa
        Else
            ' Without that column the last four steps are skipped, and the bar jumps from 50 to
            ' 100 at Processo10.
            GoTo Processo10
        End If

Processa5:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & sAlt & sAP
        sSql &= "dsaNroRegistroDep " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(6)
        GoTo Executa

Processa6:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & sAlt & sAP
        sSql &= "dsaNroLivroRegistro " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(7)
        GoTo Executa

Processa7:
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSql = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & sAlt & sAP
        sSql &= "dsaNroFolhaRegistro " & CRRotinas.fTpDado(10, 70, False, 2)
        sSql &= sFP
        oPilha.Push(8)
        GoTo Executa

Processo10:
        ' Reached after step 8 or from Processa4 when the ADM column is missing.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack544 = ""
Fim:
        CRRotinas.oProg.CR_Termina()
        Exit Function
TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack544 = sMsgErro
            Resume Fim
        End If
Executa:
        CRRotinas.AtualizaPostgres(sSql)
        CRRotinas.mHdlADO.Execute(sSql)

        If CRRotinas.mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSql, "(")
                sTableName = Trim(Mid(sSql, iPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTableName)
            End If
        End If
        ''
        dProg += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, dProg * dIncremento)
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then Err.Raise(3)
        ' Each value maps to the label after the step that pushed it, so a new step needs its own
        ' push value, label and Case here.
        Select Case oPilha.Pop
            Case 1 : GoTo Processa1
            Case 2 : GoTo Processa2
            Case 3 : GoTo Processa3
            Case 4 : GoTo Processa4
            Case 5 : GoTo Processa5
            Case 6 : GoTo Processa6
            Case 7 : GoTo Processa7
            Case 8 : GoTo Processo10
        End Select
    End Function

End Module
