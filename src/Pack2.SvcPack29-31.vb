' Applies three numbered schema updates (29, 30 and 31) through ADO and records each one in
' DB_VERSAO. Each function opens the shared progress window oProg and asks for tablespaces when
' mClasseBD is 1. It then runs other update functions in sequence and stops at the first one that
' returns a non-empty message. Its own SQL goes through the UpdatePostgres block, which a stack of
' return codes turns into a subroutine: the caller pushes a code and jumps there, and the block
' pops the code to jump back. An empty return string means success; any other value is an error
' text for the caller.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module Pack2
    Public Function fSvcPack29() As String
        'Atualização da tabela CES_CARGO para novos campos
        '29a Atualização

        Dim PilhaRetorno As New Stack(Of Integer)
        Dim xSQL As String
        Dim Resp As String
        Dim xTituloScript As String
        Dim iLenStson As Short
        Dim id_script As Double
        Dim ProgressoAutomatico As Short
        Dim nPosCREATE, nPosPARENTESE As Short
        Dim strTABELA As String
        Dim wAlt As String
        Dim wAP, wInc, wFP As String

        On Error GoTo TrataErro

        xSQL = ""
        Resp = ""
        strTABELA = ""
        xTituloScript = ""
        wInc = ""
        wAlt = ""
        wAP = ""
        wFP = ""

        ' Sets up the shared progress window before any work is done; each exit below calls
        ' oProg.CR_Termina to close it.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #29"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Sets the progress step: each executed statement adds 10 percent, starting from 10 for
        ' the verification phase.
        id_script = 10
        ProgressoAutomatico = 0

        oProg.CR_SetProgresso("Verificação", id_script * 1)

        VB6Methods.DoEvents6()

        ' Database class 1 needs both tablespace names. The modal SPTablespace form is shown to
        ' collect them, and if gfTSStatus is still false afterward the update stops with a message
        ' before any SQL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Resp = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack29 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills the four SQL fragments that the ALTER TABLE below uses, so it must run before that
        ' statement is built.
        InicializaVariaveis(wAlt, wInc, wAP, wFP)

        ' Runs the prerequisite updates in order. Each later one runs only while the result is
        ' still empty, so the first failure message is kept and returned through FimDeTudo.
        fSvcPack29 = fSvcPack637()

        If fSvcPack29 = "" Then fSvcPack29 = fSvcPack778()

        If fSvcPack29 = "" Then fSvcPack29 = fSvcPack780()
        If fSvcPack29 <> "" Then GoTo FimDeTudo

        ' Keeps the column addition repeatable: when ElegivelAvalCompet already exists, both the
        ' ALTER and the UPDATE are skipped by jumping to Retorno2.
        If Not fSeJaExisteColuna("CES_CARGO", "ElegivelAvalCompet") Then
            Resp = "Alterando CES_CARGO"
            ' Adds ElegivelAvalCompet and ElegivelAvalMetas in one statement. The column types
            ' come from fTpDado and differ only in its last argument (3 and 4), while wInc, wAP
            ' and wFP supply the surrounding syntax.
            xSQL = "ALTER TABLE CES_CARGO" & wInc & wAP
            xSQL = xSQL & "ElegivelAvalCompet " & fTpDado(3, 0, False, 3)
            xSQL = xSQL & "ElegivelAvalMetas " & fTpDado(3, 0, False, 4)
            xSQL = xSQL & wFP
            PilhaRetorno.Push(1)
            GoTo UpdatePostgres
        Else
            GoTo Retorno2
        End If
Retorno1:
        ' Reached only right after the columns were added. Existing rows get 1 in both columns
        ' unless fRetornaCst returns CST0004, in which case no UPDATE runs.
        If fRetornaCst() <> "CST0004" Then
            xSQL = "UPDATE CES_CARGO SET ElegivelAvalCompet = 1, ElegivelAvalMetas = 1"
            PilhaRetorno.Push(2)
            GoTo UpdatePostgres
        End If
Retorno2:

        ' Runs a second group of prerequisite updates, whether or not the columns were added, with
        ' the same stop-at-first-message rule.
        fSvcPack29 = fSvcPack783()

        If fSvcPack29 = "" Then fSvcPack29 = fSvcPack784()

        If fSvcPack29 = "" Then fSvcPack29 = fSvcPack787()

        If fSvcPack29 = "" Then fSvcPack29 = fSvcPack791()
        If fSvcPack29 <> "" Then GoTo FimDeTudo

        Resp = "Alterando DB_VERSAO"
        ' Deletes the version row first so the update can be rerun without duplicating its
        ' DB_VERSAO entry.
        xSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '" & "7770SP29" & "'"
        PilhaRetorno.Push(3)
        GoTo UpdatePostgres
