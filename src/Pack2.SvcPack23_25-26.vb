' Three database upgrade functions, for packs 23, 25 and 26, each apply schema changes, run a
' chain of further upgrade functions, then rewrite their own row in DB_VERSAO. Inside each
' function, labels act as subroutines: a step puts its SQL in sSql, pushes a resume code onto
' stkRetorno and jumps to DeuCerto1. DeuCerto1 executes the statement and advances the oProg
' progress bar, and Seguir then pops the code to jump back. The functions share module state such
' as mHdlADO, mClasseBD, oProg and the tablespace globals. An empty return string means success;
' any other string is the error text that stopped the run.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLR = VBLibrary
Imports CRLib80
Imports CRProg80
Partial Module Pack2
    Function fSvcPack23() As String
        Dim sSql As String
        ' Holds resume codes for the GoTo-based subroutine at DeuCerto1; each push must be matched
        ' by exactly one pass through Seguir, which pops it.
        Dim stkRetorno As New Stack(Of Integer)

        On Error GoTo PegaErro

        Dim sTxtErro As String
        Dim sInc As String = ""
        Dim sProcesso As String
        Dim sTabela As String
        Dim i As Short
        Dim dQtdeProc As Double

        Dim iPos, iPos2 As Short

        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #23"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed statement adds dQtdeProc percent: after the third, i = 3 gives 30, and
        ' from the tenth on the bar stays at 100.
        dQtdeProc = 10
        i = 0

        oProg.CR_SetProgresso("Verificação", dQtdeProc * 1)
        VBLR.VB6Methods.DoEvents6()

        ' When mClasseBD is 1 and either tablespace name is blank, SPTablespace opens modally. If
        ' gfTSStatus is still false afterwards, the function returns early, so CR_Termina is
        ' called here because this path skips Fim.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Must run before any SQL is built, since sInc, sAP and sFP are spliced into the
        ' ALTER statement.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' The column check lets the pack be rerun. When slrFrioTrabCamFria already exists, the
        ' whole ALTER is skipped and control falls through to Tabela1; the other three columns are
        ' not checked separately.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrFrioTrabCamFria") Then
            sProcesso = "Alterando SAU_LOT_CARGO_RISCO"
            sSql = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSql = sSql & "slrFrioTrabCamFria " & fTpDado(3, 0, False, 3)
            sSql = sSql & "slrFrioMovMerc " & fTpDado(3, 0, False, 3)
            sSql = sSql & "slrFrioTempMaxExp " & fTpDado(7, 0, False, 3)
            sSql = sSql & "slrFrioTempMinDesc " & fTpDado(7, 0, False, 4)

            ' All four columns are added by this single statement, which ends with sFP.
            sSql = sSql & sFP

            ' Code 1 makes Seguir jump to Tabela1 once the ALTER has run.
            stkRetorno.Push(1)
            GoTo DeuCerto1
        End If


Tabela1:

        ' Sub-packs run in order, each only while every earlier one returned an empty string. The
        ' first non-empty result stops the chain and goes to Fim, so DB_VERSAO is left unchanged
        ' for this pack.
        fSvcPack23 = fSvcPack694()

        If fSvcPack23 = "" Then fSvcPack23 = fSvcPack696()

        If fSvcPack23 = "" Then fSvcPack23 = fSvcPack697()
        If fSvcPack23 = "" Then fSvcPack23 = fSvcPack698()
        If fSvcPack23 = "" Then fSvcPack23 = fSvcPack699()
        If fSvcPack23 <> "" Then GoTo Fim


Sequencia:

        sProcesso = "Alterando DB_VERSAO"
        ' The old row is deleted before the insert at VersaoAtu, so a rerun does not add a second
        ' row for this pack.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP23'"

        stkRetorno.Push(2)
        GoTo DeuCerto1

