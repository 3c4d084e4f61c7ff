' Applies a series of schema and data updates to the application database, one numbered function
' per update, each returning an empty string on success or a message otherwise. Each function
' first sets up the oProg progress window and, on Oracle, asks for tablespaces. It then builds one
' SQL statement at a time, pushes a resume number onto its local stack and jumps to a shared
' execution label. That label runs the statement, advances the progress bar and pops the number to
' jump back, so the stack plays the part of GoSub and Return. A shared error handler lets the user
' continue past a failing statement or stop with the error text as the result.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' Database classes.
    Private Enum eBaseDado
        ''' <summary>
        ''' mClasseBD is compared with these values to choose the mdb path (the table-name step
        ''' after a CREATE) or the Oracle path (tablespace prompt and TABLESPACE clauses).
        ''' </summary>
        mdbADO = 0
        oraADO = 1
    End Enum

    ''' <summary>
    ''' Adds seven 250-character columns, savObservacao1 through savObservacao7, to SAU_AVALIACAO in
    ''' a single ALTER statement. Only savObservacao1 is checked, so a table that already has it is
    ''' left unchanged even if it lacks the other six.
    ''' </summary>
    Public Function fSvcPack783() As String
        ' Holds the label number to return to after the execution block at label 3, so each GoTo 3
        ' must be preceded by exactly one Push.
        Dim vPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim sSQL As String = ""
        Dim viPos As Int16, viPos2 As Int16
        Dim vsFuncao As String = ""
        Dim vsTable As String = ""
        Dim vsReturn As String = ""
        Dim viRecord As Int16
        Dim viAuxNum As Double
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsFP As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 783"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With a single statement, a share of 100 per step means the bar reads 100 at the start
        ' and again after the one ALTER runs.
        viAuxNum = 100
        viRecord = 0
        oProg.CR_SetProgresso("Verificação", viAuxNum * 1)
        DoEvents6()
        ' Oracle needs both tablespace names. When either global is empty, the tablespace form is
        ' shown, and if gfTSStatus is then False the update returns a message before any SQL runs.
        ' mdb databases skip this step.
        If mClasseBD = eBaseDado.oraADO And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsFuncao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack783 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        ' Must run before any SQL is built, because the ALTER statements below concatenate vsInc
        ' or vsAlt, vsAP and vsFP around the column definitions.
        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)

        If Not fSeJaExisteColuna("SAU_AVALIACAO", "savObservacao1") Then
            vsFuncao = "Alterando SAU_AVALIACAO"
            ' vsInc follows the table name here, while fSvcPack793 uses vsAlt in the same place.
            sSQL = "ALTER TABLE SAU_AVALIACAO" & vsInc & vsAP
            sSQL = sSQL & "savObservacao1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao4 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao5 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao6 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            sSQL = sSQL & "savObservacao7 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
            sSQL = sSQL & vsFP
            ' After execution, the pop sends control to label 1, which sets the success result.
            vPilhaRetorno.Push(1)
            GoTo 3
        End If
1:
        ' Reached both after the ALTER runs and when the column already exists.
        fSvcPack783 = ""
2:
        ' Label 2 is also where the error handler resumes on No, so the progress window is closed
        ' on that path as well.
        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        ' The message combines the error number and description, the step name in vsFuncao and the
        ' SQL text that was being run.
        vsReturn = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & vsFuncao & vbNewLine & sSQL
        ' Yes resumes at the line after the failing one, so a failed Execute still falls through
        ' to the progress update and the stack pop. No makes the message the result and jumps to
        ' label 2.
        If MsgBox6(vsReturn & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack783 = vsReturn
        Resume 2
3:
        'Grava banco
        AtualizaPostgres(sSQL)
        ' The same statement text goes to AtualizaPostgres and then to the ADO connection. If
        ' AtualizaPostgres raises an error and the user continues, control resumes at this
        ' Execute.
        CRRotinas.mHdlADO.Execute(sSQL)

        ' Only mdb databases take this step, and only CREATE TABLE statements match the search.
        ' ALTER, UPDATE and DELETE statements pass through untouched.
        If mClasseBD = eBaseDado.mdbADO Then
            viPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPos <> 0 Then
                viPos2 = InStr(sSQL, "(")
                ' The table name is the text from just after the CREATE ... TABLE keyword up to
                ' the first "(", trimmed of spaces. Mid's length is the distance between those two
                ' positions.
                vsTable = Trim(Mid(sSQL, viPos + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(vsTable)
            End If
        End If

        'progresso %
        viRecord = viRecord + 1
        ' The bar value is the number of executed statements times viAuxNum.
        viPos = oProg.CR_SetProgresso(vsFuncao, viRecord * viAuxNum)
        DoEvents6()
        ' An empty stack means this block was reached without a Push; raising error 3 sends that
        ' case to the handler.
        If vPilhaRetorno.Count = 0 Then
            Err().Raise(3)
        End If

        ' Pops the pushed number and jumps to the matching label.
        Select Case vPilhaRetorno.Pop()
            Case 1
                GoTo 1
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Adds eight 60-character columns, nrContr0 through nrContr7, to ESO_S2299_REMUN, one ALTER
    ''' each, only when insConsig7 already exists. In both cases it then runs fSvcPack792 and
    ''' returns that function's message, unless an error stops it first.
    ''' </summary>
    Public Function fSvcPack793() As String
        Dim vPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim sSQL As String = ""
        Dim viPos As Int16, viPos2 As Int16
        Dim vsFuncao As String = ""
        Dim vsTable As String = ""
        Dim vsReturn As String = ""
        Dim viRecord As Int16
        Dim viAuxNum As Double
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsFP As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 793"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Eight statements at 12.5 each: the bar shows 12.5 at the start, then 12.5, 25, 37.5 and
        ' so on up to 100 after the last ALTER.
        viAuxNum = 100 / 8
        viRecord = 0
        oProg.CR_SetProgresso("Verificação", viAuxNum * 1)
        DoEvents6()
        If mClasseBD = eBaseDado.oraADO And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsFuncao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack793 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)
        ' Unlike fSvcPack783, the check is positive: the columns are added only if insConsig7 is
        ' present. Otherwise control goes straight to label 8.
        If fSeJaExisteColuna("ESO_S2299_REMUN", "insConsig7") Then
            vsFuncao = "Alterando ESO_S2299_REMUN"
            sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
            sSQL = sSQL & "nrContr0 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
            sSQL = sSQL & vsFP
            ' Each statement pushes the number of the label that builds the next one, chaining
            ' nrContr0 to nrContr7 and then label 8.
            vPilhaRetorno.Push(1)
            GoTo 10
        Else
            GoTo 8
        End If
