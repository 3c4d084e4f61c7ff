' Four routines bring the database schema up to numbered service-pack levels, each adding a table
' or column only when a check says it is missing. They share one shape: set up the oProg progress
' window, prompt for tablespaces when mClasseBD is 1 and either name is blank, call
' InicializaVariaveis, then run the schema steps. A step builds its DDL in mSQL, pushes a return
' number on its own mPilha stack and jumps to Executa_, which runs the statement, advances
' progress, pops the number and jumps back to the matching label, acting as a GoTo-based
' subroutine. Any error lands in Erro_, where the user chooses to skip the failing statement or
' stop. Each routine returns "" on success and a message otherwise.
Imports VBLibrary

Partial Module Pack1
    ''' <summary>
    ''' Creates MGA_DEPARA when fSeJaExisteTabela reports it missing, so running the pack again
    ''' skips the step and goes straight to L_0.
    ''' </summary>
    Public Function fSvcPack710() As String
        ' Each step pushes exactly one number before jumping to Executa_, and the Select there
        ' turns that number into the label to resume at, so a new step needs a new number, a new
        ' label and a new Case.
        Dim mPilha As New Stack(Of Integer)
        On Error GoTo Erro_

        Dim mSQL As String = ""
        Dim iStart As Short, iEnd As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sMensagem As String = ""
        Dim iRecFinal As Short
        Dim nTotalAProcessar As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sAlt As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 710"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' This is the progress share of one executed step, since Executa_ reports iRecFinal *
        ' nTotalAProcessar; with one step the first execution reports 1 * 100 = 100.
        nTotalAProcessar = 100

        iRecFinal = 0
        ' The opening progress value is the share of one step, here 100, and 50 in the two-step
        ' routine.
        oProg.CR_SetProgresso("Verificação", CShort(nTotalAProcessar * 1))
        VB6Methods.DoEvents6()
        ' The tablespace form is shown only when mClasseBD is 1 and at least one of gsTSDADOS or
        ' gsTSINDEX is empty; with style 1 the form is modal, so gfTSStatus is read only after it
        ' closes.
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' A cancelled prompt returns a message but still passes through Sair_, so the progress
            ' window is closed.
            If gfTSStatus = False Then
                fSvcPack710 = "Tablespaces não informadas!"
                GoTo Sair_
            End If
        End If
        ' sInc, sAP and sFP are filled here and used by ALTER steps, so no step may
        ' come before this call.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'MGA_DEPARA
        If fSeJaExisteTabela("MGA_DEPARA") = False Then
            sProcesso = "Criando MGA_DEPARA"
            mSQL = "CREATE " & mTableComplemento & " TABLE MGA_DEPARA ("
            ' The next column name follows each fTpDado result with no comma added, so fTpDado's
            ' text must carry the separator, as it does before the table-level CONSTRAINT clause;
            ' the True argument appears only on the key column.
            mSQL = mSQL & "mgaChaveComposta " & fTpDado(10, 100, True)
            mSQL = mSQL & "mgaPara " & fTpDado(10, 100)
            mSQL = mSQL & " CONSTRAINT PK_MGADEPARA"
            mSQL = mSQL & " PRIMARY KEY (mgaChaveComposta)"
            ' For mClasseBD 1 the key index goes to gsTSINDEX and the table to gsTSDADOS, with the
            ' closing parenthesis placed before the TABLESPACE clause; any other class just closes
            ' the column list.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Return point 1 sends Executa_ back to L_0 once the table is created.
            mPilha.Push(1)
            GoTo Executa_
        End If

        'Setando nova versão
L_0:
        ' Reached both when the table already existed and after Executa_ has created it.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack710 = ""
Sair_:
        ' Every exit, whether success, tablespace cancel or stop after an error, goes through
        ' Sair_, so CR_Termina runs once per call.
        oProg.CR_Termina()
        Exit Function

Erro_:
        ' mSQL and sProcesso still hold the failing step, so the message shows both the step and
        ' its statement.
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & mSQL
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next goes on with the statement after the one that failed; when
            ' mHdlADO.Execute fails inside Executa_, flow still reaches the stack pop and returns
            ' to the right label.
            Resume Next
        End If
        ' A stop leaves the error text as the return value, so the caller sees a non-empty result
        ' and Resume Sair_ clears the error.
        fSvcPack710 = sMensagem
        Resume Sair_