Retorno3:

        xSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Uses today's date, formatted as dd/mm/yyyy and then turned by oLib.CR_fFormatDataEdit
        ' into a literal suited to mClasseBD. The code 4 pushed next sends the UpdatePostgres
        ' block to ProximoProcesso.
        xSQL = xSQL & "'7770SP29'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        PilhaRetorno.Push(4)
        GoTo UpdatePostgres

' Reached only after the version INSERT has gone through the execution block; clears the result so
' the caller sees success.
ProximoProcesso:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack29 = ""

FimDeTudo:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        ' Builds the message from the error number, its description, the current step in Resp and
        ' the last SQL text.
        xTituloScript = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Resp & vbNewLine & xSQL

        ' Yes resumes at the statement after the failing one, so a failed Execute still runs the
        ' rest of the UpdatePostgres block and returns through the stack. No returns the message
        ' and ends at FimDeTudo.
        If VB6Methods.MsgBox6(xTituloScript & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack29 = xTituloScript
            Resume FimDeTudo
        End If
' Shared execution block: the statement is passed to AtualizaPostgres first and then executed on
' the ADO connection mHdlADO.
UpdatePostgres:
        AtualizaPostgres(xSQL)

        mHdlADO.Execute(xSQL)

        'Alterando o campo para coringa
        If mClasseBD = 0 Then
            ' This runs only for database class 0 and only for statements that create a table. The
            ' name is cut from the end of the prefix up to the first parenthesis, trimmed, and passed to
            ' sSetPermiteStrNula.
            nPosCREATE = InStr(xSQL, "CREATE " & mTableComplemento & " TABLE")

            If nPosCREATE <> 0 Then
                nPosPARENTESE = InStr(xSQL, "(")
                strTABELA = Trim(Mid(xSQL, nPosCREATE + Len("CREATE " & mTableComplemento & " TABLE"), nPosPARENTESE - nPosCREATE - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(strTABELA)
            End If
        End If

        ProgressoAutomatico = ProgressoAutomatico + 1
        ' Progress is the count of executed statements times 10, capped at 100. For example, the
        ' fourth statement reports 40, and an eleventh would compute 110 and report 100.
        iLenStson = oProg.CR_SetProgresso(Resp, IIf(ProgressoAutomatico * id_script > 100, 100, ProgressoAutomatico * id_script))
        VB6Methods.DoEvents6()

        ' Jumping here without a pushed return code raises error 3, which goes to TrataErro.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pops the latest return code and jumps to its label. The codes are per function, so a new
        ' statement needs a new code here and a matching label.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo ProximoProcesso
        End Select

    End Function

    ''' <summary>
    ''' Runs fSvcPack793 and, if it returns no message, rewrites the 7770SP30 row in DB_VERSAO
    ''' through the same stack-driven execution block as update 29.
    ''' </summary>
    Public Function fSvcPack30() As String
        '30a Atualização

        Dim PilhaRetorno As New Stack(Of Integer)
        Dim xSQL As String
        Dim Resp As String
        Dim xTituloScript As String
        Dim iLenStson As Short
        Dim id_script As Double
        Dim ProgressoAutomatico As Short
        Dim nPosCREATE, nPosPARENTESE As Short
        Dim strTABELA As String
        Dim wAlt As String
        Dim wAP, wInc, wFP As String

        On Error GoTo TrataErro

        xSQL = ""
        Resp = ""
        strTABELA = ""
        xTituloScript = ""
        wInc = ""
        wAlt = ""
        wAP = ""
        wFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #30"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        id_script = 10
        ProgressoAutomatico = 0

        oProg.CR_SetProgresso("Verificação", id_script * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Resp = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack30 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(wAlt, wInc, wAP, wFP)

        ' Returns any non-empty text from fSvcPack793 unchanged, and no version row is written.
        fSvcPack30 = fSvcPack793()
        If fSvcPack30 <> "" Then GoTo FimDeTudo

        Resp = "Alterando DB_VERSAO"
        xSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '" & "7770SP30" & "'"
        PilhaRetorno.Push(1)
        GoTo UpdatePostgres
Retorno1:

        xSQL = "INSERT INTO DB_VERSAO VALUES("
        xSQL = xSQL & "'7770SP30'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        PilhaRetorno.Push(2)
        GoTo UpdatePostgres

ProximoProcesso:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack30 = ""

FimDeTudo:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        xTituloScript = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Resp & vbNewLine & xSQL

        If VB6Methods.MsgBox6(xTituloScript & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack30 = xTituloScript
            Resume FimDeTudo
        End If
UpdatePostgres:
        AtualizaPostgres(xSQL)

        mHdlADO.Execute(xSQL)

        'Alterando o campo para coringa
        If mClasseBD = 0 Then
            ' Worked example: if the prefix starts at position 1 and is 20 characters long, and
            ' the first "(" is at position 31, Mid starts at 21 and takes 10 characters. That is
            ' everything between the prefix and the parenthesis, and Trim then removes the spaces.
            nPosCREATE = InStr(xSQL, "CREATE " & mTableComplemento & " TABLE")

            If nPosCREATE <> 0 Then
                nPosPARENTESE = InStr(xSQL, "(")
                strTABELA = Trim(Mid(xSQL, nPosCREATE + Len("CREATE " & mTableComplemento & " TABLE"), nPosPARENTESE - nPosCREATE - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(strTABELA)
            End If
        End If

        ProgressoAutomatico = ProgressoAutomatico + 1
        iLenStson = oProg.CR_SetProgresso(Resp, IIf(ProgressoAutomatico * id_script > 100, 100, ProgressoAutomatico * id_script))
        VB6Methods.DoEvents6()

        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Uses only codes 1 and 2 here: 1 returns after the DELETE to build the INSERT, and 2 ends
        ' at ProximoProcesso.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo ProximoProcesso
        End Select

    End Function

    ''' <summary>
    ''' Follows the same pattern as update 30, with fSvcPack754 as its only prerequisite and
    ''' 7770SP31 as the version key.
    ''' </summary>
    Public Function fSvcPack31() As String
        '31a Atualização

        Dim PilhaRetorno As New Stack(Of Integer)
        Dim xSQL As String
        Dim Resp As String
        Dim xTituloScript As String
        Dim iLenStson As Short
        Dim id_script As Double
        Dim ProgressoAutomatico As Short
        Dim nPosCREATE, nPosPARENTESE As Short
        Dim strTABELA As String
        Dim wAlt As String
        Dim wAP, wInc, wFP As String

        On Error GoTo TrataErro

        xSQL = ""
        Resp = ""
        strTABELA = ""
        xTituloScript = ""
        wInc = ""
        wAlt = ""
        wAP = ""
        wFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #31"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        id_script = 10
        ProgressoAutomatico = 0

        oProg.CR_SetProgresso("Verificação", id_script * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Resp = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack31 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(wAlt, wInc, wAP, wFP)

        ' A message from fSvcPack754 skips the version record, so 7770SP31 is written only after
        ' fSvcPack754 returned an empty string.
        fSvcPack31 = fSvcPack754()
        If fSvcPack31 <> "" Then GoTo FimDeTudo

        Resp = "Alterando DB_VERSAO"
        xSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '" & "7770SP31" & "'"
        PilhaRetorno.Push(1)
        GoTo UpdatePostgres
Retorno1:

        xSQL = "INSERT INTO DB_VERSAO VALUES("
        ' The INSERT lists no columns and gives two values by position: the version key and the
        ' formatted date.
        xSQL = xSQL & "'7770SP31'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        PilhaRetorno.Push(2)
        GoTo UpdatePostgres

ProximoProcesso:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack31 = ""

FimDeTudo:
        oProg.CR_Termina()

        Exit Function
TrataErro:
        xTituloScript = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Resp & vbNewLine & xSQL

        If VB6Methods.MsgBox6(xTituloScript & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack31 = xTituloScript
            Resume FimDeTudo
        End If
UpdatePostgres:
        AtualizaPostgres(xSQL)

        mHdlADO.Execute(xSQL)

        'Alterando o campo para coringa
        If mClasseBD = 0 Then
            nPosCREATE = InStr(xSQL, "CREATE " & mTableComplemento & " TABLE")

            If nPosCREATE <> 0 Then
                nPosPARENTESE = InStr(xSQL, "(")
                strTABELA = Trim(Mid(xSQL, nPosCREATE + Len("CREATE " & mTableComplemento & " TABLE"), nPosPARENTESE - nPosCREATE - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(strTABELA)
            End If
        End If

        ProgressoAutomatico = ProgressoAutomatico + 1
        iLenStson = oProg.CR_SetProgresso(Resp, IIf(ProgressoAutomatico * id_script > 100, 100, ProgressoAutomatico * id_script))
        VB6Methods.DoEvents6()

        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 returns after the DELETE, and code 2 after the INSERT to ProximoProcesso. The
        ' stack holds at most one code at a time, because each push is followed at once by the
        ' jump that pops it.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo ProximoProcesso
        End Select

    End Function

End Module
