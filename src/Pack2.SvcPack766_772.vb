' Two database update steps share the progress window oProg and the ADO connection mHdlADO.
' fSvcPack772 copies pffCodSindicato and pesTipoPessoa values into still-unset columns of
' CPA_OCORRENCIA_PONTO and CPA_IMAGEM_PONTO. fSvcPack766 adds a column to each of eleven tables
' that exist but lack it, then calls fSvcPack767 and fSvcPack770 in turn. When database class 1
' has no tablespace names set, both ask for them first. Both return an empty string on success or
' an error text otherwise, and both call oProg.CR_Termina on every exit path, including the early
' tablespace exit.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Returns "" when it finishes, "Tablespaces não informadas!" when the tablespace form is not
    ''' confirmed, or the error text when the user stops after a failure.
    ''' </summary>
    Public Function fSvcPack772() As String
        Const cModulo = "fSvcPack772"

        ' Any failure jumps to TrataErro, which lets the user either continue with the next
        ' statement or abort.
        On Error GoTo TrataErro

        Dim sSQL As String = ""
        Dim iPosIni As Short
        Dim iPosFim As Short
        Dim sTabela As String = ""
        Dim sNomeTabela As String = ""
        Dim sMsg As String = ""
        Dim iProcessoAtual As Short

        Dim dProgFator As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim rsTmp As Recordset

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 772"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' There is only one step here, so dProgFator * (0 + 1) sets the bar to 100 during
        ' "Verificação".
        dProgFator = 100
        iProcessoAtual = 0

        oProg.CR_SetProgresso("Verificação", dProgFator * (0 + 1))
        VB6Methods.DoEvents6()

        ' Only database class 1 needs tablespace names, and the form opens only if either name is
        ' blank. Show(1, ...) opens it modally, so gfTSStatus is read after it closes. False ends
        ' the function before any table is touched.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack772 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

       InicializaVariaveis(sAlt, sInc, sAP, sFP)  'Zera variáveis

        ' The whole block depends on the Sindicato column existing, so the TpPessoa update below
        ' is skipped too when that column is absent.
        If fSeJaExisteColuna("CPA_OCORRENCIA_PONTO", "Sindicato") Then

            sTabela = "Atualizando CPA_OCORRENCIA_PONTO"

            ' The inner joins on CodPessoa return only persons with rows in all four tables. A
            ' person matched by several joined rows comes back several times, and later repeats
            ' only reach rows that are still unset.
            sSQL = "select CodPessoa, pffCodSindicato, pesTipoPessoa from CPA_PESSOA, MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_PESS "
            sSQL = sSQL & " Where CodPessoa = mteCodPessoa"
            sSQL = sSQL & " and CodPessoa = pffCodPessoa "
            sSQL = sSQL & " and CodPessoa = pesCodPessoa "

            rsTmp = mHdlADO.Execute(sSQL, , 0)
            If Not rsTmp.EOF Then
                Do While Not rsTmp.EOF
                    ' Appending "" turns the field into a string before Replace doubles each
                    ' single quote, so O'Neil becomes the literal 'O''Neil'. CodPessoa is
                    ' concatenated without quotes and must therefore be numeric.
                    sSQL = "update CPA_OCORRENCIA_PONTO set Sindicato = '" & Replace(rsTmp.Fields("pffCodSindicato").Value & "", "'", "''") & "'"
                    sSQL = sSQL & " Where CodPessoa = " & rsTmp.Fields("CodPessoa").Value
                    ' Class 1 counts only NULL as unset. The other classes also count an empty
                    ' string as unset. Either way, a non-empty value already in the column is
                    ' never overwritten.
                    If mClasseBD = 1 Then
                        sSQL = sSQL & " and sindicato is null"
                    Else
                        sSQL = sSQL & " and (sindicato is null or sindicato='')"
                    End If
                    mHdlADO.Execute(sSQL)
                    sSQL = "update CPA_OCORRENCIA_PONTO set TpPessoa = '" & Replace(rsTmp.Fields("pesTipoPessoa").Value & "", "'", "''") & "'"
                    sSQL = sSQL & " Where CodPessoa = " & rsTmp.Fields("CodPessoa").Value
                    If mClasseBD = 1 Then
                        sSQL = sSQL & " and TpPessoa is null"
                    Else
                        sSQL = sSQL & " and (TpPessoa is null or TpPessoa='')"
                    End If
                    mHdlADO.Execute(sSQL)

                    rsTmp.MoveNext()
                Loop
            End If
            rsTmp.Close()

        End If


        ' Same person query as above, but only Sindicato is filled in CPA_IMAGEM_PONTO. TpPessoa
        ' is left as it is in this table.
        If fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Sindicato") Then

            sTabela = "Atualizando CPA_IMAGEM_PONTO"

            sSQL = "select CodPessoa, pffCodSindicato, pesTipoPessoa  from CPA_PESSOA, MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_PESS "
            sSQL = sSQL & " Where CodPessoa = mteCodPessoa"
            sSQL = sSQL & " and CodPessoa = pffCodPessoa "
            sSQL = sSQL & " and CodPessoa = pesCodPessoa "

            rsTmp = mHdlADO.Execute(sSQL, , 0)
            If Not rsTmp.EOF Then
                Do While Not rsTmp.EOF
                    sSQL = "update CPA_IMAGEM_PONTO set Sindicato = '" & Replace(rsTmp.Fields("pffCodSindicato").Value & "", "'", "''") & "'"
                    sSQL = sSQL & " Where CodPessoa = " & rsTmp.Fields("CodPessoa").Value
                    If mClasseBD = 1 Then
                        sSQL = sSQL & " and sindicato is null"
                    Else
                        sSQL = sSQL & " and (sindicato is null or sindicato='')"
                    End If
                    mHdlADO.Execute(sSQL)

                    rsTmp.MoveNext()
                Loop
            End If
            rsTmp.Close()

        End If


        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack772 = ""
