' Applies schema updates 812, 817 and 818 through the shared ADO connection mHdlADO. Each one
' returns an empty string on success or the error text otherwise. Each function sets up the oProg
' progress window and asks for tablespaces when mClasseBD is 1 and they are not set. It then calls
' InicializaVariaveis to get the ALTER fragments and adds columns only when fSeJaExisteColuna
' reports them missing. Statements run through the local TrataDet label, which acts as a
' subroutine: the caller pushes a number onto vStackDet and jumps there, and TrataDet pops it to
' jump back to the matching ContDet label.
Imports ADODB
Imports VBLibrary
Imports System.Globalization

Imports CRProg80

Partial Module Pack2
#Region "801 a 820"

    ''' <summary>
    ''' Adds the indTreinAnt flag columns to three tables and four 250-character risk description
    ''' columns to two risk tables, then records service 817 under version '7770'.
    ''' </summary>
    Function fSvcPack817() As String
        'Incluir campo indTreinAnt
        'Incluir campo dscFatRisc1 a 4

        Dim vSQL, vProcessando As String
        Dim vTemp As String
        Dim iRegLidos, iError As Short
        Dim vPos1, vPos2 As Short
        Dim vDesTabela, vAlt, vInc, vAP, vFP As String
        Dim vPercInc As Double

        Dim vStackDet As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo Trata_Erro

        vSQL = ""
        vProcessando = ""
        vDesTabela = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #817"
            .CR_iTituloProcesso = "Atualizando tabelas..."

        End With

        iRegLidos = 0

        ' Seven is the most TrataDet calls this function can make (five ALTERs, the DELETE and the
        ' INSERT), so after all of them iRegLidos * vPercInc reaches 100. For example, the third
        ' executed statement reports 3 * 100 / 7 ≈ 42.9, and the final 'Setando Versão' call sets
        ' 100 whatever ran.
        vPercInc = 100 / 7
        oProg.CR_SetProgresso("Verificação", vPercInc * 1)
        VB6Methods.DoEvents6()

        ' With mClasseBD 1, both tablespace names must be known before any DDL; the modal
        ' SPTablespace form is expected to set gfTSStatus, and a false status ends the update with
        ' the message as its result.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcessando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack817 = "Tablespaces não informadas!"
                GoTo Fim
            End If
        End If

        ' InicializaVariaveis fills vAlt, vInc, vAP and vFP by reference, and every ALTER below is
        ' assembled from vInc, vAP and vFP, so this call must come first.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        ' Each ALTER is guarded by a column check, so running the update again skips columns
        ' already added instead of failing on them.
        If Not fSeJaExisteColuna("CRL_CURSO", "indTreinAnt") Then
            vProcessando = "Alterando CRL_CURSO"
            vSQL = "ALTER TABLE CRL_CURSO" & vInc & vAP
            vSQL = vSQL & "indTreinAnt " & fTpDado(10, 1, False, 4)
            vSQL = vSQL & vFP
            ' The pushed number is the return point: TrataDet pops 1 and jumps to ContDet1, so
            ' each number must match its label.
            vStackDet.Push(1)
            GoTo TrataDet
