' Applies update 799 to the database as a fixed sequence of steps, each building one SQL
' statement, pushing a step number on PilhaRetorno and jumping to NoResume. NoResume sends the
' statement to AtualizaPostgres and mHdlADO, advances the oProg progress bar, pops the number and
' jumps to the next step's label, so the stack acts as a call and return. Column steps run only
' when fSeJaExisteColuna gives the needed answer, while the last two steps always replace the
' SIS_CONTROLE_SERVICO row for version '7770', service 799. Any error reaches TrataErro, where the
' user either continues or stops with the error text returned; an empty return means success.
Imports VB = Microsoft.VisualBasic
Imports VBA = Microsoft.VisualBasic.Strings
Imports ADODB
Imports VBLibrary
Imports CRLIB80
Imports CRLIBFAD80
Imports CRPROG80

Partial Module Pack2

    Function fSvcPack799() As String
        ' Holds the number of the step just queued, so NoResume knows which label comes next; each
        ' push is matched by exactly one pop.
        Dim PilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSQL As String = ""
        Dim iInicio As Short
        Dim iFim As Short
        Dim sStr As String = ""
        Dim sNomeTabela As String = ""
        Dim sCmd As String = ""
        Dim iPercent As Short
        ' Double, so the fraction is kept: 100 / 13 is about 7.69, and three executed commands
        ' give about 23.08.
        Dim iValor As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 799"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed command advances the progress by iValor (100 / 13), so after the 13th
        ' command the value is 100.
        iValor = 100 / 13
        iPercent = 0
        ' The first mark is one step's worth, and iPercent stays 0, so the first executed command
        ' shows the same value again.
        oProg.CR_SetProgresso("Verificação", iValor * 1)
        VB6Methods.DoEvents6()

        ' When mClasseBD is 1 and either tablespace name is empty, the SPTablespace form is shown
        ' modally; if gfTSStatus is then false, the progress window is closed and the update stops
        ' with a message before any statement runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sStr = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Must run before any ALTER is built, because every statement joins sInc or sAlt with sAP
        ' and sFP.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only fihESMatrESocialTx is checked, yet one statement adds it and fihESMatrESocialAntTx
        ' together.
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESMatrESocialTx") Then
            sStr = "Alterando FICHAFINANC_HEADER"
            sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            sSQL = sSQL & "fihESMatrESocialTx " & fTpDado(10, 50, False, 3)
            sSQL = sSQL & "fihESMatrESocialAntTx " & fTpDado(10, 50, False, 4)
            sSQL = sSQL & sFP
            ' Step 1 resumes at Label0; every later step pushes the number that maps to the label
            ' right after it.
            PilhaRetorno.Push(1)
            GoTo NoResume
        End If