Done:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message holds the error number, description, current step (sTabela) and the last SQL
        ' built. Yes resumes at the statement after the failing one, so a failed UPDATE moves on
        ' to the next. No returns the message and goes to Done to close the progress window.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTabela & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack772 = sMsg

        Resume Done
    End Function

    ''' <summary>
    ''' Returns "" when every step succeeds, including fSvcPack767 and fSvcPack770. Otherwise it
    ''' returns the first non-empty message from the tablespace check, an error the user chose not
    ''' to continue past, or one of those chained calls.
    ''' </summary>
    Public Function fSvcPack766() As String

        Const cModulo = "fSvcPack766"
        ' Emulates a subroutine return. Each block pushes its own number before GoTo Continua, and
        ' Continua pops it to jump to the following block. Because each push is paired with one
        ' pop, the stack never holds more than one entry.
        Dim pilhaRetorno As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQL As String = ""
        Dim iPosIni As Short
        Dim iPosFim As Short
        Dim sTabela As String = ""
        Dim sNomeTabela As String = ""
        Dim sMsg As String = ""
        Dim iProcessoAtual As Short

        Dim dProgFator As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 766"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Eleven blocks can each run one ALTER, so the progress value rises about 9.09 per
        ' statement executed.
        dProgFator = 100 / 11
        iProcessoAtual = 0

        oProg.CR_SetProgresso("Verificação", dProgFator * (0 + 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack766 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

       ' The sInc, sAP and sFP fragments passed here become the text around the column definition
       ' in every ALTER TABLE below.
       InicializaVariaveis(sAlt, sInc, sAP, sFP) 'Zera variáveis

        ' Each block acts only when its table exists and the column is missing, so a rerun skips
        ' tables already altered. A block with nothing to do falls straight through to the next
        ' label, bypassing Continua and leaving the progress bar unchanged.
        If fSeJaExisteTabela("ESO_S1200_REMUN") Then
            If Not (fSeJaExisteColuna("ESO_S1200_REMUN", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1200_REMUN"
                sSQL = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                ' 1 means "resume at ESO_S1202_RMRPPS". Each later block pushes its position in
                ' the sequence the same way.
                pilhaRetorno.Push(1)
                GoTo Continua
            End If
        End If

ESO_S1202_RMRPPS:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS") Then
            If Not (fSeJaExisteColuna("ESO_S1202_RMRPPS", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1202_RMRPPS"
                sSQL = "ALTER TABLE ESO_S1202_RMRPPS" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(2)
                GoTo Continua
            End If
        End If

ESO_S1207_BEN_PREV:
        If fSeJaExisteTabela("ESO_S1207_BEN_PREV") Then
            If Not (fSeJaExisteColuna("ESO_S1207_BEN_PREV", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1207_BEN_PREV"
                sSQL = "ALTER TABLE ESO_S1207_BEN_PREV" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(3)
                GoTo Continua
            End If
        End If

ESO_S1210_PAGTO_REND_TRAB:
        If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
            If Not (fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1210_PAGTO_REND_TRAB"
                sSQL = "ALTER TABLE ESO_S1210_PAGTO_REND_TRAB" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(4)
                GoTo Continua
            End If
        End If

ESO_S1250_MENSAL_AQS_PRODUCAO:
        If fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then
            If Not (fSeJaExisteColuna("ESO_S1250_MENSAL_AQS_PRODUCAO", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1250_MENSAL_AQS_PRODUCAO"
                sSQL = "ALTER TABLE ESO_S1250_MENSAL_AQS_PRODUCAO" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(5)
                GoTo Continua
            End If
        End If

ESO_S1260_MENSAL_COM_PRODUCAO:
        If fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            If Not (fSeJaExisteColuna("ESO_S1260_MENSAL_COM_PRODUCAO", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1260_MENSAL_COM_PRODUCAO"
                sSQL = "ALTER TABLE ESO_S1260_MENSAL_COM_PRODUCAO" &
                    sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(6)
                GoTo Continua
            End If
        End If

ESO_S1270_CAD_TRAB_AVUL_NP:
        If fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then
            If Not (fSeJaExisteColuna("ESO_S1270_CAD_TRAB_AVUL_NP", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1270_CAD_TRAB_AVUL_NP"
                sSQL = "ALTER TABLE ESO_S1270_CAD_TRAB_AVUL_NP" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(7)
                GoTo Continua
            End If
        End If

ESO_S1280_INFO_COMPL_PERIODIC:
        If fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then
            If Not (fSeJaExisteColuna("ESO_S1280_INFO_COMPL_PERIODIC", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S1280_INFO_COMPL_PERIODIC"
                sSQL = "ALTER TABLE ESO_S1280_INFO_COMPL_PERIODIC" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(8)
                GoTo Continua
            End If
        End If

ESO_S2299_REMUN:
        If fSeJaExisteTabela("ESO_S2299_REMUN") Then
            If Not (fSeJaExisteColuna("ESO_S2299_REMUN", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S2299_REMUN"
                sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(9)
                GoTo Continua
            End If
        End If

ESO_S2399_REMUN:
        If fSeJaExisteTabela("ESO_S2399_REMUN") Then
            If Not (fSeJaExisteColuna("ESO_S2399_REMUN", "UltEvtCompet")) Then
                sTabela = "Alterando ESO_S2399_REMUN"
                sSQL = "ALTER TABLE ESO_S2399_REMUN" & sInc & sAP
                sSQL = sSQL & "UltEvtCompet " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(10)
                GoTo Continua
            End If
        End If

' The last block adds ChaveCript rather than UltEvtCompet, with different fTpDado arguments.
' Pushing 11 makes Continua go on to Finaliza.
ESO_CERTIFICADO_DIGITAL:
        If fSeJaExisteTabela("ESO_CERTIFICADO_DIGITAL") Then
            If Not (fSeJaExisteColuna("ESO_CERTIFICADO_DIGITAL", "ChaveCript")) Then
                sTabela = "Alterando ESO_CERTIFICADO_DIGITAL"
                sSQL = "ALTER TABLE ESO_CERTIFICADO_DIGITAL" & sInc & sAP
                sSQL = sSQL & "ChaveCript " & fTpDado(10, 250, False, 4)
                sSQL = sSQL & sFP
                pilhaRetorno.Push(11)
                GoTo Continua
            End If
        End If

' Reached by falling through after the last block or by popping 11. fSvcPack770 runs only when
' fSvcPack767 returned "". Any non-empty result is returned as is and skips the final "Setando
' Versão" progress.
Finaliza:
        fSvcPack766 = fSvcPack767()
        If fSvcPack766 = "" Then fSvcPack766 = fSvcPack770()
        If fSvcPack766 <> "" Then GoTo Done

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack766 = ""
Done:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' If the user answers Yes after a failure inside Continua, Resume Next stays in Continua,
        ' so the pop still runs and the chain moves on to the next table. Resume Done is needed
        ' because Continua follows this handler in the text and must only be entered through GoTo.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTabela & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack766 = sMsg

        Resume Done

Continua:
        ' AtualizaPostgres receives each statement before mHdlADO runs it.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        ' For class 0 only, a CREATE ... TABLE statement has its table name cut out and passed to
        ' sSetPermiteStrNula. The name is taken from the characters between the end of the keyword
        ' and the first "(", then trimmed. With the keyword at position 1, keyword length k and
        ' "(" at position p, Mid takes p - 1 - k characters starting at k + 1.
        If mClasseBD = 0 Then
            iPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' The progress value grows by dProgFator (100 / 11) per executed statement, so it stays
        ' within 100.
        iProcessoAtual = iProcessoAtual + 1
        iPosIni = oProg.CR_SetProgresso(sTabela, iProcessoAtual * dProgFator)
        VB6Methods.DoEvents6()

        ' An empty stack has no return target. Raising error 3 sends control to TrataErro instead
        ' of popping.
        If pilhaRetorno.Count = 0 Then Err.Raise(3)
        ' A popped n jumps to the block after block n. For example, 3 (pushed by
        ' ESO_S1207_BEN_PREV) continues at ESO_S1210_PAGTO_REND_TRAB, and 11 goes to Finaliza.
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo ESO_S1202_RMRPPS
            Case 2
                GoTo ESO_S1207_BEN_PREV
            Case 3
                GoTo ESO_S1210_PAGTO_REND_TRAB
            Case 4
                GoTo ESO_S1250_MENSAL_AQS_PRODUCAO
            Case 5
                GoTo ESO_S1260_MENSAL_COM_PRODUCAO
            Case 6
                GoTo ESO_S1270_CAD_TRAB_AVUL_NP
            Case 7
                GoTo ESO_S1280_INFO_COMPL_PERIODIC
            Case 8
                GoTo ESO_S2299_REMUN
            Case 9
                GoTo ESO_S2399_REMUN
            Case 10
                GoTo ESO_CERTIFICADO_DIGITAL
            Case 11
                GoTo Finaliza
        End Select

    End Function

End Module
