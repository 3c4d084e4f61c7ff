' Applies service-pack updates 32 to 35 to the database, with each function following the same
' sequence. It sets up the shared oProg progress window and, when mClasseBD is 1 and gsTSDADOS or
' gsTSINDEX is empty, asks for tablespaces through the modal SPTablespace form. It then calls
' InicializaVariaveis and runs one or more other fSvcPack functions, and any non-empty text they
' return stops the update. Otherwise it deletes and reinserts its own tag in DB_VERSAO through a
' local InicializaVersao block, reached by GoTo with a Stack of return codes standing in for
' GoSub. Each function returns "" on success or a message text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Runs pack 799 and, when it returns "", records tag 7770SP32 in DB_VERSAO. It returns "" on
    ''' success, or else the tablespace message, the text from pack 799, or the formatted error
    ''' text.
    ''' </summary>
    Public Function fSvcPack32() As String

        ' Return codes for the InicializaVersao block: each caller pushes 1 or 2 before its GoTo,
        ' and RetornaGoSub pops the code to jump back to the matching label.
        Dim GoSubStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim sSql              As String = ""
        Dim sProcesso         As String = ""
        Dim sAux              As String = ""
        Dim nStatus           As Short
        Dim nValProg          As Double
        Dim nProgATu          As Short
        Dim sNomeTable        As String = ""
        Dim nPos              As Short
        Dim nPosPar           As Short
        Dim sAlt         As String = ""
        Dim sInc           As String = ""
        Dim sAP           As String = ""
        Dim sFP           As String = ""

        ' The window is configured before any step, with interruption and the global flag turned
        ' off, so the titles shown belong to update 32.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #32"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each statement run by InicializaVersao adds nValProg percent to the bar. Verificação
        ' shows 10, the DELETE step also shows 10 (1 × 10), the INSERT step shows 20, and Setando
        ' Versão then forces 100.
        nValProg = 10
        nProgATu = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", nValProg * 1)

        VB6Methods.DoEvents6()

        ' Exit Function on this branch skips NoAction, so the progress window is closed here
        ' directly. gfTSStatus is read after the modal Show(1) returns.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack32 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Any non-empty text from pack 799 is returned as-is, and the version row is left
        ' untouched.
        sAux = fSvcPack799()
        If sAux <> "" Then
            fSvcPack32 = sAux
            GoTo NoAction
        End If

        sProcesso = "Alterando DB_VERSAO"
        ' Deleting any existing row for this tag first means a rerun still leaves one row for
        ' 7770SP32.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP32'"

        GoSubStack.Push(1)
        GoTo InicializaVersao

PulaInicializaVersao:

        sSql = "INSERT INTO DB_VERSAO VALUES("
        ' The date literal comes from oLib.CR_fFormatDataEdit, which is given today's date as
        ' dd/mm/yyyy together with mClasseBD.
        sSql = sSql & "'7770SP32'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        GoSubStack.Push(2)
        GoTo InicializaVersao

PulaAlteraVersao:

        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack32 = ""

NoAction:

        oProg.CR_Termina()

        Exit Function

TrataErro:

        ' The message holds the error number and description, then "Processo: " with the current
        ' sProcesso, then the SQL text last assigned, each on its own line.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
               "Processo: " & sProcesso & vbNewLine & _
               sSql
        ' Yes resumes at the statement after the one that failed, so a failed Execute still lets
        ' InicializaVersao go on to its progress update and return. No stores the message as the
        ' result and leaves through NoAction, which closes the window.
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Prossegue...
            Resume Next
        End If
        fSvcPack32 = sAux
        Resume NoAction

InicializaVersao:

        ' Each statement is passed to AtualizaPostgres before it is executed on the mHdlADO
        ' connection.
        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        'Faz o tratamento para Tabelas Access

        'Access
        If mClasseBD = 0 Then
            'Pesquisa a palavra Create Table
            nPos = InStr(sSql, "CREATE " + mTableComplemento + " TABLE")
            ' This branch applies only when the statement contains the CREATE marker. The DELETE
            ' and INSERT built in this function do not, so nPos stays 0 for them.
            If nPos <> 0 Then
                nPosPar = InStr(sSql, "(")
                ' nPosPar is the first "(" anywhere in the statement, and the name is the trimmed
                ' text between the end of the marker and that parenthesis. For "CREATE <c> TABLE
                ' Foo (id INT)" the slice is " Foo ", which gives Foo.
                sNomeTable = Trim(Mid(sSql, nPos + Len("CREATE " + mTableComplemento + " TABLE"), nPosPar - nPos - Len("CREATE " + mTableComplemento + " TABLE")))
                Call sSetPermiteStrNula(sNomeTable)
            End If
        End If

        nProgATu = nProgATu + 1
        ' The percentage is capped at 100, so an eleventh statement (11 × 10 = 110) would still
        ' show 100.
        nStatus = oProg.CR_SetProgresso(sProcesso, If(nProgATu * nValProg > 100, 100, nProgATu * nValProg))
        VB6Methods.DoEvents6()

RetornaGoSub:

        ' Reaching here with nothing pushed raises error 3, which goes to TrataErro like any other
        ' failure.
        If GoSubStack.Count = 0 Then Err.Raise(3)
        ' Only codes 1 and 2 are ever pushed, so each pop lands on one of these two labels.
        Select Case GoSubStack.Pop()
            Case 1
                GoTo PulaInicializaVersao
            Case 2
                GoTo PulaAlteraVersao
        End Select

    End Function


    ''' <summary>
    ''' Runs pack 798 and records tag 7770SP33 in DB_VERSAO only when that pack returns "".
    ''' </summary>
    Public Function fSvcPack33() As String

        Dim GoSubStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim sSql              As String = ""
        Dim sProcesso         As String = ""
        Dim sAux              As String = ""
        Dim nStatus           As Short
        Dim nValProg          As Double
        Dim nProgATu          As Short
        Dim sNomeTable        As String = ""
        Dim nPos              As Short
        Dim nPosPar           As Short
        Dim sAlt         As String = ""
        Dim sInc           As String = ""
        Dim sAP           As String = ""
        Dim sFP           As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #33"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nValProg = 10
        nProgATu = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", nValProg * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack33 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The pack's text goes straight into the return value: it is returned unchanged on the
        ' NoAction path, or replaced by "" once the version row is written.
        fSvcPack33 = fSvcPack798()
        If fSvcPack33 <> "" Then GoTo NoAction

        sProcesso = "Alterando DB_VERSAO"
        ' This is the same delete-then-insert pair as update 32, keyed on 7770SP33. Push(1) brings
        ' control back to PulaInicializaVersao.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP33'"

        GoSubStack.Push(1)
        GoTo InicializaVersao