Label0:
        If Not fSeJaExisteColuna("HIST_MOVIMENTACAO", "hmvESMatrESocialTx") Then
            sStr = "Alterando HIST_MOVIMENTACAO"
            sSQL = "ALTER TABLE HIST_MOVIMENTACAO" & sInc & sAP
            sSQL = sSQL & "hmvESMatrESocialTx " & fTpDado(10, 50, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(2)
            GoTo NoResume
        End If

Label1:
        ' These steps run only when the column already exists. They build on sAlt rather than
        ' sInc.
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESMatriculaAnteriorTx") Then
            sStr = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sAlt & sAP
            sSQL = sSQL & "liaESMatriculaAnteriorTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(3)
            GoTo NoResume
        End If

Label2:
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESMatriculaCedenteTx") Then
            sStr = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sAlt & sAP
            sSQL = sSQL & "liaESMatriculaCedenteTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(4)
            GoTo NoResume
        End If

Label3:
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESMSMatricOrigemTx") Then
            sStr = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sAlt & sAP
            sSQL = sSQL & "liaESMSMatricOrigemTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(5)
            GoTo NoResume
        End If

Label4:
        If fSeJaExisteColuna("LOTE_INFO_ADM", "liaESmatricTrabSubstituidoTx") Then
            sStr = "Alterando LOTE_INFO_ADM"
            sSQL = "ALTER TABLE LOTE_INFO_ADM" & sAlt & sAP
            sSQL = sSQL & "liaESmatricTrabSubstituidoTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(6)
            GoTo NoResume
        End If

Label5:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatriculaAnteriorTx") Then
            sStr = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSQL = sSQL & "pffESMatriculaAnteriorTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(7)
            GoTo NoResume
        End If

Label6:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatriculaCedenteTx") Then
            sStr = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSQL = sSQL & "pffESMatriculaCedenteTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(8)
            GoTo NoResume
        End If

Label7:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMSMatricOrigemTx") Then
            sStr = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSQL = sSQL & "pffESMSMatricOrigemTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(9)
            GoTo NoResume
        End If

Label8:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESmatricTrabSubstituidoTx") Then
            sStr = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSQL = sSQL & "pffESmatricTrabSubstituidoTx " & fTpDado(10, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(10)
            GoTo NoResume
        End If

Label9:
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatrESocialTx") Then
            sStr = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESMatrESocialTx " & fTpDado(10, 50, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(11)
            GoTo NoResume
        End If

Label10:
        ' Deleting before the insert at Label11 keeps a rerun from leaving two rows for version
        ' '7770', service 799.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 799"
        PilhaRetorno.Push(12)
        GoTo NoResume

Label11:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",799"
        ' Today's date is formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit with
        ' mClasseBD to get the date literal for this database.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        PilhaRetorno.Push(13)
        GoTo NoResume

Label13:
        ' An empty result tells the caller the whole sequence ran.
        fSvcPack799 = ""

Fim:
        Call oProg.CR_Termina()

        Exit Function

TrataErro:
        ' The message joins the error number and text, the step name from sStr and the failing
        ' SQL, so the user sees which statement broke.
        sCmd = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbCrLf & "Processo: " & sStr & vbCrLf & sSQL
        ' On Yes, Resume Next continues after the failing statement; if Execute failed, the flow
        ' still reaches the progress update and the pop, so the next step runs.
        If VB6Methods.MsgBox6(sCmd & _
                    "!Continua atualização?", _
                    vbYesNo, _
                    "Confirmação") = vbYes Then Resume Next
        ' On No, the message is returned and Resume Fim closes the progress window.
        fSvcPack799 = sCmd
        Resume Fim

NoResume:
        ''' Atualização do PostGres ......................................
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            ' When mClasseBD is 0, a CREATE TABLE statement has its table name taken as the
            ' trimmed text between the keyword phrase and the first "(", which is passed to
            ' sSetPermiteStrNula.
            iInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iInicio Then
                iFim = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iInicio + Len("CREATE " & mTableComplemento & " TABLE"), iFim - iInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iPercent = iPercent + 1
        ' iInicio is reused to hold the progress call's return value; it is set again before its
        ' next use.
        iInicio = oProg.CR_SetProgresso(sStr, iPercent * iValor)

        VB6Methods.DoEvents6()

        ' An empty stack means NoResume was reached without a queued step; error 3 sends that to
        ' TrataErro like any other failure.
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        ' There is no Label12, so step 13 jumps straight to Label13 and ends the sequence.
        Select Case PilhaRetorno.Pop
            Case 1
                GoTo Label0
            Case 2
                GoTo Label1
            Case 3
                GoTo Label2
            Case 4
                GoTo Label3
            Case 5
                GoTo Label4
            Case 6
                GoTo Label5
            Case 7
                GoTo Label6
            Case 8
                GoTo Label7
            Case 9
                GoTo Label8
            Case 10
                GoTo Label9
            Case 11
                GoTo Label10
            Case 12
                GoTo Label11
            Case 13
                GoTo Label13
        End Select
    End Function


End Module
