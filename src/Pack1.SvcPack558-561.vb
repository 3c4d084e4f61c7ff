' Applies four numbered schema updates, 558 to 561, one function each; every function returns an
' empty string on success, or else an abort or error message. Each function checks whether a table
' or column already exists, then builds a CREATE TABLE or ALTER TABLE statement. It sends that
' statement to a shared block labelled ExecutaAtualizacao, which runs the SQL, advances the
' progress window oProg, and jumps back to the label whose number was pushed on a local stack. For
' database class 1 the statements need data and index tablespaces, which are requested through
' SPTablespace when the globals are empty. Errors go to TrataErro, where the user chooses whether
' to continue or stop.
Imports VBLibrary

Partial Module Pack1

    ' fTpDado type code 10: VARCHAR(pTam).
    Private Const mtVARCHAR As Short = 10

    ''' <summary>
    ''' Update 558 adds two goal tables keyed by company and lotação code or by person, and a Papel
    ''' column on CES_CARGO_DESCRICAO. Each step is skipped when its object already exists, so
    ''' repeating the update adds nothing.
    ''' </summary>
    Public Function fSvcPack558() As String

        Dim vSQL As String
        Dim vPos As Short
        Dim vPos1 As Short
        Dim sTabela As String
        Dim sDescrOcorrencia As String
        Dim sRetorno As String
        Dim iConta As Short
        Dim dQtAtual As Double
        Dim sInc As String
        Dim sFP As String
        Dim sAP As String
        Dim sAlt As String

        ' Holds the number of the label to resume at after ExecutaAtualizacao runs a statement.
        ' Each push is matched by exactly one pop in that block.
        Dim oPilha As Stack(Of Integer) = New Stack(Of Integer)()

        ' From here on any runtime error, including a failed Execute, jumps to TrataErro instead
        ' of leaving the function.
        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 558"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Three statements at most, so each one is worth 100 / 3, about 33.33 percent. The initial
        ' "Verificação" step already shows one share before any SQL runs.
        dQtAtual = 100 / 3
        iConta = 0
        oProg.CR_SetProgresso("Verificação", dQtAtual * 1)
        VB6Methods.DoEvents6()

        ' Only database class 1 uses tablespace clauses, so the prompt appears only when that
        ' class is missing either tablespace name. Both comparisons are evaluated, because And and
        ' Or do not short-circuit.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sDescrOcorrencia = "Solicitação Tablespaces"
            ' Shown modally, so execution waits here until the tablespace form closes and sets
            ' gfTSStatus.
            SPTablespace.Show(1)

            ' If the user gave no tablespaces, the function closes the progress window and returns
            ' a message without touching the schema.
            If gfTSStatus = False Then
                fSvcPack558 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' sAlt, sInc, sAP and sFP are assigned only by this call, so every ALTER statement below
        ' gets its verb and surrounding text from it.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("WEB_LOTACAO_META") Then
            sDescrOcorrencia = "Criando WEB_LOTACAO_META"
            ' Column fragments are appended with no separator here, so the separation between
            ' column definitions comes from the text that fTpDado returns.
            vSQL = "CREATE " & mTableComplemento & " TABLE WEB_LOTACAO_META "
            vSQL = vSQL & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(mtVARCHAR, 3, True)
            vSQL = vSQL & "CodLotacao " & fTpDado(mtVARCHAR, 17, True)
            vSQL = vSQL & "Meta1 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta2 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta3 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta4 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "CONSTRAINT PK_WLOT_META "
            vSQL = vSQL & "PRIMARY KEY(CodEmpresa, CodLotacao) "

            ' Class 1 places the primary-key index and the table in the tablespaces collected
            ' above. Other classes close the column list with a bare parenthesis.
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If

            ' Pushing 1 makes ExecutaAtualizacao return to Pilha1, which is also where control
            ' lands when the table already exists.
            oPilha.Push(1)
            GoTo ExecutaAtualizacao
        End If
Pilha1:

        If Not fSeJaExisteTabela("WEB_PESSOA_META") Then
            sDescrOcorrencia = "Criando WEB_PESSOA_META"
            vSQL = "CREATE " & mTableComplemento & " TABLE WEB_PESSOA_META "
            vSQL = vSQL & "("
            vSQL = vSQL & "CodPessoa " & fTpDado(4, 0, True)
            vSQL = vSQL & "Meta1 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta2 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta3 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "Meta4 " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "CONSTRAINT PK_WPES_META "
            vSQL = vSQL & "PRIMARY KEY(CodPessoa) "

            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If

            oPilha.Push(2)
            GoTo ExecutaAtualizacao
        End If
Pilha2:

        ' Uses the column check rather than the table check, so only the missing column is added
        ' and existing data is kept.
        If Not fSeJaExisteColuna("CES_CARGO_DESCRICAO", "Papel") Then
            sDescrOcorrencia = "Alterando CES_CARGO_DESCRICAO"
            vSQL = "ALTER TABLE CES_CARGO_DESCRICAO" & sInc & sAP
            vSQL = vSQL & "Papel " & fTpDado(mtVARCHAR, 80, False, 4)
            vSQL = vSQL & sFP

            oPilha.Push(3)
            GoTo ExecutaAtualizacao
        End If
Pilha3:

        ' Reached only after every step has run or been skipped, giving the empty string that
        ' signals success.
        fSvcPack558 = ""
TerminaAqui:
        ' Both the success path and a user abort from TrataErro pass through here, so the progress
        ' window is always closed before returning.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message combines the error number, its description, the current step name and the
        ' failing SQL text, so the user can see which statement failed.
        sRetorno = "(" & Err.Number & ")-" & Err.Description & _
                   vbNewLine & _
                   "Processo: " & sDescrOcorrencia & _
                   vbNewLine & _
                   vSQL

        If VB6Methods.MsgBox6(sRetorno & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Continues with the statement after the one that failed. For a failed Execute the
            ' remaining bookkeeping still runs, so the stack is popped and the update moves on to
            ' the next step with that statement skipped.
            Resume Next
        Else
            ' Choosing No returns the error text as the function result instead of the empty
            ' success string.
            fSvcPack558 = sRetorno
            Resume TerminaAqui
        End If

' This acts as a shared subroutine: it runs vSQL, then returns to the label whose number was
' pushed last.
ExecutaAtualizacao:
        ' The same statement text goes to AtualizaPostgres first and is then executed on the open
        ' connection mHdlADO.
        AtualizaPostgres(vSQL)

        mHdlADO.Execute(vSQL)

        ' For class 0, a CREATE TABLE statement has its table name cut out and passed to
        ' sSetPermiteStrNula. ALTER statements make InStr return 0 and skip this block.
        If mClasseBD = 0 Then
            vPos = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos Then
                vPos1 = InStr(vSQL, "(")
                ' The name is the text between the end of the CREATE keyword phrase and the first
                ' parenthesis. Example: a statement "CREATE <c> TABLE WEB_PESSOA_META (…" yields "
                ' WEB_PESSOA_META ", and Trim reduces it to "WEB_PESSOA_META".
                sTabela = Trim(Mid(vSQL, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPos1 - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' Each statement advances the progress by dQtAtual (100 / 3), so the third statement
        ' reports 100.
        iConta = iConta + 1
        vPos = oProg.CR_SetProgresso(sDescrOcorrencia, iConta * dQtAtual)
        VB6Methods.DoEvents6()

        ' An empty stack means control entered this block without a pending return label. Raising
        ' an error sends control to TrataErro rather than to an undefined jump.
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop both removes the label number and selects the jump, so each pushed number is used
        ' once.
        Select Case oPilha.Pop()
            Case 1
                GoTo Pilha1
            Case 2
                GoTo Pilha2
            Case 3
                GoTo Pilha3
        End Select

    End Function

    ''' <summary>
    ''' Runs update 559. These two steps have no existence check, so they execute on every run and
    ''' must be safe to repeat. They use sAlt rather than sInc.
    ''' </summary>
    Public Function fSvcPack559() As String

        Dim vSQL As String
        Dim vPos As Short
        Dim vPos1 As Short
        Dim sTabela As String
        Dim sDescrOcorrencia As String
        Dim sRetorno As String
        Dim iConta As Short
        Dim dQtAtual As Double
        Dim sInc As String
        Dim sFP As String
        Dim sAP As String
        Dim sAlt As String

        Dim oPilha As Stack(Of Integer) = New Stack(Of Integer)()

        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 559"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Two steps, so each is worth 50 percent. Because both always run, the second one reports
        ' 100.
        dQtAtual = 100 / 2
        iConta = 0
        oProg.CR_SetProgresso("Verificação", dQtAtual * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sDescrOcorrencia = "Solicitação Tablespaces"
            SPTablespace.Show(1)

            If gfTSStatus = False Then
                fSvcPack559 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sDescrOcorrencia = "Alterando TPCTTRCT"
        ' The changes to TPCTTRCT and CARACTERISTICA_DETALHE are identical, each setting
        ' cadDenominacao to VARCHAR(100).
        vSQL = "ALTER TABLE TPCTTRCT" & sAlt & sAP
        vSQL = vSQL & "cadDenominacao " & fTpDado(mtVARCHAR, 100, False, 2)
        vSQL = vSQL & sFP
        oPilha.Push(1)
        GoTo ExecutaAtualizacao
Pilha1:

        sDescrOcorrencia = "Alterando CARACTERISTICA_DETALHE"
        vSQL = "ALTER TABLE CARACTERISTICA_DETALHE" & sAlt & sAP
        vSQL = vSQL & "cadDenominacao " & fTpDado(mtVARCHAR, 100, False, 2)
        vSQL = vSQL & sFP
        oPilha.Push(2)
        GoTo ExecutaAtualizacao
Pilha2:

        fSvcPack559 = ""

TerminaAqui:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sRetorno = "(" & Err.Number & ")-" & Err.Description & _
                   vbNewLine & _
                   "Processo: " & sDescrOcorrencia & _
                   vbNewLine & _
                   vSQL

        If VB6Methods.MsgBox6(sRetorno & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack559 = sRetorno
            Resume TerminaAqui
        End If

ExecutaAtualizacao:
        AtualizaPostgres(vSQL)

        mHdlADO.Execute(vSQL)

        If mClasseBD = 0 Then
            vPos = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos Then
                vPos1 = InStr(vSQL, "(")
                sTabela = Trim(Mid(vSQL, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPos1 - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' Counts every executed statement, so with iConta at 2 and dQtAtual at 50 the second
        ' statement reports 100.
        iConta = iConta + 1
        vPos = oProg.CR_SetProgresso(sDescrOcorrencia, iConta * dQtAtual)
        VB6Methods.DoEvents6()

        ' Same guard as in update 558, reached only if the stack holds no return label.
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case oPilha.Pop()
            Case 1
                GoTo Pilha1
            Case 2
                GoTo Pilha2
        End Select

    End Function

    ''' <summary>
    ''' Update 560 adds three columns to HIST_AFASTAMENTO in one ALTER statement, and checks only
    ''' the first of them, hafNomeMedico.
    ''' </summary>
    Public Function fSvcPack560() As String

        Dim vSQL As String
        Dim vPos As Short
        Dim vPos1 As Short
        Dim sTabela As String
        Dim sDescrOcorrencia As String
        Dim sRetorno As String
        Dim iConta As Short
        Dim dQtAtual As Double
        Dim sInc As String
        Dim sFP As String
        Dim sAP As String
        Dim sAlt As String

        Dim oPilha As Stack(Of Integer) = New Stack(Of Integer)()

        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 560"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' A single statement, so one share is the whole 100 percent, and the initial "Verificação"
        ' step already shows it as complete.
        dQtAtual = 100
        iConta = 0
        oProg.CR_SetProgresso("Verificação", dQtAtual * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sDescrOcorrencia = "Solicitação Tablespaces"
            SPTablespace.Show(1)

            If gfTSStatus = False Then
                fSvcPack560 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Because only hafNomeMedico is checked, a table that already has that column skips all
        ' three additions.
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafNomeMedico") Then
            sDescrOcorrencia = "Alterando HIST_AFASTAMENTO"
            vSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            vSQL = vSQL & "hafNomeMedico " & fTpDado(mtVARCHAR, 40, False, 3)
            vSQL = vSQL & "hafNroCRM " & fTpDado(mtVARCHAR, 40, False, 3)
            vSQL = vSQL & "hafNomeClinica " & fTpDado(mtVARCHAR, 250, False, 2)
            vSQL = vSQL & sFP

            oPilha.Push(1)
            GoTo ExecutaAtualizacao
        End If
Pilha1:

        fSvcPack560 = ""
TerminaAqui:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sRetorno = "(" & Err.Number & ")-" & Err.Description & _
                   vbNewLine & _
                   "Processo: " & sDescrOcorrencia & _
                   vbNewLine & _
                   vSQL

        If VB6Methods.MsgBox6(sRetorno & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack560 = sRetorno
            Resume TerminaAqui
        End If

ExecutaAtualizacao:
        AtualizaPostgres(vSQL)

        mHdlADO.Execute(vSQL)

        If mClasseBD = 0 Then
            vPos = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos Then
                vPos1 = InStr(vSQL, "(")
                sTabela = Trim(Mid(vSQL, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPos1 - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iConta = iConta + 1
        vPos = oProg.CR_SetProgresso(sDescrOcorrencia, iConta * dQtAtual)
        VB6Methods.DoEvents6()

        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case oPilha.Pop()
            Case 1
                GoTo Pilha1
        End Select

    End Function

    ''' <summary>
    ''' Update 561 adds columns to CPJ_ADVOGADO, CPJ_JUIZ, CPJ_PROCESSO and FICHAFINANC_HEADER, and
    ''' creates CPJ_VARA. Each newly added column is followed by an UPDATE that fills existing rows,
    ''' so at most ten statements run.
    ''' </summary>
    Public Function fSvcPack561() As String

        'Processos

        Dim vSQL As String
        Dim vPos As Short
        Dim vPos1 As Short
        Dim sTabela As String
        Dim sDescrOcorrencia As String
        Dim sRetorno As String
        Dim iConta As Short
        Dim dQtAtual As Double
        Dim sInc As String
        Dim sFP As String
        Dim sAP As String
        Dim sAlt As String

        Dim oPilha As Stack(Of Integer) = New Stack(Of Integer)()

        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 561"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Ten possible statements at 10 percent each. When some blocks are skipped the bar ends
        ' lower; for example, if CPJ_VARA already exists, nine statements run and the last reports
        ' 90.
        dQtAtual = 100 / 10
        iConta = 0
        oProg.CR_SetProgresso("Verificação", dQtAtual * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sDescrOcorrencia = "Solicitação Tablespaces"
            SPTablespace.Show(1)

            If gfTSStatus = False Then
                fSvcPack561 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The addition and its follow-up UPDATE sit inside the same If block, so the values are
        ' filled in only on the run that creates the column.
        If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Defende") Then
            sDescrOcorrencia = "Alterando CPJ_ADVOGADO"
            vSQL = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
            vSQL = vSQL & "Defende " & fTpDado(3, 0, False, 2)
            vSQL = vSQL & sFP
            oPilha.Push(1)
            GoTo ExecutaAtualizacao
Pilha1:

            ' Sets Defende to 1 on every existing row. The step description stays "Alterando
            ' CPJ_ADVOGADO" because sDescrOcorrencia is not changed here.
            vSQL = "UPDATE CPJ_ADVOGADO SET Defende = 1"
            oPilha.Push(2)
            GoTo ExecutaAtualizacao
        End If
Pilha2:

        ' Same pattern as CPJ_ADVOGADO, with the rows filled in with 0.
        If Not fSeJaExisteColuna("CPJ_JUIZ", "CodigoVara") Then
            sDescrOcorrencia = "Alterando CPJ_JUIZ"
            vSQL = "ALTER TABLE CPJ_JUIZ" & sInc & sAP
            vSQL = vSQL & "CodigoVara " & fTpDado(4, 0, False, 2)
            vSQL = vSQL & sFP
            oPilha.Push(3)
            GoTo ExecutaAtualizacao
Pilha3:

            vSQL = "UPDATE CPJ_JUIZ SET CodigoVara = 0"
            oPilha.Push(4)
            GoTo ExecutaAtualizacao
        End If
Pilha4:

        ' The primary key is CodigoVara, the same column name being added to CPJ_JUIZ and
        ' CPJ_PROCESSO.
        If Not fSeJaExisteTabela("CPJ_VARA") Then
            sDescrOcorrencia = "Criando CPJ_VARA"
            vSQL = "CREATE " & mTableComplemento & " TABLE CPJ_VARA "
            vSQL = vSQL & "("
            vSQL = vSQL & "CodigoVara " & fTpDado(4, 0, True)
            vSQL = vSQL & "Denominacao " & fTpDado(mtVARCHAR, 250, False)
            vSQL = vSQL & "CONSTRAINT PK_CPJ_VARA "
            vSQL = vSQL & "PRIMARY KEY(CodigoVara) "

            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If

            oPilha.Push(5)
            GoTo ExecutaAtualizacao
        End If
Pilha5:

        If Not fSeJaExisteColuna("CPJ_PROCESSO", "CodigoVara") Then
            sDescrOcorrencia = "Alterando CPJ_PROCESSO"
            vSQL = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            vSQL = vSQL & "CodigoVara " & fTpDado(4, 0, False, 2)
            vSQL = vSQL & sFP

            oPilha.Push(6)
            GoTo ExecutaAtualizacao
Pilha6:

            ' Fills existing CPJ_PROCESSO rows with 0 before the VaraJunta change, which reuses
            ' the same return chain.
            vSQL = "UPDATE CPJ_PROCESSO SET CodigoVara = 0"

            oPilha.Push(7)
            GoTo ExecutaAtualizacao
Pilha7:

            ' VaraJunta is changed with sAlt only on the run that adds CodigoVara. Databases
            ' that already have CodigoVara skip this statement.
            vSQL = "ALTER TABLE CPJ_PROCESSO" & sAlt & sAP
            vSQL = vSQL & "VaraJunta " & fTpDado(mtVARCHAR, 250, False, 2)
            vSQL = vSQL & sFP

            oPilha.Push(8)
            GoTo ExecutaAtualizacao
        End If
Pilha8:

        ' Only fihUltSituacao is checked, yet the same ALTER also adds fihProcMeioMagto, so both
        ' are added together or not at all.
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihUltSituacao") Then
            sDescrOcorrencia = "Alterando FICHAFINANC_HEADER"
            vSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            vSQL = vSQL & "fihUltSituacao " & fTpDado(mtVARCHAR, 2, False)
            vSQL = vSQL & "fihProcMeioMagto " & fTpDado(3, 0, False, 2)
            vSQL = vSQL & sFP

            oPilha.Push(9)
            GoTo ExecutaAtualizacao
Pilha9:

            ' Sets fihProcMeioMagto to 0 on rows that existed before the column was added.
            vSQL = "UPDATE FICHAFINANC_HEADER SET fihProcMeioMagto = 0"
            oPilha.Push(10)
            GoTo ExecutaAtualizacao
        End If
Pilha10:

        ' Labels Pilha1 to Pilha10 are reached both by skipping a block and by returning from
        ' ExecutaAtualizacao, so reaching this point means every step has been handled.
        fSvcPack561 = ""
TerminaAqui:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sRetorno = "(" & Err.Number & ")-" & Err.Description & _
                   vbNewLine & _
                   "Processo: " & sDescrOcorrencia & _
                   vbNewLine & _
                   vSQL

        If VB6Methods.MsgBox6(sRetorno & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack561 = sRetorno
            Resume TerminaAqui
        End If

ExecutaAtualizacao:
        AtualizaPostgres(vSQL)

        mHdlADO.Execute(vSQL)

        If mClasseBD = 0 Then
            vPos = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos Then
                vPos1 = InStr(vSQL, "(")
                sTabela = Trim(Mid(vSQL, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPos1 - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iConta = iConta + 1
        vPos = oProg.CR_SetProgresso(sDescrOcorrencia, iConta * dQtAtual)
        VB6Methods.DoEvents6()

        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Return labels inside an If block, such as Pilha1 or Pilha6, lead straight into that
        ' block's follow-up statement, while labels after End If continue with the next check.
        Select Case oPilha.Pop()
            Case 1
                GoTo Pilha1
            Case 2
                GoTo Pilha2
            Case 3
                GoTo Pilha3
            Case 4
                GoTo Pilha4
            Case 5
                GoTo Pilha5
            Case 6
                GoTo Pilha6
            Case 7
                GoTo Pilha7
            Case 8
                GoTo Pilha8
            Case 9
                GoTo Pilha9
            Case 10
                GoTo Pilha10
        End Select

    End Function

End Module
