' Empties the rows of a fixed list of 100 ESO_ tables during update 750 and reports progress in
' the shared CRRotinas.oProg window. fSvcPack750 sets up the window and, on a database of class 1,
' first makes sure both tablespace names are known. It then walks the list and sends a DELETE for
' each table that exists through Executa, which runs the statement, counts it and moves the bar.
' Errors from any step, Executa included, land in one handler that lets the user skip the failing
' statement or stop. The function returns an empty string on success and a message otherwise;
' every exit closes the window with CR_Termina.
Imports VBLibrary

Partial Module Pack2

    Public Function fSvcPack750() As String

        Dim SqlRetorno As New Stack(Of Integer)
        Dim Sql As String = "", sProcesso As String = ""
        Dim ScriptUp As String = "", Cont As Short, Perc As Double
        Dim sAlt As String = "", sInc As String = "", sAP As String = "", sFP As String = ""
        Dim i As Integer, sTabela As String = ""

        On Error GoTo TrataErro

        ' The window is configured before the first CR_SetProgresso call so the title and flags
        ' are in place when progress starts.
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 750"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' One step per listed table, so the 100 tables of the loop below fill the bar.
        Perc = 100 / 100
        Cont = 0

        ' The first step shows CShort(1 * 1) = 1 and does not touch Cont, so the loop's first
        ' counted table also shows 1.
        CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(Perc * 1))
        VB6Methods.DoEvents6()

        '--> Tablespaces
        If (CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "")) Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' Ending here bypasses Sair, so the window is closed explicitly before leaving with
            ' the message.
            If (CRRotinas.gfTSStatus = False) Then
                fSvcPack750 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The order of the chain below is the order in which the DELETEs run.
        For i = 1 To 100

            If (i = 1) Then
                sTabela = "ESO_ACID_TRAB_AG_CAUSADOR"
            ElseIf (i = 2) Then
                sTabela = "ESO_ACID_TRAB_PART_ATINGIDA"
            ElseIf (i = 3) Then
                sTabela = "ESO_ACID_TRABALHO"
            ElseIf (i = 4) Then
                sTabela = "ESO_AFAST_TEMPORARIO"
            ElseIf (i = 5) Then
                sTabela = "ESO_AVISO_PREVIO"
            ElseIf (i = 6) Then
                sTabela = "ESO_CAD_TRABALHADOR"
            ElseIf (i = 7) Then
                sTabela = "ESO_CAD_TRABALHADOR_DEP"
            ElseIf (i = 8) Then
                sTabela = "ESO_COND_AMB_TRAB"
            ElseIf (i = 9) Then
                sTabela = "ESO_COND_AMB_TRAB_ATIV"
            ElseIf (i = 10) Then
                sTabela = "ESO_COND_AMB_TRAB_EPI"
            ElseIf (i = 11) Then
                sTabela = "ESO_COND_AMB_TRAB_RESP"
            ElseIf (i = 12) Then
                sTabela = "ESO_COND_AMB_TRAB_RISCO"
            ElseIf (i = 13) Then
                sTabela = "ESO_COND_APOS_RISCO"
            ElseIf (i = 14) Then
                sTabela = "ESO_COND_INS_PER_APOS"
            ElseIf (i = 15) Then
                sTabela = "ESO_COND_INS_PER_RISCO"
            ElseIf (i = 16) Then
                sTabela = "ESO_EVENTO_CONTROLE"
            ElseIf (i = 17) Then
                sTabela = "ESO_EXCLUSAO_EVENTOS"
            ElseIf (i = 18) Then
                sTabela = "ESO_MONIT_SAU_TRAB"
            ElseIf (i = 19) Then
                sTabela = "ESO_MONIT_SAU_TRAB_EXAMES"
            ElseIf (i = 20) Then
                sTabela = "ESO_CONTRL_GER_EVENTOS"
            ElseIf (i = 21) Then
                sTabela = "ESO_CONTRL_GER_EVENTOS_LOG"
            ElseIf (i = 22) Then
                sTabela = "ESO_PROT_CONT"
            ElseIf (i = 23) Then
                sTabela = "ESO_PROT_CONT_EVT"
            ElseIf (i = 24) Then
                sTabela = "ESO_PROT_CONT_OCR_ENVIO"
            ElseIf (i = 25) Then
                sTabela = "ESO_PROT_CONT_OCR_EVT"
            ElseIf (i = 26) Then
                sTabela = "ESO_PROT_CONT_OCR_PROC"
            ElseIf (i = 27) Then
                sTabela = "ESO_REINTEGRACAO"
            ElseIf (i = 28) Then
                sTabela = "ESO_S1000_TAB_EMPR_SHOUSE"
            ElseIf (i = 29) Then
                sTabela = "ESO_S1000_TAB_EMPREGADOR"
            ElseIf (i = 30) Then
                sTabela = "ESO_S1005_TAB_ESTABELECIMENTO"
            ElseIf (i = 31) Then
                sTabela = "ESO_S1010_TAB_RUBRICA"
            ElseIf (i = 32) Then
                sTabela = "ESO_S1020_TAB_LOTACAO"
            ElseIf (i = 33) Then
                sTabela = "ESO_S1030_TAB_CARGO"
            ElseIf (i = 34) Then
                sTabela = "ESO_S1035_CARR_PUB"
            ElseIf (i = 35) Then
                sTabela = "ESO_S1040_TAB_FUNCAOCC"
            ElseIf (i = 36) Then
                sTabela = "ESO_S1050_TAB_HORARIO"
            ElseIf (i = 37) Then
                sTabela = "ESO_S1060_TAB_AMB_TRABALHO"
            ElseIf (i = 38) Then
                sTabela = "ESO_S1070_TAB_PROCESSO"
            ElseIf (i = 39) Then
                sTabela = "ESO_S1080_TAB_OPERPORTUARIO"
            ElseIf (i = 40) Then
                sTabela = "ESO_S1200_REMUN"
            ElseIf (i = 41) Then
                sTabela = "ESO_S1200_REMUN_OUTR_REM_MV"
            ElseIf (i = 42) Then
                sTabela = "ESO_S1200_REMUN_PROC_JUDICIAL"
            ElseIf (i = 43) Then
                sTabela = "ESO_S1200_REMUN_REC"
            ElseIf (i = 44) Then
                sTabela = "ESO_S1200_REMUN_REC_ITENS"
            ElseIf (i = 45) Then
                sTabela = "ESO_S1200_REMUN_REC_ITENS_PA"
            ElseIf (i = 46) Then
                sTabela = "ESO_S1200_REMUN_REC_PA"
            ElseIf (i = 47) Then
                sTabela = "ESO_S1200_REMUN_REC_PLSAUOP"
            ElseIf (i = 48) Then
                sTabela = "ESO_S1200_REMUN_REC_PLSAUOPDP"
            ElseIf (i = 49) Then
                sTabela = "ESO_S1202_RMRPPS"
            ElseIf (i = 50) Then
                sTabela = "ESO_S1202_RMRPPS_PROC_JUDICIAL"
            ElseIf (i = 51) Then
                sTabela = "ESO_S1202_RMRPPS_REC"
            ElseIf (i = 52) Then
                sTabela = "ESO_S1202_RMRPPS_REC_ITENS"
            ElseIf (i = 53) Then
                sTabela = "ESO_S1202_RMRPPS_REC_ITENS_PA"
            ElseIf (i = 54) Then
                sTabela = "ESO_S1202_RMRPPS_REC_PA"
            ElseIf (i = 55) Then
                sTabela = "ESO_S1202_RMRPPS_REC_PLSAUOP"
            ElseIf (i = 56) Then
                sTabela = "ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            ElseIf (i = 57) Then
                sTabela = "ESO_S1207_BEN_PREV"
            ElseIf (i = 58) Then
                sTabela = "ESO_S1207_BEN_PREV_REC"
            ElseIf (i = 59) Then
                sTabela = "ESO_S1207_BEN_PREV_REC_ITENS"
            ElseIf (i = 60) Then
                sTabela = "ESO_S1210_PAGTO_REND_TRAB"
            ElseIf (i = 61) Then
                sTabela = "ESO_S1210_PAGTO_REND_TRAB_PAG"
            ElseIf (i = 62) Then
                sTabela = "ESO_S1210_PAGTO_REND_TRAB_PAGI"
            ElseIf (i = 63) Then
                sTabela = "ESO_S1210_PAGTO_REND_TRAB_PAGP"
            ElseIf (i = 64) Then
                sTabela = "ESO_S1210_PAGTO_REND_TRAB_PAGR"
            ElseIf (i = 65) Then
                sTabela = "ESO_S1250_MENSAL_AQS_PRODUCAO"
            ElseIf (i = 66) Then
                sTabela = "ESO_S1260_MENSAL_COM_PRODUCAO"
            ElseIf (i = 67) Then
                sTabela = "ESO_S1270_CAD_TRAB_AVUL_NP"
            ElseIf (i = 68) Then
                sTabela = "ESO_S1280_INFO_COMPL_PERIODIC"
            ElseIf (i = 69) Then
                sTabela = "ESO_S1298_REABERTURA_EVENTO"
            ElseIf (i = 70) Then
                sTabela = "ESO_S1299_FECHAMENTO_EVENTO"
            ElseIf (i = 71) Then
                sTabela = "ESO_S1300_CONTR_SIND_PATRON"
            ElseIf (i = 72) Then
                sTabela = "ESO_S1399_MENSAL_FECHAMENTO"
            ElseIf (i = 73) Then
                sTabela = "ESO_S2299_REMUN"
            ElseIf (i = 74) Then
                sTabela = "ESO_S2299_REMUN_OUTR_REM_MV"
            ElseIf (i = 75) Then
                sTabela = "ESO_S2299_REMUN_PROC_JUDICIAL"
            ElseIf (i = 76) Then
                sTabela = "ESO_S2299_REMUN_REC"
            ElseIf (i = 77) Then
                sTabela = "ESO_S2299_REMUN_REC_ITENS"
            ElseIf (i = 78) Then
                sTabela = "ESO_S2299_REMUN_REC_ITENS_PA"
            ElseIf (i = 79) Then
                sTabela = "ESO_S2299_REMUN_REC_PA"
            ElseIf (i = 80) Then
                sTabela = "ESO_S2299_REMUN_REC_PLSAUOP"
            ElseIf (i = 81) Then
                sTabela = "ESO_S2299_REMUN_REC_PLSAUOPDP"
            ElseIf (i = 82) Then
                sTabela = "ESO_S2399_REMUN"
            ElseIf (i = 83) Then
                sTabela = "ESO_S2399_REMUN_OUTR_REM_MV"
            ElseIf (i = 84) Then
                sTabela = "ESO_S2399_REMUN_PROC_JUDICIAL"
            ElseIf (i = 85) Then
                sTabela = "ESO_S2399_REMUN_REC"
            ElseIf (i = 86) Then
                sTabela = "ESO_S2399_REMUN_REC_ITENS"
            ElseIf (i = 87) Then
                sTabela = "ESO_S2399_REMUN_REC_PLSAUOP"
            ElseIf (i = 88) Then
                sTabela = "ESO_S2399_REMUN_REC_PLSAUOPDP"
            ElseIf (i = 89) Then
                sTabela = "ESO_S2400_BENEF_PREVID"
            ElseIf (i = 90) Then
                sTabela = "ESO_S5001_BASETRAB"
            ElseIf (i = 91) Then
                sTabela = "ESO_S5002_IRRF"
            ElseIf (i = 92) Then
                sTabela = "ESO_S5011_CSCC"
            ElseIf (i = 93) Then
                sTabela = "ESO_S5012_IRRF_CC"
            ElseIf (i = 94) Then
                sTabela = "ESO_SOLICIT_TOT_BASES"
            ElseIf (i = 95) Then
                sTabela = "ESO_CONTRL_EVENTOS"
            ElseIf (i = 96) Then
                sTabela = "ESO_CONTRL_EVENTOS_LOG"
            ElseIf (i = 97) Then
                sTabela = "ESO_TEMP_RETORNO_5000"
            ElseIf (i = 98) Then
                sTabela = "ESO_TEMP_GRUPO1"
            ElseIf (i = 99) Then
                sTabela = "ESO_S2260_CONVTRABINTERM"
            ElseIf (i = 100) Then
                sTabela = "ESO_S1295_SOL_TOT_PAG"
            End If

            ' A table that does not exist gets no statement and does not advance Cont. With 97
            ' existing tables the bar stops at 97 until the final step.
            If (CRRotinas.fSeJaExisteTabela(sTabela)) Then

                sProcesso = "Removendo registros de " & sTabela
                ' With no WHERE clause every row goes. The table name comes only from the fixed
                ' list above.
                Sql = "DELETE FROM " & sTabela
                ' ScriptUp is passed as sTabAux. A DELETE never matches Executa's CREATE pattern,
                ' so ScriptUp stays empty.
                Call Executa(Sql, ScriptUp, Cont, sProcesso, Perc)

            End If

        Next

        ' Sets 100 no matter how many tables were counted, so the bar always ends full.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack750 = ""
        ' Skips the handler so that success and failure both leave through Sair.
        GoTo Sair