VersaoAtu:
        sSql = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and passed with mClasseBD through
        ' CR_fFormatDataEdit, whose result becomes the second value of the row.
        sSql = sSql & "'7770SP23'," & oLib.CR_fFormatDataEdit(VBLR.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        stkRetorno.Push(3)
        GoTo DeuCerto1

Final:

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack23 = ""
Fim:
        oProg.CR_Termina()

        Exit Function

PegaErro:
        ' The message carries the error number, the description, the step in sProcesso and the
        ' last SQL built. That SQL may belong to an earlier step if the error occurred before sSql
        ' was reassigned.
        sTxtErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                   "Processo: " & sProcesso & vbNewLine & sSql

        If VBLR.VB6Methods.MsgBox6(sTxtErro & "!" & _
                "Continua atualização?", _
                MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes _
        Then
            ' Yes resumes at the statement after the failing one. A failed Execute in DeuCerto1
            ' still counts toward progress and reaches Seguir, so the flow carries on to the next
            ' step.
            Resume Next
        End If
        ' No returns the error text; Resume Fim clears the error state and still closes the
        ' progress window.
        fSvcPack23 = sTxtErro
        Resume Fim

DeuCerto1:

        ' Every statement is passed to AtualizaPostgres before mHdlADO executes it.
        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)


        ' When mClasseBD is 0 and the statement is a CREATE TABLE, the table name is the trimmed
        ' text between the end of that phrase and the first "(", and it is passed to
        ' sSetPermiteStrNula. No statement built in these functions contains the phrase.
        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos2 = InStr(sSql, "(")
                sTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))

                Call sSetPermiteStrNula(sTabela)
            End If
        End If

        i = i + 1

        iPos = oProg.CR_SetProgresso(sProcesso, _
               CShort(If(i * dQtdeProc > 100, 100, i * dQtdeProc)))

        VBLR.VB6Methods.DoEvents6()

        GoTo Seguir

Seguir:
        ' An empty stack means DeuCerto1 was reached without a pushed code; raising an error sends
        ' control to PegaErro rather than through the Select.
        If stkRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' A popped value outside the listed cases matches no branch, so control reaches End
        ' Function.
        Select Case stkRetorno.Pop()
            Case 1
                GoTo Tabela1
            Case 2
                GoTo VersaoAtu
            Case 3
                GoTo Final
        End Select

    End Function
    Function fSvcPack25() As String
        Dim sSql As String
        Dim stkRetorno As New Stack(Of Integer)

        On Error GoTo PegaErro

        Dim sTxtErro As String
        Dim sInc As String = ""
        Dim sProcesso As String
        Dim sTabela As String
        Dim i As Short
        Dim dQtdeProc As Double

        Dim iPos, iPos2 As Short

        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #25"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        dQtdeProc = 10
        i = 0

        oProg.CR_SetProgresso("Verificação", dQtdeProc * 1)
        VBLR.VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' This follows pack 23's pattern with one column. If tppDVAtivo exists, control falls
        ' straight into Tabela1.
        If Not fSeJaExisteColuna("TIPO_PESSOA", "tppDVAtivo") Then
            sProcesso = "Alterando TIPO_PESSOA"
            sSql = "ALTER TABLE TIPO_PESSOA" & sInc & sAP
            sSql = sSql & "tppDVAtivo " & fTpDado(3, 0, False, 4)

            sSql = sSql & sFP

            stkRetorno.Push(1)
            GoTo DeuCerto1
        End If

Tabela1:

        ' The same stop-on-first-error chain, here of nine sub-packs; it ends with fSvcPack742,
        ' which fSvcPack26 also runs first.
        fSvcPack25 = fSvcPack739()

        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack717()
        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack583()

        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack732()
        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack733()
        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack736()
        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack738()
        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack741()

        If fSvcPack25 = "" Then fSvcPack25 = fSvcPack742()
        If fSvcPack25 <> "" Then GoTo Fim

Sequencia:

        sProcesso = "Alterando DB_VERSAO"
        ' Each pack deletes and reinserts only its own version key, so the rows of other packs are
        ' untouched.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP25'"

        stkRetorno.Push(2)
        GoTo DeuCerto1

