' Brings a set of database tables up to a new column layout by adding missing columns and
' redefining two existing ones, then runs the neighbouring updates fSvcPack786 and fSvcPack788.
' Each block checks the catalogue, builds one ALTER TABLE statement from shared clause strings,
' pushes its own number onto a stack and jumps to a single executor. The executor runs the
' statement, advances the progress window and pops that number to jump to the following block.
' Blocks therefore run strictly in order, and each sends at most one statement. Runtime errors go
' to a handler that shows the failed statement and lets the user continue or stop.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VB = Microsoft.VisualBasic
Partial Module Pack2
    ''' <summary>
    ''' Returns an empty string when every statement and both chained updates succeed. Otherwise it
    ''' returns the tablespace refusal text, the message from a chained update, or the error text
    ''' the user chose not to continue past.
    ''' </summary>
    Public Function fSvcPack787() As String

        ' Holds return addresses for the shared executor. Each block pushes its own number just
        ' before jumping there, and the executor pops it to learn which label comes next, so the
        ' stack holds at most one entry at a time.
        Dim vProx As New Stack(Of Integer)

        ' From here on, any runtime error lands in Erro_Atualiza_SvcPack787, including the one the
        ' executor raises itself.
        On Error GoTo Erro_Atualiza_SvcPack787

        Dim nPosicao2 As Short
        Dim ProcessoEmExecucao As String = "", sAP As String = "", NomeTabela As String = ""
        ' Sql starts empty so the error message can include it even if a failure happens before
        ' any statement is built.
        Dim nPos As Short, Sql As String = "", Msg As String = ""
        Dim sAlt As String = "", sInc As String = "", sFP As String = ""

        ' The progress window is configured before the first progress report below.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 787"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress is reported as a step count times percAtu (100 / 15). The check reports one
        ' step, and after the 15th statement the value is 100.
        Dim percAtu As Double = 100 / 15
        Dim nCont As Short = 0
        '................................................
        oProg.CR_SetProgresso("Verificação", percAtu * 1)
        DoEvents6()

        '@A01
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' The user is asked for tablespaces through a modal form only when mClasseBD is 1 and
            ' either name is still empty. If gfTSStatus comes back false, no statement runs and
            ' the function leaves with the refusal text.
            ProcessoEmExecucao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If (Not gfTSStatus) Then
                fSvcPack787 = "Tablespaces não informadas!"
                GoTo Sair_Atualiza_SvcPack787
            End If
        End If

        '@195 - c
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Every statement is assembled from the table name, then sInc to add or sAlt to redefine,
        ' then sAP, the column list and sFP, with the clause strings coming from
        ' InicializaVariaveis. A block is skipped when its marker column already exists, so a
        ' rerun only issues the statements whose marker is still missing.
        If Not fSeJaExisteColuna("ESO_S1070_TAB_PROCESSO", "observacao") Then
            ProcessoEmExecucao = "Alterando ESO_S1070_TAB_PROCESSO"
            Sql = "ALTER TABLE ESO_S1070_TAB_PROCESSO" & sInc & sAP
            ' In every column list, the fourth argument of fTpDado is 2 for a sole column, 3 for
            ' each column before the last and 4 for the last one. A column added to a list must
            ' follow this pattern.
            Sql = Sql & "observacao " & fTpDado(10, 255, False, 2)
            Sql = Sql & sFP
            ' The number pushed names the label to resume at: block 1 pushes 1, so the executor
            ' returns to Prox787_1.
            vProx.Push(1)
            GoTo proximaAlteracao787
        End If
Prox787_1:
        ' Only infComplCodCBO is checked, yet three columns are added. If that one column exists,
        ' the other two are not added either.
        If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC", "infComplCodCBO") Then
            ProcessoEmExecucao = "Alterando ESO_S1200_REMUN_REC"
            Sql = "ALTER TABLE ESO_S1200_REMUN_REC" & sInc & sAP
            Sql = Sql & "infComplCodCBO " & fTpDado(10, 10, False, 3)
            Sql = Sql & "infComplNatAtividade " & fTpDado(3, 0, False, 3)
            Sql = Sql & "infComplQtdDiasTrab " & fTpDado(3, 0, False, 4)
            Sql = Sql & sFP
            vProx.Push(2)
            GoTo proximaAlteracao787
        End If
Prox787_2:
        If Not fSeJaExisteColuna("ESO_S1200_REMUN", "infQtdDiasTrabInterm") Then
            ProcessoEmExecucao = "Alterando ESO_S1200_REMUN"
            Sql = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
            Sql = Sql & "infQtdDiasTrabInterm " & fTpDado(3, 0, False, 2)
            Sql = Sql & sFP
            vProx.Push(3)
            GoTo proximaAlteracao787
        End If
Prox787_3:
        ' A table that may be absent is checked first. When ESO_S1200_REMUN_REC_ITENS does not
        ' exist, the block is skipped without error and control falls through to Prox787_4.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") Then
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS", "codCateg") Then
                ProcessoEmExecucao = "Alterando ESO_S1200_REMUN_REC_ITENS"
                Sql = "ALTER TABLE ESO_S1200_REMUN_REC_ITENS" & sInc & sAP
                Sql = Sql & "codCateg " & fTpDado(10, 3, False, 3)
                Sql = Sql & "indSimples " & fTpDado(3, 0, False, 3)
                Sql = Sql & "grauExp " & fTpDado(3, 0, False, 3)
                Sql = Sql & "codConv0 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv1 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv2 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv3 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv4 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv5 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv6 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv7 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv8 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv9 " & fTpDado(10, 30, False, 4)
                Sql = Sql & sFP
                vProx.Push(4)
                GoTo proximaAlteracao787
            End If
        End If
Prox787_4:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS_PA") Then
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS_PA", "codCateg") Then
                ProcessoEmExecucao = "Alterando ESO_S1200_REMUN_REC_ITENS_PA"
                Sql = "ALTER TABLE ESO_S1200_REMUN_REC_ITENS_PA" & sInc & sAP
                Sql = Sql & "codCateg " & fTpDado(10, 3, False, 3)
                Sql = Sql & "indSimples " & fTpDado(3, 0, False, 3)
                Sql = Sql & "grauExp " & fTpDado(3, 0, False, 3)
                Sql = Sql & "codConv0 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv1 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv2 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv3 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv4 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv5 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv6 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv7 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv8 " & fTpDado(10, 30, False, 3)
                Sql = Sql & "codConv9 " & fTpDado(10, 30, False, 4)
                Sql = Sql & sFP
                vProx.Push(5)
                GoTo proximaAlteracao787
            End If
        End If
Prox787_5:
        ' The same dtPrevPgto column is added to two tables in separate blocks, and each block
        ' checks only its own table.
        If Not fSeJaExisteColuna("ESO_S2260_CONVTRABINTERM", "dtPrevPgto") Then
            ProcessoEmExecucao = "Alterando ESO_S2260_CONVTRABINTERM"
            Sql = "ALTER TABLE ESO_S2260_CONVTRABINTERM" & sInc & sAP
            Sql = Sql & "dtPrevPgto " & fTpDado(8, 0, False, 2)
            Sql = Sql & sFP
            vProx.Push(6)
            GoTo proximaAlteracao787
        End If
Prox787_6:
        If Not fSeJaExisteColuna("RGL_HIST_CONV_INTERM", "dtPrevPgto") Then
            ProcessoEmExecucao = "Alterando RGL_HIST_CONV_INTERM"
            Sql = "ALTER TABLE RGL_HIST_CONV_INTERM" & sInc & sAP
            Sql = Sql & "dtPrevPgto " & fTpDado(8, 0, False, 2)
            Sql = Sql & sFP
            vProx.Push(7)
            GoTo proximaAlteracao787
        End If
Prox787_7:
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "infQtdDiasTrabInterm") Then
            ProcessoEmExecucao = "Alterando ESO_S2299_REMUN"
            Sql = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            Sql = Sql & "infQtdDiasTrabInterm " & fTpDado(3, 0, False, 3)
            Sql = Sql & "Observacao0 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao1 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao2 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao3 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao4 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao5 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao6 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao7 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao8 " & fTpDado(10, 250, False, 3)
            Sql = Sql & "Observacao9 " & fTpDado(10, 250, False, 4)
            Sql = Sql & sFP
            vProx.Push(8)
            GoTo proximaAlteracao787
        End If
Prox787_8:
        ' Two blocks alter ESO_S2299_REMUN, each keyed on a different column, so one can run while
        ' the other is skipped. Each sends its own statement and counts as its own step.
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "insConsig0") Then
            ProcessoEmExecucao = "Alterando ESO_S2299_REMUN"
            Sql = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            Sql = Sql & "insConsig0 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr0 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig1 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr1 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig2 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr2 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig3 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr3 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig4 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr4 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig5 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr5 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig6 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr6 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "insConsig7 " & fTpDado(10, 10, False, 3)
            Sql = Sql & "nrContr7 " & fTpDado(10, 60, False, 4)
            Sql = Sql & sFP
            vProx.Push(9)
            GoTo proximaAlteracao787
        End If
Prox787_9:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS") Then
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_ITENS", "codCateg") Then
                ProcessoEmExecucao = "Alterando ESO_S2299_REMUN_REC_ITENS"
                Sql = "ALTER TABLE ESO_S2299_REMUN_REC_ITENS" & sInc & sAP
                Sql = Sql & "codCateg " & fTpDado(10, 3, False, 3)
                Sql = Sql & "indSimples " & fTpDado(3, 0, False, 3)
                Sql = Sql & "grauExp " & fTpDado(3, 0, False, 4)
                Sql = Sql & sFP
                vProx.Push(10)
                GoTo proximaAlteracao787
            End If
        End If
Prox787_10:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS_PA") Then
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_ITENS_PA", "codCateg") Then
                ProcessoEmExecucao = "Alterando ESO_S2299_REMUN_REC_ITENS_PA"
                Sql = "ALTER TABLE ESO_S2299_REMUN_REC_ITENS_PA" & sInc & sAP
                Sql = Sql & "codCateg " & fTpDado(10, 3, False, 3)
                Sql = Sql & "indSimples " & fTpDado(3, 0, False, 3)
                Sql = Sql & "grauExp " & fTpDado(3, 0, False, 4)
                Sql = Sql & sFP
                vProx.Push(11)
                GoTo proximaAlteracao787
            End If
        End If
Prox787_11:
        If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC", "ProcCSnrProcJud") Then
            ProcessoEmExecucao = "Alterando ESO_S2299_REMUN_REC"
            Sql = "ALTER TABLE ESO_S2299_REMUN_REC" & sInc & sAP
            Sql = Sql & "procCSnrProcJud " & fTpDado(10, 50, False, 2)
            Sql = Sql & sFP
            vProx.Push(12)
            GoTo proximaAlteracao787
        End If
Prox787_12:
        ' All fifteen columns in this block are added or skipped together, keyed on
        ' rscConsIdConsig1 alone.
        If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscConsIdConsig1") Then
            ProcessoEmExecucao = "Alterando SELECAO_RESCISAO"
            Sql = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            Sql = Sql & "rscConsIdConsig1 " & fTpDado(10, 1, False, 3)
            Sql = Sql & "rscConsInsConsig1 " & fTpDado(10, 15, False, 3)
            Sql = Sql & "rscConsNrContr1 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "rscConsIdConsig2 " & fTpDado(10, 1, False, 3)
            Sql = Sql & "rscConsInsConsig2 " & fTpDado(10, 15, False, 3)
            Sql = Sql & "rscConsNrContr2 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "rscConsIdConsig3 " & fTpDado(10, 1, False, 3)
            Sql = Sql & "rscConsInsConsig3 " & fTpDado(10, 15, False, 3)
            Sql = Sql & "rscConsNrContr3 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "rscConsIdConsig4 " & fTpDado(10, 1, False, 3)
            Sql = Sql & "rscConsInsConsig4 " & fTpDado(10, 15, False, 3)
            Sql = Sql & "rscConsNrContr4 " & fTpDado(10, 60, False, 3)
            Sql = Sql & "rscConsIdConsig5 " & fTpDado(10, 1, False, 3)
            Sql = Sql & "rscConsInsConsig5 " & fTpDado(10, 15, False, 3)
            Sql = Sql & "rscConsNrContr5 " & fTpDado(10, 60, False, 4)
            Sql = Sql & sFP
            vProx.Push(13)
            GoTo proximaAlteracao787
        End If
Prox787_13:
        ' The last two blocks run only when the column already exists. They use sAlt
        ' instead of sInc to redefine it rather than add it.
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscConsNrContr") Then
            ProcessoEmExecucao = "Alterando SELECAO_RESCISAO"
            Sql = "ALTER TABLE SELECAO_RESCISAO" & sAlt & sAP
            Sql = Sql & "rscConsNrContr " & fTpDado(10, 60, False, 2)
            Sql = Sql & sFP
            vProx.Push(14)
            GoTo proximaAlteracao787
        End If
Prox787_14:
        ' Unlike the others, this last block has no GoTo. When codCnesAlt exists, it pushes 15 and
        ' falls straight into proximaAlteracao787, and the executor's Case 15 then jumps to L_787.
        ' When the column is absent, control goes to L_787 directly.
        If fSeJaExisteColuna("CAD_CNES", "codCnesAlt") Then
            ProcessoEmExecucao = "Alterando CAD_CNES"
            Sql = "ALTER TABLE CAD_CNES" & sAlt & sAP
            Sql = Sql & "codCnesAlt " & fTpDado(10, 10, False, 2)
            Sql = Sql & sFP
            vProx.Push(15)
        Else
            GoTo L_787
        End If
        '.............................................................
proximaAlteracao787:   '@A01
        ' All blocks arrive here and are sent on to the executor placed after the error handler,
        ' which keeps normal flow from falling into the handler.
        GoTo Pos_Proxima_Alteracao787
        '.............................................................

L_787:
        ' A message returned by either neighbouring step ends this step with it. This step reports
        ' success once both have returned "".
        fSvcPack787 = fSvcPack786()
        If fSvcPack787 = "" Then fSvcPack787 = fSvcPack788()
        If fSvcPack787 <> "" Then GoTo sair_fSvcPack787

        fSvcPack787 = ""
sair_fSvcPack787:
        ' The progress window is closed on success, when a chained update returns a message, and
        ' when the user stops after an error.
        oProg.CR_Termina()
        Exit Function

Erro_Atualiza_SvcPack787:
        ' The message carries the error number and text, the block being run and the statement
        ' text. The statement text is empty if the failure came before any statement was built.
        Msg = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                   & "Processo: " & ProcessoEmExecucao & vbNewLine _
                   & Sql
        ' Yes resumes at the statement after the one that failed. If mHdlADO.Execute failed, the
        ' step is still counted and the executor goes on to the next block.
        If MsgBox6(Msg & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' No ends the update: the message becomes the return value and the progress window is
        ' closed.
        fSvcPack787 = Msg
        Resume sair_fSvcPack787
Pos_Proxima_Alteracao787:   '@A01
        ' Each statement is passed to AtualizaPostgres before being executed through mHdlADO, in
        ' that order.
        AtualizaPostgres(Sql)
        mHdlADO.Execute(Sql)
        If mClasseBD = 0 Then
            ' When mClasseBD is 0 and the statement creates a table, the table name is taken as
            ' the trimmed text between the end of the CREATE ... TABLE phrase and the first
            ' opening parenthesis, and it is passed to sSetPermiteStrNula. InStr returns 0 when
            ' the phrase is absent, which skips the branch.
            nPos = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
            If nPos Then
                nPosicao2 = InStr(Sql, "(")
                NomeTabela = Trim(Mid(Sql, nPos + Len("CREATE " & mTableComplemento & " TABLE"), nPosicao2 - nPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(NomeTabela)
            End If
        End If

        ' Progress counts only the statements actually run. With 15 steps, percAtu is about 6.67,
        ' so if only three blocks run, the bar ends at 20 rather than 100.
        nCont = nCont + 1
        ' nPos is reused here only to hold the return value of CR_SetProgresso.
        nPos = oProg.CR_SetProgresso(ProcessoEmExecucao, nCont * percAtu)

        DoEvents6()

        ' An empty stack here means no block pushed a return number. Err.Raise(3) sends that case
        ' to the error handler instead of letting it fall through the Select.
        If vProx.Count = 0 Then Err.Raise(3) ' erro!
        Select Case vProx.Pop
            Case 1 : GoTo Prox787_1
            Case 2 : GoTo Prox787_2
            Case 3 : GoTo Prox787_3
            Case 4 : GoTo Prox787_4
            Case 5 : GoTo Prox787_5
            Case 6 : GoTo Prox787_6
            Case 7 : GoTo Prox787_7
            Case 8 : GoTo Prox787_8
            Case 9 : GoTo Prox787_9
            Case 10 : GoTo Prox787_10
            Case 11 : GoTo Prox787_11
            Case 12 : GoTo Prox787_12
            Case 13 : GoTo Prox787_13
            Case 14 : GoTo Prox787_14
            ' Case 15 ends the chain of blocks and moves on to the neighbouring updates.
            Case 15 : GoTo L_787
        End Select
' This is reached only from the tablespace refusal; it closes the progress window and returns
' the text set there.
Sair_Atualiza_SvcPack787:
        oProg.CR_Termina()
        Exit Function
    End Function
End Module