TrataErro:
        Dim sRet As String
        sRet = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                & "Processo: " & sProcesso & vbNewLine _
                & Sql
        ' On Yes, Resume Next continues after the statement that failed. For an error raised
        ' inside Executa, that is the statement after the Call in the loop, so the table is left
        ' uncounted and the loop moves on.
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        ' On No, the error text becomes the result, and Resume Sair clears the error before the
        ' window is closed.
        fSvcPack750 = sRet
        Resume Sair

Sair:
        CRRotinas.oProg.CR_Termina()

    End Function

    ''' <summary>
    ''' Runs one statement and then advances the shared counter and progress bar. Cont, sProcesso
    ''' and Perc are the caller's own variables. sTabAux receives the table name when a CREATE
    ''' statement is seen.
    ''' </summary>
    Private Sub Executa(ByVal Sql As String, ByRef sTabAux As String, ByRef Cont As Short, ByRef sProcesso As String, ByRef Perc As Double, Optional ByVal ContLimite As Short = 0)

        Dim Ind As Short
        Dim i As Short

        Ind = 0

        ' The same text goes first to AtualizaPostgres and then to the ADO connection. This method
        ' has no handler, so an error from either call passes to the caller's handler and skips
        ' the counting below.
        CRRotinas.AtualizaPostgres(Sql)

        CRRotinas.mHdlADO.Execute(Sql)

        'Salvando nome do arquivo caso tenha sofrido alguma altercao
        If CRRotinas.mClasseBD = 0 Then
            ' InStr is 1-based and returns 0 when the text is absent, so 0 means this is not a
            ' CREATE TABLE statement.
            Ind = InStr(Sql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If (Ind <> 0) Then
                i = InStr(Sql, "(")
                ' Takes the text between the end of the keyword and the first "(", then trims it.
                ' For "CREATE <c> TABLE T1 (A INT)", Ind points at the C, i points at the "(", and
                ' the result is "T1". This relies on the first "(" coming after the keyword.
                sTabAux = Trim(Mid(Sql, Ind + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), i - Ind - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                Call CRRotinas.sSetPermiteStrNula(sTabAux)
            End If
        End If

        ' Counts every statement that reaches this point, whatever kind it is.
        Cont = Cont + 1
        ' A ContLimite of 0, which is the default and what fSvcPack750 passes, means no cap.
        ' Otherwise, with a limit of 100, a 101st statement still shows 100.
        If (ContLimite > 0) Then
            If (Cont > ContLimite) Then
                Cont = ContLimite
            End If
        End If

        ' Cont * Perc is the value shown. Callers set Perc to 100 divided by the number of statements
        ' they can run, or to 1 with a ContLimite of 100, so the value stays within 100.
        Ind = CRRotinas.oProg.CR_SetProgresso(sProcesso, CShort(Cont * Perc))
        ' Lets the window repaint between statements, because the work runs on the calling thread.
        VB6Methods.DoEvents6()

    End Sub

End Module