VersaoAtu:
        sSql = "INSERT INTO DB_VERSAO VALUES("
        sSql = sSql & "'7770SP25'," & oLib.CR_fFormatDataEdit(VBLR.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        stkRetorno.Push(3)
        GoTo DeuCerto1

Final:

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack25 = ""
Fim:
        oProg.CR_Termina()

        Exit Function

PegaErro:
        sTxtErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                   "Processo: " & sProcesso & vbNewLine & sSql

        If VBLR.VB6Methods.MsgBox6(sTxtErro & "!" & _
                "Continua atualização?", _
                MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes _
        Then
            Resume Next
        End If
        fSvcPack25 = sTxtErro
        Resume Fim

' DeuCerto1 is identical in all three functions; a change here should be mirrored in the other
' two.
DeuCerto1:

        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)


        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos2 = InStr(sSql, "(")
                sTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))

                Call sSetPermiteStrNula(sTabela)
            End If
        End If

        i = i + 1

        iPos = oProg.CR_SetProgresso(sProcesso, _
               CShort(If(i * dQtdeProc > 100, 100, i * dQtdeProc)))

        VBLR.VB6Methods.DoEvents6()

        GoTo Seguir

Seguir:
        If stkRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' The codes mean what they do in fSvcPack23: 1 returns to Tabela1, 2 to VersaoAtu and 3 to
        ' Final.
        Select Case stkRetorno.Pop()
            Case 1
                GoTo Tabela1
            Case 2
                GoTo VersaoAtu
            Case 3
                GoTo Final
        End Select

    End Function
    Function fSvcPack26() As String
        Dim sSql As String
        Dim stkRetorno As New Stack(Of Integer)

        On Error GoTo PegaErro

        Dim sTxtErro As String
        Dim sInc As String = ""
        Dim sProcesso As String
        Dim sTabela As String
        Dim i As Short
        Dim dQtdeProc As Double

        Dim iPos, iPos2 As Short

        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #26"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        dQtdeProc = 10
        i = 0

        oProg.CR_SetProgresso("Verificação", dQtdeProc * 1)
        VBLR.VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' No schema check comes first, so the chain starts straight after InicializaVariaveis and
        ' no resume code for Tabela1 is needed.
        fSvcPack26 = fSvcPack742()

        If fSvcPack26 = "" Then fSvcPack26 = fSvcPack747()
        If fSvcPack26 = "" Then fSvcPack26 = fSvcPack749()

        If fSvcPack26 = "" Then fSvcPack26 = fSvcPack743()

        If fSvcPack26 = "" Then fSvcPack26 = fSvcPack746()
        ' A non-empty result from any of the five sub-packs skips fSvcPack761 and the version
        ' update.
        If fSvcPack26 <> "" Then GoTo Fim

        ' Not checked: its only message says the menu tables are not there yet.
        fSvcPack761()


Sequencia:

        sProcesso = "Alterando DB_VERSAO"
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP26'"

        ' With no ALTER step the resume codes shift: here 1 leads to VersaoAtu and 2 to Final,
        ' unlike the other two functions.
        stkRetorno.Push(1)
        GoTo DeuCerto1

VersaoAtu:
        sSql = "INSERT INTO DB_VERSAO VALUES("
        sSql = sSql & "'7770SP26'," & oLib.CR_fFormatDataEdit(VBLR.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        stkRetorno.Push(2)
        GoTo DeuCerto1

Final:

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack26 = ""
Fim:
        oProg.CR_Termina()

        Exit Function

PegaErro:
        sTxtErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                   "Processo: " & sProcesso & vbNewLine & sSql

        If VBLR.VB6Methods.MsgBox6(sTxtErro & "!" & _
                "Continua atualização?", _
                MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes _
        Then
            Resume Next
        End If
        fSvcPack26 = sTxtErro
        ' As in the other packs, the error text becomes the return value and Fim still calls
        ' CR_Termina.
        Resume Fim

DeuCerto1:

        AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)


        If mClasseBD = 0 Then
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos2 = InStr(sSql, "(")
                sTabela = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))

                Call sSetPermiteStrNula(sTabela)
            End If
        End If

        i = i + 1

        iPos = oProg.CR_SetProgresso(sProcesso, _
               CShort(If(i * dQtdeProc > 100, 100, i * dQtdeProc)))

        VBLR.VB6Methods.DoEvents6()

        GoTo Seguir

Seguir:
        If stkRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Any change to the pushed codes above must keep this mapping in step, or Seguir falls
        ' through to End Function without recording the version.
        Select Case stkRetorno.Pop()
            Case 1
                GoTo VersaoAtu
            Case 2
                GoTo Final
        End Select

    End Function
End Module