PulaInicializaVersao:

        sSql = "INSERT INTO DB_VERSAO VALUES("
        sSql = sSql & "'7770SP33'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        GoSubStack.Push(2)
        GoTo InicializaVersao

PulaAlteraVersao:

        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack33 = ""

NoAction:

        oProg.CR_Termina()

        Exit Function

TrataErro:

        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
               "Processo: " & sProcesso & vbNewLine & _
               sSql
        ' As in update 32, Yes continues after the failing statement. Because sSql still holds the
        ' statement that failed, the message shows it.
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Prossegue...
            Resume Next
        End If
        fSvcPack33 = sAux
        Resume NoAction

InicializaVersao:

        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        'Faz o tratamento para Tabelas Access

        'Access
        If mClasseBD = 0 Then
            'Pesquisa a palavra Create Table
            nPos = InStr(sSql, "CREATE " + mTableComplemento + " TABLE")
            If nPos <> 0 Then
                nPosPar = InStr(sSql, "(")
                ' The same marker slice as in update 32 applies, and it finds no marker in the
                ' DB_VERSAO statements.
                sNomeTable = Trim(Mid(sSql, nPos + Len("CREATE " + mTableComplemento + " TABLE"), nPosPar - nPos - Len("CREATE " + mTableComplemento + " TABLE")))
                Call sSetPermiteStrNula(sNomeTable)
            End If
        End If

        nProgATu = nProgATu + 1
        ' After the DELETE and INSERT, nProgATu is 2, giving 20 percent before Setando Versão sets
        ' 100.
        nStatus = oProg.CR_SetProgresso(sProcesso, If(nProgATu * nValProg > 100, 100, nProgATu * nValProg))
        VB6Methods.DoEvents6()

