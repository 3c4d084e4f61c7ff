' Four public functions each apply one numbered schema update and then record it in
' SIS_CONTROLE_SERVICO. Each one adds a column unless fSeJaExisteColuna reports it is already
' there. It then deletes and re-inserts the control row for its service number. It returns "" on
' success, or a message when tablespaces are refused or the user stops after an error. All
' statements run through one shared execution block reached by GoTo. A Stack(Of Integer) holds the
' number of the label to jump to next, acting as a return address. The progress window from
' CRRotinas.oProg is configured first and closed by CR_Termina on every exit path shown.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Update 837 adds NroRazaoCtSal to BANCO_CONTA_DEBITO. It then rewrites the control row for
    ''' service 837 and returns "" when the INSERT has run.
    ''' </summary>
    Public Function fSvcPack837() As String
        Dim dPercentual As Double
        Dim Retorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim Resp As String
        Dim sSQL As String
        Dim sProcesso As String
        Dim iLinha As Short

        Dim sTabela As String
        Dim iPosTab As Short, iPosPar As Short
        Dim stLinha As String

        Dim sAlt As String, sLF As String
        Dim sInc As String
        Dim sDelimitadorOFF As String
        Dim sAP As String
        Dim sFP As String

        ' The window title carries the update number, so the user can see which update is running.
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #837"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iLinha = 0
        ' There are at most three statements (ALTER, DELETE, INSERT), so each executed statement
        ' advances the bar by one third.
        dPercentual = 100 / 3
        CRRotinas.oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        VB6Methods.DoEvents6()

        ' The tablespace prompt appears only for database class 1 when either tablespace name is
        ' empty. If gfTSStatus is still False after the form returns, the function quits before
        ' any SQL runs, but it still closes the progress window.
        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If CRRotinas.gfTSStatus = False Then
                fSvcPack837 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' sInc, sAP and sFP are passed here and then spliced around the column definition of the
        ' ALTER below, so this call has to come before the statement is built.
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Because of the existence check, a rerun skips the ALTER and falls straight through to
        ' DELETE_ANTES. Pushing 1 makes the shared block come back to DELETE_ANTES once the ALTER
        ' has executed.
        If CRRotinas.fSeJaExisteColuna("BANCO_CONTA_DEBITO", "NroRazaoCtSal") = False Then
            sProcesso = "Alterando BANCO_CONTA_DEBITO"
            sSQL = "ALTER TABLE BANCO_CONTA_DEBITO" & sInc & sAP
            sSQL = sSQL & "NroRazaoCtSal " & CRRotinas.fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP
            Retorno.Push(1)
            GoTo Finaliza_Atualizacao
        End If

' The DELETE runs on every call. It removes any earlier rows for this version and service, so
' after the INSERT exactly one matching row remains.
DELETE_ANTES:
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 837"
        Retorno.Push(2)
        GoTo Finaliza_Atualizacao

INSERT_DEPOIS:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",837"
        ' Today's date is formatted as dd/mm/yyyy and then passed, with mClasseBD, through
        ' CR_fFormatDataEdit to build the date value of the row.
        sSQL = sSQL & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        sSQL = sSQL & ")"
        ' No GoTo follows the push of 3, because control falls through into Finaliza_Atualizacao
        ' on its own.
        Retorno.Push(3)

Finaliza_Atualizacao:
        ' Finaliza_Atualizacao is the single entry point every statement uses to reach the
        ' execution block at ATUALIZA_DEPOIS.
        GoTo ATUALIZA_DEPOIS

FIM_PROGRAMA_OK:
        ' This is reached only after the INSERT has been executed and 3 has been popped. The bar
        ' is forced to 100 here because, when the ALTER was skipped, the statements only advanced
        ' it to about 67.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' . . . Resultado de 3's indica que não houve erros
        ' ..... Volta resultado como nulo, para todos...
        '
        fSvcPack837 = ""