1:
        ' Labels 1 to 7 are reached only through the Select Case after the previous ALTER ran.
        ' vsFuncao keeps its "Alterando ESO_S2299_REMUN" value for the progress and error text.
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr1 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(2)
        GoTo 10
2:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr2 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(3)
        GoTo 10
3:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr3 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(4)
        GoTo 10
4:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr4 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(5)
        GoTo 10
5:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr5 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(6)
        GoTo 10
6:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr6 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        vPilhaRetorno.Push(7)
        GoTo 10
7:
        sSQL = "ALTER TABLE ESO_S2299_REMUN" & vsAlt & vsAP
        sSQL = sSQL & "nrContr7 " & fTpDado(eTipoDado.Caracter, 60, False, 2)
        sSQL = sSQL & vsFP
        ' The last pop goes to label 8, joining the path taken when insConsig7 is absent.
        vPilhaRetorno.Push(8)
        GoTo 10

8:
        ' A message returned by fSvcPack792 becomes this function's result.
        fSvcPack793 = fSvcPack792()
        ' Either way the result is fSvcPack792's message, which is empty on its success.
        If fSvcPack793 <> "" Then GoTo 9
        fSvcPack793 = ""
9:

        ' fSvcPack792 runs before this function closes its progress window.
        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        vsReturn = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & vsFuncao & vbNewLine & sSQL
        If MsgBox6(vsReturn & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack793 = vsReturn
        ' Resume 9 skips label 8, so after No fSvcPack792 never runs and this error's message is
        ' the result.
        Resume 9
10:

        'Grava banco
        AtualizaPostgres(sSQL)
        CRRotinas.mHdlADO.Execute(sSQL)
        If mClasseBD = eBaseDado.mdbADO Then
            viPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPos <> 0 Then
                viPos2 = InStr(sSQL, "(")
                vsTable = Trim(Mid(sSQL, viPos + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(vsTable)
            End If
        End If

        'progresso %
        viRecord = viRecord + 1
        viPos = oProg.CR_SetProgresso(vsFuncao, viRecord * viAuxNum)
        DoEvents6()

        If vPilhaRetorno.Count = 0 Then
            Err().Raise(3)
        End If

        ' Each case jumps to the label of the same number, so the pushed values alone fix the
        ' order in which the columns are added.
        Select Case vPilhaRetorno.Pop()
            Case 1
                GoTo 1
            Case 2
                GoTo 2
            Case 3
                GoTo 3
            Case 4
                GoTo 4
            Case 5
                GoTo 5
            Case 6
                GoTo 6
            Case 7
                GoTo 7
            Case 8
                GoTo 8
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' Sets pffESMatrESocial to 0 in PESSOA_FIS_FUNC for pffCodPessoa 3904, with no guard, so every
    ''' run repeats it.
    ''' </summary>
    Public Function fSvcPack794() As String
        Dim vPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim sSQL As String = ""
        Dim viPos As Int16, viPos2 As Int16
        Dim vsFuncao As String = ""
        Dim vsTable As String = ""
        Dim vsReturn As String = ""
        Dim viRecord As Int16
        Dim viAuxNum As Double
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsFP As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 794"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        viAuxNum = 100
        viRecord = 0
        oProg.CR_SetProgresso("Verificação", viAuxNum * 1)
        DoEvents6()
        If mClasseBD = eBaseDado.oraADO And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsFuncao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack794 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)
        ' An UPDATE that matches no rows still executes without error, so the success result is
        ' set either way.
        sSQL = "UPDATE PESSOA_FIS_FUNC set pffESMatrESocial = 0"
        sSQL = sSQL & " WHERE pffCodPessoa = 3904"
        vPilhaRetorno.Push(1)
        GoTo 3
1:
        fSvcPack794 = ""
2:
        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        vsReturn = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & vsFuncao & vbNewLine & sSQL
        If MsgBox6(vsReturn & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack794 = vsReturn
        Resume 2
3:
        'Grava banco
        AtualizaPostgres(sSQL)
        CRRotinas.mHdlADO.Execute(sSQL)
        If mClasseBD = eBaseDado.mdbADO Then
            viPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPos <> 0 Then
                viPos2 = InStr(sSQL, "(")
                vsTable = Trim(Mid(sSQL, viPos + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(vsTable)
            End If
        End If

        'progresso %
        viRecord = viRecord + 1
        viPos = oProg.CR_SetProgresso(vsFuncao, viRecord * viAuxNum)
        DoEvents6()

        If vPilhaRetorno.Count = 0 Then
            Err().Raise(3)
        End If

        Select Case vPilhaRetorno.Pop()
            Case 1
                GoTo 1
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Creates GHE_LOTACAO_CARGO when it doesn't exist, with five required character columns that
    ''' together form the primary key PK_GHELOTACCARG.
    ''' </summary>
    Public Function fSvcPack795() As String
        Dim vPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim sSQL As String = ""
        Dim viPos As Int16, viPos2 As Int16
        Dim vsFuncao As String = ""
        Dim vsTable As String = ""
        Dim vsReturn As String = ""
        Dim viRecord As Int16
        Dim viAuxNum As Double
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsFP As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 795"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        viAuxNum = 100
        viRecord = 0
        oProg.CR_SetProgresso("Verificação", viAuxNum * 1)
        DoEvents6()
        If mClasseBD = eBaseDado.oraADO And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsFuncao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack795 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)

        'GHE_LOTACAO_CARGO
        If Not fSeJaExisteTabela("GHE_LOTACAO_CARGO") Then
            vsFuncao = "Criando GHE_LOTACAO_CARGO"
            ' This "(" is the first one in the statement, which the mdb step at label 3 relies on
            ' to find where the table name ends.
            sSQL = "CREATE " & mTableComplemento & " TABLE GHE_LOTACAO_CARGO ("
            sSQL = sSQL & "CodEmpLotacao " & fTpDado(eTipoDado.Caracter, 3, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(eTipoDado.Caracter, 17, True, 0)
            sSQL = sSQL & "CodEmpCargo " & fTpDado(eTipoDado.Caracter, 3, True, 0)
            sSQL = sSQL & "CodCargo " & fTpDado(eTipoDado.Caracter, 8, True, 0)
            sSQL = sSQL & "CodGHE " & fTpDado(eTipoDado.Caracter, 20, True, 0)
            sSQL = sSQL & "Constraint PK_GHELOTACCARG "
            sSQL = sSQL & "Primary Key(CodEmpLotacao, CodLotacao, CodEmpCargo, CodCargo, CodGHE)"
            ' On Oracle, the key's index goes in gsTSINDEX and the table in gsTSDADOS, both
            ' collected at the start. Other databases just close the column list.
            If mClasseBD = eBaseDado.oraADO Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            vPilhaRetorno.Push(1)
            GoTo 3
        End If
1:
        fSvcPack795 = ""
2:
        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        vsReturn = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & vsFuncao & vbNewLine & sSQL
        If MsgBox6(vsReturn & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack795 = vsReturn
        Resume 2
3:
        'Grava banco
        AtualizaPostgres(sSQL)
        CRRotinas.mHdlADO.Execute(sSQL)
        ' The CREATE built above is the only statement in this file that matches here, so on mdb
        ' sSetPermiteStrNula receives GHE_LOTACAO_CARGO.
        If mClasseBD = eBaseDado.mdbADO Then
            viPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPos <> 0 Then
                viPos2 = InStr(sSQL, "(")
                vsTable = Trim(Mid(sSQL, viPos + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(vsTable)
            End If
        End If

        'progresso %
        viRecord = viRecord + 1
        viPos = oProg.CR_SetProgresso(vsFuncao, viRecord * viAuxNum)
        DoEvents6()

        If vPilhaRetorno.Count = 0 Then
            Err().Raise(3)
        End If

        Select Case vPilhaRetorno.Pop()
            Case 1
                GoTo 1
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' Deletes every row from GSE_CARGO, GSE_CARGO_VINC, GSE_LOTACAO and GSE_LOTACAO_VINC, in that
    ''' order, one statement per table, with no existence checks.
    ''' </summary>
    Public Function fSvcPack797() As String
        Dim vPilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim sSQL As String = ""
        Dim viPos As Int16, viPos2 As Int16
        Dim vsFuncao As String = ""
        Dim vsTable As String = ""
        Dim vsReturn As String = ""
        Dim viRecord As Int16
        Dim viAuxNum As Double
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsFP As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 797"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Four deletes at 25 each: the bar shows 25 at the start, then 25, 50, 75 and 100.
        viAuxNum = 100 / 4
        viRecord = 0
        oProg.CR_SetProgresso("Verificação", viAuxNum * 1)
        DoEvents6()
        If mClasseBD = eBaseDado.oraADO And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsFuncao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack797 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)

        vsFuncao = "Excluindo GSE_CARGO"
        sSQL = "Delete from GSE_CARGO"
        ' Here each pushed number is one less than the next label: pop 1 goes to 2, 2 to 3, 3 to
        ' 4, and 4 to 5, which sets the success result.
        vPilhaRetorno.Push(1)
        GoTo 7

2:      vsFuncao = "Excluindo GSE_CARGO_VINC"
        sSQL = "Delete from GSE_CARGO_VINC"
        vPilhaRetorno.Push(2)
        GoTo 7

3:      vsFuncao = "Excluindo GSE_LOTACAO"
        sSQL = "Delete from GSE_LOTACAO"
        vPilhaRetorno.Push(3)
        GoTo 7

4:      vsFuncao = "Excluindo GSE_LOTACAO_VINC"
        sSQL = "Delete from GSE_LOTACAO_VINC"
        vPilhaRetorno.Push(4)
        GoTo 7
5:

        fSvcPack797 = ""
6:

        oProg.CR_Termina()
        Exit Function
Trata_Erro:
        vsReturn = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & vsFuncao & vbNewLine & sSQL
        ' On Yes after a failed delete, the stack pop still runs, so the remaining tables are
        ' still emptied.
        If MsgBox6(vsReturn & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack797 = vsReturn
        ' Resume 6 skips label 5, leaving the error message as the result.
        Resume 6
7:
        'Grava banco
        AtualizaPostgres(sSQL)
        CRRotinas.mHdlADO.Execute(sSQL)
        If mClasseBD = eBaseDado.mdbADO Then
            viPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPos <> 0 Then
                viPos2 = InStr(sSQL, "(")
                vsTable = Trim(Mid(sSQL, viPos + Len("CREATE " & mTableComplemento & " TABLE"), viPos2 - viPos - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(vsTable)
            End If
        End If

        'progresso %
        viRecord = viRecord + 1
        viPos = oProg.CR_SetProgresso(vsFuncao, viRecord * viAuxNum)
        DoEvents6()

        If vPilhaRetorno.Count = 0 Then
            Err().Raise(3)
        End If

        Select Case vPilhaRetorno.Pop()
            Case 1
                GoTo 2
            Case 2
                GoTo 3
            Case 3
                GoTo 4
            Case 4
                GoTo 5
            Case Else

        End Select
    End Function

End Module