ContDet1:
        End If

        If Not fSeJaExisteColuna("TREINAM_NR", "tnrindTreinAnt") Then
            vProcessando = "Alterando TREINAM_NR"
            vSQL = "ALTER TABLE TREINAM_NR" & vInc & vAP
            vSQL = vSQL & "tnrindTreinAnt " & fTpDado(10, 1, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(2)
            GoTo TrataDet
ContDet2:
        End If

        If Not fSeJaExisteColuna("ESO_S2245_TREI_CAP", "indTreinAnt") Then
            vProcessando = "Alterando ESO_S2245_TREI_CAP"
            vSQL = "ALTER TABLE ESO_S2245_TREI_CAP" & vInc & vAP
            vSQL = vSQL & "indTreinAnt " & fTpDado(10, 1, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(3)
            GoTo TrataDet
ContDet3:
        End If

        ' Only dscFatRisc1 is checked; when it exists, the other three columns are taken as
        ' present and the whole ALTER is skipped.
        If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_RISCO", "dscFatRisc1") Then
            vProcessando = "Alterando ESO_COND_AMB_TRAB_RISCO"
            vSQL = "ALTER TABLE ESO_COND_AMB_TRAB_RISCO" & vInc & vAP
            ' fTpDado gets 3 for every column that is followed by another and 4 for the last one,
            ' before vFP ends the statement.
            vSQL = vSQL & "dscFatRisc1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "dscFatRisc2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "dscFatRisc3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "dscFatRisc4 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(4)
            GoTo TrataDet
ContDet4:
        End If

        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrdscFatRisc1") Then
            vProcessando = "Alterando ESO_SAU_LOT_CARGO_RISCO"
            vSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & vInc & vAP
            vSQL = vSQL & "emrdscFatRisc1 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "emrdscFatRisc2 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "emrdscFatRisc3 " & fTpDado(10, 250, False, 3)
            vSQL = vSQL & "emrdscFatRisc4 " & fTpDado(10, 250, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(5)
            GoTo TrataDet
ContDet5:
        End If

        ' Deleting before inserting keeps one row for version '7770' and service 817 when the
        ' update is repeated.
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 817"
        vStackDet.Push(6)
        GoTo TrataDet
ContDet6:

        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'" & "7770" & "'"
        vSQL = vSQL & "," & 817
        ' Today is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit, which
        ' produces the date literal for the database in use.
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        vStackDet.Push(7)
        GoTo TrataDet
ContDet7:

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack817 = ""

Fim:
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' The message joins the error number, description, the step name in vProcessando and the
        ' last SQL built, so the user can see which statement failed.
        vTemp = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                & "Processo: " & vProcessando & vbNewLine _
                & vSQL
        If VB6Methods.MsgBox6(vTemp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement; when that is mHdlADO.Execute
            ' inside TrataDet, the rest of TrataDet still runs and pops the stack, so the update
            ' carries on at the matching ContDet label.
            Resume Next
        End If
        fSvcPack817 = vTemp
        ' Answering No returns the error text as the result, and Fim still closes the progress
        ' window.
        Resume Fim
TrataDet:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        If mClasseBD = 0 Then
            ' The table name is the text between the end of the CREATE marker and the first "(",
            ' trimmed. For example, a marker starting at 1 with length 14 and "(" at 20 gives
            ' Mid(vSQL, 15, 5), characters 15 to 19.
            vPos1 = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos1 <> 0 Then
                vPos2 = InStr(vSQL, "(")
                vDesTabela = Trim(Mid(vSQL, vPos1 + Len("CREATE " & mTableComplemento & " TABLE"), vPos2 - vPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vDesTabela)
            End If
        End If
        ' iRegLidos counts statements actually executed, so skipped ALTERs do not advance the bar.
        iRegLidos = iRegLidos + 1
        iError = oProg.CR_SetProgresso(vProcessando, iRegLidos * vPercInc)
        VB6Methods.DoEvents6()

        ' Reaching TrataDet with nothing pushed raises error 3, which goes to Trata_Erro instead
        ' of jumping to an arbitrary label.
        If vStackDet.Count = 0 Then Err.Raise(3)
        Select Case vStackDet.Pop
            Case 1 : GoTo ContDet1
            Case 2 : GoTo ContDet2
            Case 3 : GoTo ContDet3
            Case 4 : GoTo ContDet4
            Case 5 : GoTo ContDet5
            Case 6 : GoTo ContDet6
            Case 7 : GoTo ContDet7
        End Select

    End Function

    ''' <summary>
    ''' Adds ValorDepRecursais to CPJ_PROCESSO and, only in the run that adds it, fills it from paid
    ''' judicial deposits; no SIS_CONTROLE_SERVICO row is written here.
    ''' </summary>
    Function fSvcPack818() As String
        Dim vSQL, vProcessando As String
        Dim vTemp As String
        Dim iRegLidos, iError As Short
        Dim vPos1, vPos2 As Short
        Dim vDesTabela, vAlt, vInc, vAP, vFP As String
        Dim vPercInc As Double
        Dim oRS5 As Recordset
        Dim vStackDet As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo Trata_Erro

        vSQL = ""
        vProcessando = ""
        vDesTabela = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 818"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' There is a single TrataDet step, so one executed statement brings the bar to 100.
        vPercInc = 100
        iRegLidos = 0

        oProg.CR_SetProgresso("Verificação", vPercInc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcessando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        If Not fSeJaExisteColuna("CPJ_PROCESSO", "ValorDepRecursais") Then
            vProcessando = "Alterando CPJ_PROCESSO"
            vSQL = "ALTER TABLE CPJ_PROCESSO" _
                 & vInc & vAP
            vSQL = vSQL & "ValorDepRecursais " _
                        & fTpDado(7, 0, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(1)
            GoTo TrataDet
' After TrataDet returns here, execution falls through into Rot_Ajeita_Processo_818, so the fill
' runs right after the column is created; when the column already exists, the Else jumps past the
' fill to ContDet2.
ContDet1:
        Else
            GoTo ContDet2
        End If

Rot_Ajeita_Processo_818:
        ' Sums Valor per Processo over rows with Pago = 1; a process with no paid deposit gets no
        ' UPDATE and keeps whatever the new column holds.
        vSQL = "select processo, SUM(Valor) as valor from CPJ_FASE_DEPJUDICIAL where Pago = 1 group by Processo"
        oRS5 = mHdlADO.Execute(vSQL, , 0)
        If Not oRS5.EOF Then
            While Not oRS5.EOF
                ' InvariantCulture writes the sum with a dot as decimal separator whatever the
                ' regional settings, e.g. 1500.75 rather than 1500,75, as the SQL numeric literal
                ' needs.
                vSQL = "update CPJ_PROCESSO set ValorDepRecursais = " & Convert.ToString(oRS5.Fields("VALOR").Value, CultureInfo.InvariantCulture)
                ' Apostrophes in the process number are doubled so it stays one quoted SQL string,
                ' e.g. O'B becomes 'O''B'.
                vSQL = vSQL & " Where Numero = '" & Replace(oRS5.Fields("processo").Value & "", "'", "''") & "'"
                ' These UPDATEs run directly on mHdlADO rather than through TrataDet, so
                ' AtualizaPostgres is not called and the bar does not advance per row.
                mHdlADO.Execute(vSQL)
                oRS5.MoveNext()
            End While
        End If

ContDet2:

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack818 = ""

Fim:
        ' oRS5 is Nothing when the fill was skipped and may still be open after an error, so it is
        ' checked before closing.
        If Not oRS5 Is Nothing Then
            If oRS5.State = ObjectStateEnum.adStateOpen Then oRS5.Close()
        End If
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        vTemp = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                & "Processo: " & vProcessando & vbNewLine _
                & vSQL
        If VB6Methods.MsgBox6(vTemp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack818 = vTemp
        Resume Fim
TrataDet:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        If mClasseBD = 0 Then
            vPos1 = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos1 <> 0 Then
                vPos2 = InStr(vSQL, "(")
                vDesTabela = Trim(Mid(vSQL, vPos1 + Len("CREATE " & mTableComplemento & " TABLE"), vPos2 - vPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vDesTabela)
            End If
        End If
        iRegLidos = iRegLidos + 1
        iError = oProg.CR_SetProgresso(vProcessando, iRegLidos * vPercInc)
        VB6Methods.DoEvents6()

        ' Only return point 1 exists here; ContDet2 is reached by the Else jump or by falling
        ' through after the fill loop.
        If vStackDet.Count = 0 Then Err.Raise(3)
        Select Case vStackDet.Pop
            Case 1 : GoTo ContDet1
        End Select

    End Function

    ''' <summary>
    ''' Adds the four CP7 columns to ESO_S1010_TAB_RUBRICA in one ALTER, then records service 812
    ''' under version '7770'.
    ''' </summary>
    Function fSvcPack812() As String

        Dim vSQL, vProcessando As String
        Dim vTemp As String
        Dim iRegLidos, iError As Short
        Dim vPos1, vPos2 As Short
        Dim vDesTabela, vAlt, vInc, vAP, vFP As String
        Dim vPercInc As Double
        Dim vStackDet As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo Trata_Erro

        '#812 -> tpProcessoCP7, nrProcessoCP7, codSuspCP7

        vSQL = ""
        vProcessando = ""
        vDesTabela = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #812"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iRegLidos = 0

        ' At most three steps run (ALTER, DELETE, INSERT), so each executed step adds a third,
        ' about 33.3, to the bar.
        vPercInc = 100 / 3
        oProg.CR_SetProgresso("Verificação", vPercInc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcessando = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        '   **************************************************
        '   ** Alterações Tabela ESO_S1010_TAB_RUBRICA      **
        '   **************************************************

        If Not fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "tpProcessoCP7") Then
            vProcessando = "Alterando ESO_S1010_TAB_RUBRICA"
            vSQL = "ALTER TABLE ESO_S1010_TAB_RUBRICA" _
                 & vInc & vAP
            vSQL = vSQL & "tpProcessoCP7 " _
                        & fTpDado(10, 1, False, 3)
            vSQL = vSQL & "nrProcessoCP7 " _
                        & fTpDado(10, 50, False, 3)
            vSQL = vSQL & "codSuspCP7 " _
                        & fTpDado(10, 20, False, 3)
            vSQL = vSQL & "extDecisaoCP7 " _
                        & fTpDado(3, 0, False, 4)
            vSQL = vSQL & vFP
            vStackDet.Push(1)
            GoTo TrataDet
ContDet1:
        End If

        ' Deleting first keeps a single row for version '7770' and service 812 on repeated runs.
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 812"
        vStackDet.Push(2)
        GoTo TrataDet
ContDet2:

        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'" & "7770" & "'"
        vSQL = vSQL & "," & 812
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        vStackDet.Push(3)
        GoTo TrataDet
ContDet3:

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack812 = ""

Fim:
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        vTemp = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                & "Processo: " & vProcessando & vbNewLine _
                & vSQL
        If VB6Methods.MsgBox6(vTemp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack812 = vTemp
        Resume Fim

TrataDet:

        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        If mClasseBD = 0 Then
            vPos1 = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPos1 <> 0 Then
                vPos2 = InStr(vSQL, "(")
                vDesTabela = Trim(Mid(vSQL, vPos1 + Len("CREATE " & mTableComplemento & " TABLE"), vPos2 - vPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vDesTabela)
            End If
        End If
        iRegLidos = iRegLidos + 1
        iError = oProg.CR_SetProgresso(vProcessando, iRegLidos * vPercInc)
        VB6Methods.DoEvents6()

        If vStackDet.Count = 0 Then Err.Raise(3)
        ' Each number pushed above, 1 to 3, maps to its ContDet label; a new call site needs both
        ' a new number and a Case here.
        Select Case vStackDet.Pop
            Case 1 : GoTo ContDet1
            Case 2 : GoTo ContDet2
            Case 3 : GoTo ContDet3
        End Select


    End Function

#End Region

End Module