FIM_PROGRAMA:
        ' Both the success path and the stop-after-error path end here, so the progress window is
        ' closed either way.
        CRRotinas.oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' The message combines the error number, its description, the current step name and the
        ' failing SQL text, so it identifies which statement broke.
        Resp = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Answering Yes resumes at the statement after the failing one. For example, if the ALTER
        ' fails on Execute, control continues with the CREATE check and the progress update, then
        ' pops 1 and still runs the DELETE and the INSERT. Answering No returns the message text
        ' and closes the window.
        If VB6Methods.MsgBox6(Resp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack837 = Resp
        Resume FIM_PROGRAMA

ATUALIZA_DEPOIS:
        ' The same statement text is handed to AtualizaPostgres and then executed on mHdlADO, in
        ' that order.
        CRRotinas.AtualizaPostgres(sSQL)

        CRRotinas.mHdlADO.Execute(sSQL)

        ' . . . Isto é para definir campos com NOT NULL . . .
        '       o conteúdo do teste é case sensitive, e o create deve
        '       conter apenas um espaço entre create + motor + table
        '
        If CRRotinas.mClasseBD = 0 Then
            ' InStr and Mid are 1-based, and InStr returns 0 when the text is absent. For example,
            ' with mTableComplemento "X" and sSQL "CREATE X TABLE FOO (a int)", the phrase starts
            ' at 1 with length 14 and "(" is at 20. Mid(sSQL, 15, 5) gives " FOO ", which Trim
            ' reduces to FOO, and that name is passed to sSetPermiteStrNula.
            iPosTab = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosTab <> 0 Then
                iPosPar = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosTab + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosPar - iPosTab - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTabela)
            End If
        End If

        iLinha = iLinha + 1
        ' iLinha times one third gives about 33, 67 and 100 after the ALTER, DELETE and INSERT.
        ' When the column already exists, only 33 and 67 are reached here.
        iPosTab = CRRotinas.oProg.CR_SetProgresso(sProcesso, iLinha * dPercentual)
        VB6Methods.DoEvents6()

        ' Every path pushes exactly once before entering the block. An empty stack means control
        ' arrived some other way, and raising the error routes it to Trata_Erro instead of letting
        ' Pop fail.
        If Retorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop removes the entry it reads, so the stack never holds more than one value. The popped
        ' number selects the next label: DELETE_ANTES, INSERT_DEPOIS or the final step.
        Select Case Retorno.Pop
            Case 1
                GoTo DELETE_ANTES
            Case 2
                GoTo INSERT_DEPOIS
            Case 3
                GoTo FIM_PROGRAMA_OK
        End Select
    End Function

    ''' <summary>
    ''' Update 838 adds four columns to ESO_S5001_BASETRAB in a single ALTER, then rewrites the
    ''' control row for service 838. It uses the same label-and-stack sequence as the other
    ''' functions.
    ''' </summary>
    Public Function fSvcPack838() As String
        Dim dPercentual As Double
        Dim Retorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim Resp As String
        Dim sSQL As String
        Dim sProcesso As String
        Dim iLinha As Short

        Dim sTabela As String
        Dim iPosTab As Short, iPosPar As Short
        Dim stLinha As String

        Dim sAlt As String, sLF As String
        Dim sInc As String
        Dim sDelimitadorOFF As String
        Dim sAP As String
        Dim sFP As String

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #838"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iLinha = 0
        dPercentual = 100 / 3
        CRRotinas.oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If CRRotinas.gfTSStatus = False Then
                fSvcPack838 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only infinssperRef is checked. If it exists, none of the four columns is added;
        ' otherwise all four are added by one statement, so a failure affects the whole statement.
        If CRRotinas.fSeJaExisteColuna("ESO_S5001_BASETRAB", "infinssperRef") = False Then
            sProcesso = "Alterando ESO_S5001_BASETRAB"
            sSQL = "ALTER TABLE ESO_S5001_BASETRAB" & sInc & sAP
            sSQL = sSQL & "infinssperRef " & CRRotinas.fTpDado(10, 7, False, 3)
            sSQL = sSQL & "infinssind13 " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "infinsstpValor " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "infinssvrPerRef " & CRRotinas.fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP
            Retorno.Push(1)
            GoTo Finaliza_Atualizacao
        End If

DELETE_ANTES:
        ' The WHERE clause matches version '7770' with service 838, the same pair the INSERT below
        ' writes.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 838"
        Retorno.Push(2)
        GoTo Finaliza_Atualizacao

INSERT_DEPOIS:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",838"
        sSQL = sSQL & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        sSQL = sSQL & ")"
        Retorno.Push(3)

Finaliza_Atualizacao:
        GoTo ATUALIZA_DEPOIS

FIM_PROGRAMA_OK:
        ' When all three statements ran, the bar already stands at 100 and this call repeats it.
        ' After a skipped ALTER, it moves the bar up from about 67.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' . . . Resultado de 3's indica que não houve erros
        ' ..... Volta resultado como nulo, para todos...
        '
        fSvcPack838 = ""

FIM_PROGRAMA:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Trata_Erro:
        Resp = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Resume Next after a failed DELETE continues into the progress update and then pops 2, so
        ' the INSERT still runs and can add a second row for the same service.
        If VB6Methods.MsgBox6(Resp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack838 = Resp
        Resume FIM_PROGRAMA

ATUALIZA_DEPOIS:
        CRRotinas.AtualizaPostgres(sSQL)

        CRRotinas.mHdlADO.Execute(sSQL)

        ' . . . Isto é para definir campos com NOT NULL . . .
        '       o conteúdo do teste é case sensitive, e o create deve
        '       conter apenas um espaço entre create + motor + table
        '
        If CRRotinas.mClasseBD = 0 Then
            iPosTab = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosTab <> 0 Then
                iPosPar = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosTab + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosPar - iPosTab - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTabela)
            End If
        End If

        iLinha = iLinha + 1
        ' The value returned by CR_SetProgresso is stored in iPosTab, which the next pass
        ' overwrites with InStr before reading it.
        iPosTab = CRRotinas.oProg.CR_SetProgresso(sProcesso, iLinha * dPercentual)
        VB6Methods.DoEvents6()

        If Retorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case Retorno.Pop
            Case 1
                GoTo DELETE_ANTES
            Case 2
                GoTo INSERT_DEPOIS
            Case 3
                GoTo FIM_PROGRAMA_OK
        End Select
    End Function

    ''' <summary>
    ''' Update 825 adds eprIndMatProc to ESO_PROCESSO_ESOCIAL when missing, then replaces the
    ''' control row for service 825 and returns "" on success.
    ''' </summary>
    Public Function fSvcPack825() As String
        Dim dPercentual As Double
        Dim Retorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim Resp As String
        Dim sSQL As String
        Dim sProcesso As String
        Dim iLinha As Short

        Dim sTabela As String
        Dim iPosTab As Short, iPosPar As Short
        Dim stLinha As String

        Dim sAlt As String, sLF As String
        Dim sInc As String
        Dim sDelimitadorOFF As String
        Dim sAP As String
        Dim sFP As String

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #825"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iLinha = 0
        dPercentual = 100 / 3
        CRRotinas.oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If CRRotinas.gfTSStatus = False Then
                fSvcPack825 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The ALTER here adds a single column, so this one check fully decides whether the ALTER
        ' runs.
        If CRRotinas.fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprIndMatProc") = False Then
            sProcesso = "Alterando ESO_PROCESSO_ESOCIAL"
            sSQL = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & sInc & sAP
            sSQL = sSQL & "eprIndMatProc " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            Retorno.Push(1)
            GoTo Finaliza_Atualizacao
        End If

DELETE_ANTES:
        ' Version '7770' is shared by all four functions; only the service number differs between
        ' them.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 825"
        Retorno.Push(2)
        GoTo Finaliza_Atualizacao

INSERT_DEPOIS:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",825"
        sSQL = sSQL & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        sSQL = sSQL & ")"
        Retorno.Push(3)

Finaliza_Atualizacao:
        GoTo ATUALIZA_DEPOIS

FIM_PROGRAMA_OK:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' . . . Resultado de 3's indica que não houve erros
        ' ..... Volta resultado como nulo, para todos...
        '
        fSvcPack825 = ""

FIM_PROGRAMA:
        CRRotinas.oProg.CR_Termina()
        Exit Function

' The handler covers everything after On Error, including the tablespace prompt, whose step name
' is already set when it runs.
Trata_Erro:
        Resp = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        If VB6Methods.MsgBox6(Resp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack825 = Resp
        Resume FIM_PROGRAMA

ATUALIZA_DEPOIS:
        CRRotinas.AtualizaPostgres(sSQL)

        CRRotinas.mHdlADO.Execute(sSQL)

        ' . . . Isto é para definir campos com NOT NULL . . .
        '       o conteúdo do teste é case sensitive, e o create deve
        '       conter apenas um espaço entre create + motor + table
        '
        If CRRotinas.mClasseBD = 0 Then
            iPosTab = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosTab <> 0 Then
                iPosPar = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosTab + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosPar - iPosTab - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTabela)
            End If
        End If

        iLinha = iLinha + 1
        iPosTab = CRRotinas.oProg.CR_SetProgresso(sProcesso, iLinha * dPercentual)
        VB6Methods.DoEvents6()

        ' Err.Raise passes control to Trata_Erro, where the user again chooses whether to go on or
        ' stop.
        If Retorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case Retorno.Pop
            Case 1
                GoTo DELETE_ANTES
            Case 2
                GoTo INSERT_DEPOIS
            Case 3
                GoTo FIM_PROGRAMA_OK
        End Select
    End Function

    ''' <summary>
    ''' Same sequence as fSvcPack837, for update 807. It adds empChave to EMPRESA. Unlike the
    ''' others, it does not post the final "Setando Versão" progress step.
    ''' </summary>
    Public Function fSvcPack807() As String
        ' The stack is created before On Error, so it exists on every path that reaches Pop.
        Dim Retorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro

        Dim Resp As String
        Dim dPercentual As Double
        Dim sSQL As String
        Dim sProcesso As String
        Dim iLinha As Short

        Dim sTabela As String
        Dim iPosTab As Short, iPosPar As Short
        Dim stLinha As String

        Dim sAlt As String, sLF As String
        Dim sInc As String
        Dim sDelimitadorOFF As String
        Dim sAP As String
        Dim sFP As String

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 807"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With dPercentual at 100 / 3, the progress calls receive one third for Verificação, then about
        ' 33, 67 and 100 after the three statements. They receive only 33 and 67 when empChave
        ' already exists.
        dPercentual = 100 / 3
        iLinha = 0
        CRRotinas.oProg.CR_SetProgresso("Verificação", dPercentual * 1)
        VB6Methods.DoEvents6()

        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If CRRotinas.gfTSStatus = False Then
                fSvcPack807 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' As in the other updates, the column check decides whether the sequence starts with the
        ' ALTER or goes straight to the DELETE.
        If CRRotinas.fSeJaExisteColuna("EMPRESA", "empChave") = False Then
            sProcesso = "Alterando EMPRESA"
            sSQL = "ALTER TABLE EMPRESA" & sInc & sAP
            sSQL = sSQL & "empChave " & CRRotinas.fTpDado(10, 250, False, 4)
            sSQL = sSQL & sFP
            Retorno.Push(1)
            GoTo Finaliza_Atualizacao
        End If

DELETE_ANTES:
        ' The DELETE for service 807 runs even when empChave was just added, so rerunning this
        ' update leaves one control row.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 807"
        Retorno.Push(2)
        GoTo Finaliza_Atualizacao

INSERT_DEPOIS:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",807"
        sSQL = sSQL & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        sSQL = sSQL & ")"
        Retorno.Push(3)

Finaliza_Atualizacao:
        GoTo ATUALIZA_DEPOIS

FIM_PROGRAMA_OK:
        ' . . . Resultado de 3's indica que não houve erros
        ' ..... Volta resultado como nulo, para todos...
        '
        fSvcPack807 = ""

FIM_PROGRAMA:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Trata_Erro:
        Resp = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        If VB6Methods.MsgBox6(Resp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack807 = Resp
        Resume FIM_PROGRAMA

ATUALIZA_DEPOIS:
        CRRotinas.AtualizaPostgres(sSQL)

        ' If Execute fails and the user continues, the CREATE check below still uses this same
        ' sSQL text.
        CRRotinas.mHdlADO.Execute(sSQL)

        ' . . . Isto é para definir campos com NOT NULL . . .
        '       o conteúdo do teste é case sensitive, e o create deve
        '       conter apenas um espaço entre create + motor + table
        '
        If CRRotinas.mClasseBD = 0 Then
            iPosTab = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosTab <> 0 Then
                iPosPar = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPosTab + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosPar - iPosTab - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sTabela)
            End If
        End If

        iLinha = iLinha + 1
        iPosTab = CRRotinas.oProg.CR_SetProgresso(sProcesso, iLinha * dPercentual)
        VB6Methods.DoEvents6()

        ' With no entry to pop, continuing past this error is not possible, because the only
        ' remaining steps are the Pop and the label jumps.
        If Retorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case Retorno.Pop
            Case 1
                GoTo DELETE_ANTES
            Case 2
                GoTo INSERT_DEPOIS
            Case 3
                GoTo FIM_PROGRAMA_OK
        End Select
    End Function
End Module