RetornaGoSub:

        If GoSubStack.Count = 0 Then Err.Raise(3)
        Select Case GoSubStack.Pop()
            Case 1
                GoTo PulaInicializaVersao
            Case 2
                GoTo PulaAlteraVersao
        End Select

    End Function

    ''' <summary>
    ''' Runs seven packs in turn and records tag 7770SP34 only when all of them return "".
    ''' </summary>
    Public Function fSvcPack34() As String

        Dim GoSubStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim sSql              As String = ""
        Dim sProcesso         As String = ""
        Dim sAux              As String = ""
        Dim nStatus           As Short
        Dim nValProg          As Double
        Dim nProgATu          As Short
        Dim sNomeTable        As String = ""
        Dim nPos              As Short
        Dim nPosPar           As Short
        Dim sAlt         As String = ""
        Dim sInc           As String = ""
        Dim sAP           As String = ""
        Dim sFP           As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #34"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nValProg = 10
        nProgATu = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", nValProg * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack34 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' InicializaVariaveis fills sAlt, sInc, sAP and sFP by reference, and this function does
        ' not read them afterwards.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The packs run in the order listed. The first one that returns error text stops the
        ' update, and that text is returned without writing the version row below.
        sAux = fSvcPack795()
        If sAux = "" Then sAux = fSvcPack661()
        If sAux = "" Then sAux = fSvcPack803()
        If sAux = "" Then sAux = fSvcPack804()
        If sAux = "" Then sAux = fSvcPack806()
        If sAux = "" Then sAux = fSvcPack807()
        If sAux = "" Then sAux = fSvcPack789()
        If sAux <> "" Then
            fSvcPack34 = sAux
            GoTo NoAction
        End If

        sProcesso = "Alterando DB_VERSAO"
        ' The version tag is written only after all seven packs have succeeded.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP34'"

        GoSubStack.Push(1)
        GoTo InicializaVersao

PulaInicializaVersao:

        sSql = "INSERT INTO DB_VERSAO VALUES("
        sSql = sSql & "'7770SP34'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        GoSubStack.Push(2)
        GoTo InicializaVersao

PulaAlteraVersao:

        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack34 = ""

NoAction:

        oProg.CR_Termina()

        Exit Function

TrataErro:

        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
               "Processo: " & sProcesso & vbNewLine & _
               sSql
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Prossegue...
            Resume Next
        End If
        fSvcPack34 = sAux
        ' Resume NoAction clears the error state, so the oProg.CR_Termina call on that path runs
        ' normally.
        Resume NoAction

InicializaVersao:

        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        'Faz o tratamento para Tabelas Access

        'Access
        If mClasseBD = 0 Then
            'Pesquisa a palavra Create Table
            nPos = InStr(sSql, "CREATE " + mTableComplemento + " TABLE")
            If nPos <> 0 Then
                nPosPar = InStr(sSql, "(")
                sNomeTable = Trim(Mid(sSql, nPos + Len("CREATE " + mTableComplemento + " TABLE"), nPosPar - nPos - Len("CREATE " + mTableComplemento + " TABLE")))
                Call sSetPermiteStrNula(sNomeTable)
            End If
        End If

        nProgATu = nProgATu + 1
        ' nStatus receives the value returned by CR_SetProgresso, and this function does not read
        ' it.
        nStatus = oProg.CR_SetProgresso(sProcesso, If(nProgATu * nValProg > 100, 100, nProgATu * nValProg))
        VB6Methods.DoEvents6()

RetornaGoSub:

        If GoSubStack.Count = 0 Then Err.Raise(3)
        Select Case GoSubStack.Pop()
            Case 1
                GoTo PulaInicializaVersao
            Case 2
                GoTo PulaAlteraVersao
        End Select

    End Function


    ''' <summary>
    ''' Runs pack 808 and records tag 7770SP35 in DB_VERSAO only when that pack returns "".
    ''' </summary>
    Public Function fSvcPack35() As String

        Dim GoSubStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim sSql              As String = ""
        Dim sProcesso         As String = ""
        Dim sAux              As String = ""
        Dim nStatus           As Short
        Dim nValProg          As Double
        Dim nProgATu          As Short
        Dim sNomeTable        As String = ""
        Dim nPos              As Short
        Dim nPosPar           As Short
        Dim sAlt         As String = ""
        Dim sInc           As String = ""
        Dim sAP           As String = ""
        Dim sFP           As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #35"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nValProg = 10
        nProgATu = 0

        CRRotinas.oProg.CR_SetProgresso("Verificação", nValProg * 1)

        VB6Methods.DoEvents6()

        ' The tablespace prompt appears only when it is still needed: once gsTSDADOS and gsTSINDEX
        ' are both set, later updates in the same session skip the form.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack35 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' A message returned by pack 808 ends this update without writing the version row below.
        fSvcPack35 = fSvcPack808()
        If fSvcPack35 <> "" Then GoTo NoAction

        sProcesso = "Alterando DB_VERSAO"
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP35'"

        GoSubStack.Push(1)
        GoTo InicializaVersao