' Reachable only by GoTo, since Exit Function ends the straight path above it.
Executa_:
        Call AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        ' For mClasseBD 0 the table name is cut from a CREATE statement and passed to
        ' sSetPermiteStrNula. If the prefix is 14 characters and the first ( is at position 27,
        ' Mid takes 27 - 1 - 14 = 12 characters from position 15, giving " MGA_DEPARA ", which
        ' Trim reduces to MGA_DEPARA.
        If mClasseBD = 0 Then
            iStart = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If iStart <> 0 Then
                ' The first ( follows the table name directly, so it marks the end of the name.
                iEnd = InStr(mSQL, "(")
                sNomeTabela = Trim(Mid(mSQL, iStart + Len("CREATE " & mTableComplemento & " TABLE"), iEnd - iStart - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iRecFinal = iRecFinal + 1
        iStart = oProg.CR_SetProgresso(sProcesso, CShort(iRecFinal * nTotalAProcessar))
        VB6Methods.DoEvents6()
        ' Arriving here with no return point raises error 3, which sends control to Erro_ instead
        ' of falling past the Select into End Function.
        If mPilha.Count = 0 Then Err.Raise(3)
        ' Pop leaves the stack empty again, so each step starts with no leftover return points.
        Select Case mPilha.Pop()
            Case 1
                GoTo L_0
        End Select

    End Function

    ''' <summary>
    ''' Has no schema steps: it only prompts for tablespaces, calls InicializaVariaveis, sets
    ''' progress to 100 and returns "". It has no mPilha or Executa_, so a step added here needs
    ''' those pieces as well.
    ''' </summary>
    Public Function fSvcPack709() As String
        On Error GoTo Erro_

        Dim mSQL As String = ""
        Dim iStart As Short, iEnd As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sMensagem As String = ""
        Dim iRecFinal As Short
        Dim nTotalAProcessar As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sAlt As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 709"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nTotalAProcessar = 100

        iRecFinal = 0
        oProg.CR_SetProgresso("Verificação", CShort(nTotalAProcessar * 1))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack709 = "Tablespaces não informadas!"
                GoTo Sair_
            End If
        End If
        ' This call still runs even though no step follows, and it keeps the same order as in the
        ' other routines.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)


        'Setando nova versão
L_0:
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack709 = ""
Sair_:
        oProg.CR_Termina()
        Exit Function

Erro_:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & mSQL
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack709 = sMensagem
        Resume Sair_

    End Function

    ''' <summary>
    ''' Creates SIS_CONFIG_FDB and then DUPLICAT, each only if missing. Return point 1 resumes at
    ''' L_1 to check DUPLICAT, and return point 2 resumes at L_0.
    ''' </summary>
    Public Function fSvcPack711() As String
        Dim mPilha As New Stack(Of Integer)
        On Error GoTo Erro_

        Dim mSQL As String = ""
        Dim iStart As Short, iEnd As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sMensagem As String = ""
        Dim iRecFinal As Short
        Dim nTotalAProcessar As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sAlt As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 711"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' There are two possible steps, so each is worth 100 / 2 = 50, and progress reads 50 after
        ' the first creation and 100 after the second.
        nTotalAProcessar = 100 / 2

        iRecFinal = 0
        oProg.CR_SetProgresso("Verificação", CShort(nTotalAProcessar * 1))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack711 = "Tablespaces não informadas!"
                GoTo Sair_
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'SIS_CONFIG_FDB
        If fSeJaExisteTabela("SIS_CONFIG_FDB") = False Then
            sProcesso = "Criando SIS_CONFIG_FDB"
            mSQL = "CREATE " & mTableComplemento & " TABLE SIS_CONFIG_FDB ("
            mSQL = mSQL & "Codigo " & fTpDado(4, , True)
            mSQL = mSQL & "Server " & fTpDado(10, 30)
            mSQL = mSQL & "Database1 " & fTpDado(10, 250)
            mSQL = mSQL & "DbUserName " & fTpDado(10, 30)
            mSQL = mSQL & "DbPassword " & fTpDado(10, 30)
            mSQL = mSQL & "Port " & fTpDado(3)
            mSQL = mSQL & "Driver " & fTpDado(10, 250)
            mSQL = mSQL & "TempoConexao " & fTpDado(3)
            mSQL = mSQL & "Pooling " & fTpDado(3)
            ' The key constraint gets the explicit name PK_S_CFG_FDB. DUPLICAT's PRIMARY KEY
            ' clause below has no CONSTRAINT name, so the database chooses one for it.
            mSQL = mSQL & " CONSTRAINT PK_S_CFG_FDB"
            mSQL = mSQL & " PRIMARY KEY (Codigo)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilha.Push(1)
            GoTo Executa_
        End If


        'DUPLICAT
L_1:
        ' Reached directly when SIS_CONFIG_FDB exists, or through the stack after creating it, so
        ' DUPLICAT is checked in both cases.
        If fSeJaExisteTabela("DUPLICAT") = False Then
            sProcesso = "Criando DUPLICAT"
            mSQL = "CREATE " & mTableComplemento & " TABLE DUPLICAT ("
            mSQL = mSQL & "ABATIMENTO " & fTpDado(7, , )
            mSQL = mSQL & "AUTDATA " & fTpDado(8, , )
            mSQL = mSQL & "AUTENTBCO " & fTpDado(10, 25, )
            mSQL = mSQL & "AUTENTLEG " & fTpDado(10, 64, )
            mSQL = mSQL & "AUTUSER " & fTpDado(10, 20, )
            mSQL = mSQL & "CCCOD " & fTpDado(3, , )
            mSQL = mSQL & "CCDES " & fTpDado(10, 40, )
            mSQL = mSQL & "CGCCPF " & fTpDado(10, 14, )
            mSQL = mSQL & "CHQNOMINAL " & fTpDado(10, 60, )
            mSQL = mSQL & "CLASSIFIC " & fTpDado(10, 6)
            mSQL = mSQL & "CODBANCO " & fTpDado(3)
            mSQL = mSQL & "CODBARRA " & fTpDado(10, 44, )
            mSQL = mSQL & "CODCLI " & fTpDado(7, , )
            mSQL = mSQL & "CODV " & fTpDado(3)
            mSQL = mSQL & "COF01 " & fTpDado(10, 3, )
            mSQL = mSQL & "COF02 " & fTpDado(10, 5, )
            mSQL = mSQL & "COF03 " & fTpDado(10, 1, )
            mSQL = mSQL & "COF04 " & fTpDado(10, 13, )
            mSQL = mSQL & "COF05 " & fTpDado(10, 2, )
            mSQL = mSQL & "COF06 " & fTpDado(10, 2, )
            mSQL = mSQL & "COF07 " & fTpDado(10, 2, )
            mSQL = mSQL & "COF08 " & fTpDado(10, 1, )
            mSQL = mSQL & "COF09 " & fTpDado(10, 4, )
            mSQL = mSQL & "COF10 " & fTpDado(10, 6, )
            mSQL = mSQL & "COF11 " & fTpDado(10, 14, )
            mSQL = mSQL & "COF12 " & fTpDado(7, , )
            mSQL = mSQL & "COF13 " & fTpDado(7, , )
            mSQL = mSQL & "COF14 " & fTpDado(7, , )
            mSQL = mSQL & "COF15 " & fTpDado(7, , )
            mSQL = mSQL & "COF16 " & fTpDado(10, 50, )
            mSQL = mSQL & "COF17 " & fTpDado(10, 30, )
            mSQL = mSQL & "COF18 " & fTpDado(8, , )
            mSQL = mSQL & "COF19 " & fTpDado(10, 19, )
            mSQL = mSQL & "COF20 " & fTpDado(7, , )
            mSQL = mSQL & "COF21 " & fTpDado(7, , )
            mSQL = mSQL & "COF22 " & fTpDado(10, 12, )
            mSQL = mSQL & "COF23 " & fTpDado(10, 13, )
            mSQL = mSQL & "COF24 " & fTpDado(10, 13, )
            mSQL = mSQL & "COF25 " & fTpDado(10, 1, )
            mSQL = mSQL & "COF26 " & fTpDado(10, 48, )
            mSQL = mSQL & "COF27 " & fTpDado(10, 16, )
            mSQL = mSQL & "COF28 " & fTpDado(10, 9, )
            mSQL = mSQL & "COF29 " & fTpDado(10, 2, )
            mSQL = mSQL & "COF30 " & fTpDado(10, 15, )
            mSQL = mSQL & "COF31 " & fTpDado(10, 30, )
            mSQL = mSQL & "CONTA " & fTpDado(10, 12, )
            mSQL = mSQL & "DESCONTO " & fTpDado(7, , )
            mSQL = mSQL & "DESM " & fTpDado(10, 2, )
            mSQL = mSQL & "DPGFOR " & fTpDado(8, , )
            mSQL = mSQL & "DTBAIXA " & fTpDado(8, , )
            mSQL = mSQL & "DTCOMP " & fTpDado(8, , )
            mSQL = mSQL & "DTEMIS " & fTpDado(8, , )
            mSQL = mSQL & "DTENTNF " & fTpDado(8, , )
            mSQL = mSQL & "DTLCTO " & fTpDado(8, , )
            mSQL = mSQL & "DTPAGTO " & fTpDado(8, , )
            mSQL = mSQL & "DTPREV " & fTpDado(8, , )
            mSQL = mSQL & "DTVENC " & fTpDado(8, , )
            mSQL = mSQL & "DUPLICATA " & fTpDado(10, 6, )
            mSQL = mSQL & "FLUXO " & fTpDado(7, , )
            mSQL = mSQL & "FOLHAPAG " & fTpDado(10, 1, )
            mSQL = mSQL & "GRCOD " & fTpDado(3, , )
            mSQL = mSQL & "GRDES " & fTpDado(10, 40, )
            mSQL = mSQL & "HISTORIC1 " & fTpDado(10, 90, )
            mSQL = mSQL & "HISTORIC2 " & fTpDado(10, 40, )
            mSQL = mSQL & "MODALIDADE " & fTpDado(10, 2, )
            mSQL = mSQL & "MULTA " & fTpDado(7, , )
            mSQL = mSQL & "MULTPED " & fTpDado(10, 1, )
            mSQL = mSQL & "NNOTA " & fTpDado(7, , )
            mSQL = mSQL & "NPARC " & fTpDado(7, , )
            mSQL = mSQL & "NROPAGFOR " & fTpDado(3, , )
            mSQL = mSQL & "NUMCHEQUES " & fTpDado(3, , )
            mSQL = mSQL & "NUMCHQ " & fTpDado(10, 9, )
            ' NUMERO is the only column with the True argument and is the key declared below; the
            ' extra space before fTpDado is harmless in the DDL.
            mSQL = mSQL & "NUMERO  " & fTpDado(4, , True)
            mSQL = mSQL & "NUMEROVINC " & fTpDado(3, , )
            mSQL = mSQL & "NUMPROJETO " & fTpDado(3, , )
            mSQL = mSQL & "OBSCOMISSAO " & fTpDado(12, , )
            mSQL = mSQL & "OBSERV " & fTpDado(12, , )
            mSQL = mSQL & "PEDCPA " & fTpDado(3, , )
            mSQL = mSQL & "PEDLETRA " & fTpDado(10, 1, )
            mSQL = mSQL & "RATDEP " & fTpDado(3, , )
            mSQL = mSQL & "SPAGFOR1 " & fTpDado(10, 100, )
            mSQL = mSQL & "SPAGFOR2 " & fTpDado(10, 100, )
            mSQL = mSQL & "Status " & fTpDado(10, 1, )
            mSQL = mSQL & "TIPO " & fTpDado(10, 8, )
            mSQL = mSQL & "TIPOCHQ " & fTpDado(10, 1, )
            mSQL = mSQL & "TIPOF " & fTpDado(10, 1, )
            mSQL = mSQL & "TIPOPAG " & fTpDado(3, , )
            mSQL = mSQL & "TP " & fTpDado(3, , )
            mSQL = mSQL & "USUARIO " & fTpDado(10, 20, )
            mSQL = mSQL & "VALOR " & fTpDado(7, , )
            mSQL = mSQL & "VALPAG " & fTpDado(7, , )
            mSQL = mSQL & "VLR_ICM " & fTpDado(7, , )
            mSQL = mSQL & " PRIMARY KEY (NUMERO)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' Unlike the first step, the push happens inside the If and the jump to Executa_ comes
            ' after End If, while the Else jumps to L_0 without running any statement.
            mPilha.Push(2)
        Else
            GoTo L_0
        End If
        ' Reached only from the creating branch, because the Else leaves for L_0 first.
        GoTo Executa_

        'Setando nova versão
L_0:
        ' If neither table was created, progress goes from the opening 50 straight to 100 here.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack711 = ""
Sair_:
        oProg.CR_Termina()
        Exit Function

Erro_:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & mSQL
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack711 = sMensagem
        Resume Sair_

Executa_:
        Call AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        If mClasseBD = 0 Then
            iStart = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If iStart <> 0 Then
                iEnd = InStr(mSQL, "(")
                sNomeTabela = Trim(Mid(mSQL, iStart + Len("CREATE " & mTableComplemento & " TABLE"), iEnd - iStart - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iRecFinal = iRecFinal + 1
        iStart = oProg.CR_SetProgresso(sProcesso, CShort(iRecFinal * nTotalAProcessar))
        VB6Methods.DoEvents6()
        If mPilha.Count = 0 Then Err.Raise(3)
        ' Case 1 continues with the DUPLICAT check and Case 2 finishes; a number with no Case
        ' would let control fall out of the Select to End Function without setting a return value.
        Select Case mPilha.Pop()
            Case 1
                GoTo L_1
            Case 2
                GoTo L_0
        End Select

    End Function

    ''' <summary>
    ''' Adds the column pfiCotaPNE to PESSOA_FISICA when fSeJaExisteColuna reports it absent,
    ''' through the same stack and Executa_ routing as the other routines.
    ''' </summary>
    Public Function fSvcPack714() As String
        Dim mPilha As New Stack(Of Integer)
        On Error GoTo Erro_

        Dim mSQL As String = ""
        Dim iStart As Short, iEnd As Short
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim sMensagem As String = ""
        Dim iRecFinal As Short
        Dim nTotalAProcessar As Double
        Dim sInc As String = "", sFP As String = ""
        Dim sAlt As String = "", sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 714"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        nTotalAProcessar = 100

        iRecFinal = 0
        oProg.CR_SetProgresso("Verificação", CShort(nTotalAProcessar * 1))
        VB6Methods.DoEvents6()
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack714 = "Tablespaces não informadas!"
                GoTo Sair_
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'PESSOA_FISICA
        If fSeJaExisteColuna("PESSOA_FISICA", "pfiCotaPNE") = False Then
            sProcesso = "Alterando PESSOA_FISICA"
            ' The table name is joined to sInc with no space, so that text must supply its
            ' own. The column sits between sInc & sAP and sFP.
            mSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            ' fTpDado is called here with a fourth argument, which no other call in these routines
            ' uses.
            mSQL = mSQL & "pfiCotaPNE " & fTpDado(3, , , 4)
            mSQL = mSQL & sFP
            ' Return point 1 resumes at L_0 after the ALTER runs.
            mPilha.Push(1)
            GoTo Executa_
        End If

        'Setando nova versão
L_0:
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack714 = ""
Sair_:
        oProg.CR_Termina()
        Exit Function

Erro_:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & mSQL
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack714 = sMensagem
        Resume Sair_

Executa_:
        Call AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        ' An ALTER statement contains no CREATE prefix, so InStr returns 0 and sSetPermiteStrNula
        ' is not called for this routine's only step.
        If mClasseBD = 0 Then
            iStart = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If iStart <> 0 Then
                iEnd = InStr(mSQL, "(")
                sNomeTabela = Trim(Mid(mSQL, iStart + Len("CREATE " & mTableComplemento & " TABLE"), iEnd - iStart - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        ' With one step worth 100, the single ALTER brings progress to 100 before L_0 sets it to
        ' 100 again.
        iRecFinal = iRecFinal + 1
        iStart = oProg.CR_SetProgresso(sProcesso, CShort(iRecFinal * nTotalAProcessar))
        VB6Methods.DoEvents6()
        If mPilha.Count = 0 Then Err.Raise(3)
        Select Case mPilha.Pop()
            Case 1
                GoTo L_0
        End Select

    End Function

End Module