PulaInicializaVersao:

        sSql = "INSERT INTO DB_VERSAO VALUES("
        ' The row written is '7770SP35' followed by the formatted date literal, for example
        ' ('7770SP35', <formatted date>).
        sSql = sSql & "'7770SP35'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        GoSubStack.Push(2)
        GoTo InicializaVersao

PulaAlteraVersao:

        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack35 = ""

NoAction:

        oProg.CR_Termina()

        Exit Function

TrataErro:

        ' If the failure happened before sSql was first assigned, the last line of the message is
        ' empty.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
               "Processo: " & sProcesso & vbNewLine & _
               sSql
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            'Prossegue...
            Resume Next
        End If
        fSvcPack35 = sAux
        Resume NoAction

InicializaVersao:

        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        'Faz o tratamento para Tabelas Access

        'Access
        If mClasseBD = 0 Then
            'Pesquisa a palavra Create Table
            nPos = InStr(sSql, "CREATE " + mTableComplemento + " TABLE")
            If nPos <> 0 Then
                nPosPar = InStr(sSql, "(")
                ' This uses the same trimmed slice between the CREATE marker and the first "(" as
                ' the functions above.
                sNomeTable = Trim(Mid(sSql, nPos + Len("CREATE " + mTableComplemento + " TABLE"), nPosPar - nPos - Len("CREATE " + mTableComplemento + " TABLE")))
                Call sSetPermiteStrNula(sNomeTable)
            End If
        End If

        nProgATu = nProgATu + 1
        nStatus = oProg.CR_SetProgresso(sProcesso, If(nProgATu * nValProg > 100, 100, nProgATu * nValProg))
        VB6Methods.DoEvents6()

RetornaGoSub:

        ' A pop always matches a push made just before the GoTo, so the stack is empty again after
        ' the INSERT returns.
        If GoSubStack.Count = 0 Then Err.Raise(3)
        Select Case GoSubStack.Pop()
            Case 1
                GoTo PulaInicializaVersao
            Case 2
                GoTo PulaAlteraVersao
        End Select

    End Function

End Module
