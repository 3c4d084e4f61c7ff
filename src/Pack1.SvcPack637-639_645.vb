' Four database upgrade steps that change the schema only where a table or column is still
' missing, so each can run again on an already upgraded database. Each function sets up the shared
' oProg progress window, asks for Oracle tablespaces when mClasseBD is 1 and either name is blank,
' and lets InicializaVariaveis fill the ALTER fragments for the current database. Every statement
' runs through AtualizaPostgres and then mHdlADO.Execute, and a Stack of integers records which
' label to jump back to afterwards, standing in for a subroutine call and return. On an error a
' Yes/No prompt either resumes after the failing statement or ends the function with the error
' text. Reaching the normal end returns an empty string.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Creates SIS_CONFIG_B1 when it does not exist, in a single step, so Percentual is 100. It
    ''' returns an empty string when the table already exists or was created, a message when Oracle
    ''' tablespaces were not given, or the error text when the user stops after a failure.
    ''' </summary>
    Public Function fSvcPack637() As String
        Dim mSQLAtualiza As String = ""
        Dim i As Short, iPos As Short
        Dim TableName As String = ""
        Dim sNomeTabela As String = ""
        Dim slError As String = ""
        Dim iContador As Short
        Dim Percentual As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""
        ' Holds the code of the label to resume at once the shared execute code has run; a code is
        ' pushed before each statement and popped after it.
        Dim stPos As New Stack(Of Integer)

        ' From here on any failing call, the SQL execution included, lands at TrataErro.
        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 637"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Percentual = 100
        iContador = 0
        ' The first progress call shows Percentual once, which is already 100 here because there
        ' is only one step.
        oProg.CR_SetProgresso("Verificação", CShort(Percentual * 1))
        VB6Methods.DoEvents6()

        ' Cria Tablespaces para Oracle
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Used as the process name in the error message if anything fails while the tablespace
            ' form is open.
            TableName = "Solicitação Tablespaces"

            ' The form is shown modally, so gfTSStatus is read only after it closes; False ends
            ' the function before any statement is built.
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack637 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' TRATA VARIÁVEIS DO TIPO DE BANCO UTILIZADO NESTA ROTINA
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Cria a tabela SIS_CONFIG_B1
        If fSeJaExisteTabela("SIS_CONFIG_B1") = False Then
            ' fTpDado gives each column's type text for the current database; the third argument
            ' is True for exactly the columns named in the primary key.
            TableName = "Criando SIS_CONFIG_B1"
            mSQLAtualiza = "CREATE " & mTableComplemento & " TABLE SIS_CONFIG_B1 ("
            mSQLAtualiza = mSQLAtualiza & " Codigo " & fTpDado(4, 0, True, 0)
            mSQLAtualiza = mSQLAtualiza & " Server " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " UserName " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " Password " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " CompanyDB " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " DbServerType " & fTpDado(3, 0, False, 0)
            mSQLAtualiza = mSQLAtualiza & " DbUserName " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " DbPassword " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " LicenseServer " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " Port " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & "LicenseServerPort " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & "SLDServer " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & "SLDServerPort " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " CONSTRAINT PK_SIS_B1 "
            mSQLAtualiza = mSQLAtualiza & " PRIMARY KEY(Codigo) "
            ' Oracle gets both tablespace clauses, for the key index and for the table; other
            ' databases only close the column list.
            If mClasseBD = 1 Then
                mSQLAtualiza = mSQLAtualiza & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQLAtualiza = mSQLAtualiza & ") TABLESPACE " & gsTSDADOS
            Else
                mSQLAtualiza = mSQLAtualiza & ")"
            End If
            ' Code 1 makes the pop after execution jump to TerminarX.
            stPos.Push(1)
        Else
' These labels sit inside the Else but are also GoTo targets: TerminarX is jumped to after the
' CREATE, and Terminar is where the error handler exits, skipping the empty success result.
TerminarX:
            oProg.CR_SetProgresso("Setando Versão", 100)
            fSvcPack637 = ""
Terminar:
            oProg.CR_Termina()
            Exit Function
        End If

        ' A failure in either call goes to TrataErro with mSQLAtualiza still holding the
        ' statement, so the message can show it.
        Call AtualizaPostgres(mSQLAtualiza)
        mHdlADO.Execute(mSQLAtualiza)

        ' Only for mClasseBD 0 and only when the statement is a CREATE TABLE does the new table
        ' name go to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iPos = InStr(mSQLAtualiza, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                i = InStr(mSQLAtualiza, "(")
                ' The table name is cut from the end of the CREATE prefix up to the first "(".
                sNomeTabela = Trim(Mid(mSQLAtualiza, iPos + Len("CREATE " & mTableComplemento & " TABLE"), i - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iContador = iContador + 1
        ' Progress is step count times Percentual. One step gives 100; fSvcPack638 and fSvcPack639,
        ' with five steps each, use 100 / 5 so they also end at 100.
        iPos = oProg.CR_SetProgresso(TableName, CShort(iContador * Percentual))
        VB6Methods.DoEvents6()

        ' Error 3 is VB's Return without GoSub, raised if nothing was pushed; it reaches TrataErro
        ' like any other error.
        If stPos.Count = 0 Then
            Call Err.Raise(3)
        End If

        Select Case stPos.Pop()
            Case 1
                GoTo TerminarX
            Case Else
                Exit Function
        End Select

TrataErro:

        ' The message puts the number and description, the process name and the failing SQL on
        ' separate lines.
        slError = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & TableName & vbNewLine & mSQLAtualiza

        ' Yes resumes at the statement after the failing one. If the CREATE fails and the user
        ' answers Yes, the mClasseBD check and progress update still run, 1 is popped, and the
        ' function returns an empty string. No returns the text and closes the window through
        ' Terminar.
        If VB6Methods.MsgBox6(slError & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack637 = slError
        Resume Terminar

    End Function

    ''' <summary>
    ''' Creates EML_CONTROLE_AVISO when it does not exist, with the same single-step flow, result
    ''' values and error prompt as fSvcPack637.
    ''' </summary>
    Public Function fSvcPack645() As String
        Dim mSQLAtualiza As String = ""
        Dim i As Short, iPos As Short
        Dim TableName As String = ""
        Dim sNomeTabela As String = ""
        Dim slError As String = ""
        Dim iContador As Short
        Dim Percentual As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""
        Dim stPos As New Stack(Of Integer)
        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 645"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Percentual = 100
        iContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(Percentual * 1))
        VB6Methods.DoEvents6()

        ' Cria Tablespaces para Oracle
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            TableName = "Solicitação Tablespaces"

            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack645 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' TRATA VARIÁVEIS DO TIPO DE BANCO UTILIZADO NESTA ROTINA
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' The table check is the only condition; an existing table goes straight to TerminarX
        ' without executing anything.
        If fSeJaExisteTabela("EML_CONTROLE_AVISO") = False Then
            TableName = "Criando EML_CONTROLE_AVISO"
            mSQLAtualiza = "CREATE " & mTableComplemento & " TABLE EML_CONTROLE_AVISO ("
            mSQLAtualiza = mSQLAtualiza & " ecaTipoAviso " & fTpDado(3, 0, True, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaDataAviso " & fTpDado(8, 0, True, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaHoraAviso " & fTpDado(10, 8, True, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaCodUsuario " & fTpDado(10, 15, True, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaCodIsolam " & fTpDado(4, 0, True, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaCodPessoa " & fTpDado(4, 0, False, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaCodUsuarioNovo " & fTpDado(10, 15, False, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaTextoMens " & fTpDado(10, 250, False, 0)
            mSQLAtualiza = mSQLAtualiza & " ecaSituacao " & fTpDado(3, 0, False, 0)
            mSQLAtualiza = mSQLAtualiza & " CONSTRAINT PK_EMLCTRLAVISO "
            ' The key spans five columns, the five that fTpDado was told are key columns.
            mSQLAtualiza = mSQLAtualiza & " PRIMARY KEY(ecaTipoAviso,ecaDataAviso,ecaHoraAviso,ecaCodUsuario,ecaCodIsolam) "
            If mClasseBD = 1 Then
                mSQLAtualiza = mSQLAtualiza & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQLAtualiza = mSQLAtualiza & ") TABLESPACE " & gsTSDADOS
            Else
                mSQLAtualiza = mSQLAtualiza & ")"
            End If
            ' Code 1 sends the pop back to TerminarX.
            stPos.Push(1)
        Else
TerminarX:
            oProg.CR_SetProgresso("Setando Versão", 100)
            fSvcPack645 = ""
Terminar:
            oProg.CR_Termina()
            Exit Function
        End If

        Call AtualizaPostgres(mSQLAtualiza)
        mHdlADO.Execute(mSQLAtualiza)

        If mClasseBD = 0 Then
            iPos = InStr(mSQLAtualiza, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                i = InStr(mSQLAtualiza, "(")
                ' Worked case: if the prefix starts at 1 and is 20 characters long, and "(" is at
                ' 36, Mid starts at 21 and takes 36 - 1 - 20 = 15 characters, which Trim cuts down
                ' to EML_CONTROLE_AVISO.
                sNomeTabela = Trim(Mid(mSQLAtualiza, iPos + Len("CREATE " & mTableComplemento & " TABLE"), i - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iContador = iContador + 1
        iPos = oProg.CR_SetProgresso(TableName, CShort(iContador * Percentual))
        VB6Methods.DoEvents6()

        If stPos.Count = 0 Then
            Call Err.Raise(3)
        End If

        Select Case stPos.Pop()
            Case 1
                GoTo TerminarX
            Case Else
                Exit Function
        End Select

TrataErro:

        slError = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & TableName & vbNewLine & mSQLAtualiza

        ' As in fSvcPack637, Yes continues after the failing statement and No returns the error
        ' text.
        If VB6Methods.MsgBox6(slError & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack645 = slError
        Resume Terminar

    End Function

    ''' <summary>
    ''' Runs pack 608 first, then adds three columns each to EXAME_MEDICO, SAU_LOT_CARGO_EXAME and
    ''' SAU_EXAME_INDIV where missing, and records service 638 only when SAU_EXAME_INDIV was
    ''' altered.
    ''' </summary>
    Public Function fSvcPack638() As String
        Dim mSQLAtualiza As String = ""
        Dim i As Short, iPos As Short
        Dim TableName As String = ""
        Dim sNomeTabela As String = ""
        Dim slError As String = ""
        Dim iContador As Short
        Dim Percentual As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""
        Dim stPos As New Stack(Of Integer)
        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 638"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Steps whose column already exists are skipped, so the bar can stop short. For example,
        ' only SAU_EXAME_INDIV's three statements give 20, 40 and 60 before TerminarX sets 100.
        Percentual = 100 / 5
        iContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(Percentual * 1))
        VB6Methods.DoEvents6()

        ' Cria Tablespaces para Oracle
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            TableName = "Solicitação Tablespaces"

            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack638 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' TRATA VARIÁVEIS DO TIPO DE BANCO UTILIZADO NESTA ROTINA
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Traz as alterações do 608
        slError = fSvcPack608()
        ' Any non-blank text from pack 608 counts as failure; it is returned unchanged and the
        ' function ends through Terminar before touching EXAME_MEDICO.
        If Trim(slError) <> "" Then
            fSvcPack638 = slError
            GoTo Terminar
        End If

        ' Only the first of the three new columns is checked; if it exists, the whole ALTER is
        ' skipped.
        If fSeJaExisteColuna("EXAME_MEDICO", "exmExmMedCplMenor18") = False Then
            TableName = "Alterando EXAME_MEDICO"
            ' sInc and sAP open the add-column clause and sFP closes it; fTpDado's last argument
            ' is 3 for each column but the last, which gets 4.
            mSQLAtualiza = "ALTER TABLE EXAME_MEDICO" & sInc & sAP
            mSQLAtualiza = mSQLAtualiza & "exmExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "exmExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "exmExmMedCplMaior45 " & fTpDado(3, 0, False, 4)
            mSQLAtualiza = mSQLAtualiza & sFP
            ' Code 1 is pushed before jumping, so after execution the pop returns to Retorno1 and
            ' the next check runs.
            stPos.Push(1)
            GoTo Executa
        End If
' Also reached by falling through when EXAME_MEDICO already has the column.
Retorno1:
        If fSeJaExisteColuna("SAU_LOT_CARGO_EXAME", "sleExmMedCplMenor18") = False Then
            TableName = "Alterando SAU_LOT_CARGO_EXAME"
            mSQLAtualiza = "ALTER TABLE SAU_LOT_CARGO_EXAME" & sInc & sAP
            mSQLAtualiza = mSQLAtualiza & "sleExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "sleExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "sleExmMedCplMaior45 " & fTpDado(3, 0, False, 4)
            mSQLAtualiza = mSQLAtualiza & sFP
            stPos.Push(2)
            GoTo Executa
        End If
Retorno2:
        ' SAU_EXAME_INDIV has its own check, so it is altered and the service is recorded even
        ' when SAU_LOT_CARGO_EXAME already has its column.
        If fSeJaExisteColuna("SAU_EXAME_INDIV", "seiExmMedCplMenor18") = False Then
            TableName = "Alterando SAU_EXAME_INDIV"
            mSQLAtualiza = "ALTER TABLE SAU_EXAME_INDIV" & sInc & sAP
            mSQLAtualiza = mSQLAtualiza & "seiExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "seiExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "seiExmMedCplMaior45 " & fTpDado(3, 0, False, 4)
            mSQLAtualiza = mSQLAtualiza & sFP
            stPos.Push(3)
            GoTo Executa
Retorno3:
            ' The matching row is deleted before the insert, so a rerun still leaves one row for
            ' version 7770 and service 638.
            mSQLAtualiza = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 638"
            stPos.Push(4)
            GoTo Executa
Retorno4:
            ' There is no column list, so the values fill SIS_CONTROLE_SERVICO's columns in table
            ' order: version text, service number, date.
            mSQLAtualiza = "INSERT INTO SIS_CONTROLE_SERVICO"
            mSQLAtualiza = mSQLAtualiza & " VALUES "
            mSQLAtualiza = mSQLAtualiza & "("
            mSQLAtualiza = mSQLAtualiza & "'7770'"
            mSQLAtualiza = mSQLAtualiza & ",638"
            ' Today is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit,
            ' which builds the date text placed in the statement.
            mSQLAtualiza = mSQLAtualiza & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
            mSQLAtualiza = mSQLAtualiza & ")"
            stPos.Push(5)
            GoTo Executa
' Falls out of the If into TerminarX, which sets the final progress and the empty result.
Retorno5:
        End If

TerminarX:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack638 = ""
Terminar:
        oProg.CR_Termina()
        Exit Function

TrataErro:

        ' For the DELETE and INSERT, TableName still reads Alterando SAU_EXAME_INDIV, so their
        ' errors are reported under that process name.
        slError = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & TableName & vbNewLine & mSQLAtualiza

        If VB6Methods.MsgBox6(slError & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack638 = slError
        Resume Terminar

' Shared execute block, reached only by GoTo. It sits after Exit Function and the handler, whose
' Resume always jumps away, so nothing falls into it.
Executa:
        Call AtualizaPostgres(mSQLAtualiza)
        mHdlADO.Execute(mSQLAtualiza)

        ' This function issues only ALTER, DELETE and INSERT, so InStr returns 0 and the
        ' table-name step never runs here.
        If mClasseBD = 0 Then
            iPos = InStr(mSQLAtualiza, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                i = InStr(mSQLAtualiza, "(")
                sNomeTabela = Trim(Mid(mSQLAtualiza, iPos + Len("CREATE " & mTableComplemento & " TABLE"), i - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iContador = iContador + 1
        ' Each executed statement adds 20, whichever statement it is.
        iPos = oProg.CR_SetProgresso(TableName, CShort(iContador * Percentual))
        VB6Methods.DoEvents6()

        If stPos.Count = 0 Then
            Call Err.Raise(3)
        End If

        ' Each code returns to the label right after the GoTo that pushed it. A failed Execute
        ' resumed with Yes also arrives here with its code still pushed, so the remaining checks
        ' still run.
        Select Case stPos.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case Else
                Exit Function
        End Select

    End Function

    ''' <summary>
    ''' Adds Mobility columns to PESSOA_FISICA and payment columns to PESSOA_FUNC, fills one column
    ''' in each table, and creates CAD_BRANCH. Each of the three blocks is checked separately,
    ''' giving up to five statements.
    ''' </summary>
    Public Function fSvcPack639() As String
        Dim mSQLAtualiza As String = ""
        Dim i As Short, iPos As Short
        Dim TableName As String = ""
        Dim sNomeTabela As String = ""
        Dim slError As String = ""
        Dim iContador As Short
        Dim Percentual As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sAlt As String = ""
        Dim stPos As New Stack(Of Integer)
        On Error GoTo TrataErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 639"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Percentual = 100 / 5
        iContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(Percentual * 1))
        VB6Methods.DoEvents6()

        ' Cria Tablespaces para Oracle
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            TableName = "Solicitação Tablespaces"

            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack639 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' TRATA VARIÁVEIS DO TIPO DE BANCO UTILIZADO NESTA ROTINA
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only pfiMobilityId is checked; finding it skips both the ALTER and the UPDATE that
        ' follows.
        If fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityId") = False Then
            TableName = "Alterando PESSOA_FISICA"
            mSQLAtualiza = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            mSQLAtualiza = mSQLAtualiza & "pfiMobilityId " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "pfiMobilityInicio " & fTpDado(8, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "pfiMobilityFinal " & fTpDado(8, 0, False, 4)
            mSQLAtualiza = mSQLAtualiza & sFP
            stPos.Push(1)
            GoTo Executa
' Retorno1 is inside the If, so it is reached only by the pop after the ALTER and never when the
' column already exists.
Retorno1:
            ' Runs only on the pass that added the column and sets pfiMobilityId to 0 on every
            ' row.
            mSQLAtualiza = "UPDATE PESSOA_FISICA SET pfiMobilityId = 0"
            stPos.Push(2)
            GoTo Executa
        End If
' Reached both after the UPDATE and directly when PESSOA_FISICA already had the column.
Retorno2:
        If fSeJaExisteColuna("PESSOA_FUNC", "pfuExpCodBancoPgto") = False Then
            TableName = "Alterando PESSOA_FUNC"
            mSQLAtualiza = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            mSQLAtualiza = mSQLAtualiza & "pfuExpCodBancoPgto " & fTpDado(10, 8, False, 3)
            mSQLAtualiza = mSQLAtualiza & "pfuExpNroDigCCorrente " & fTpDado(10, 20, False, 3)
            mSQLAtualiza = mSQLAtualiza & "pfuMandTimeRep " & fTpDado(3, 0, False, 3)
            mSQLAtualiza = mSQLAtualiza & "pfuBranch " & fTpDado(3, 0, False, 4)
            mSQLAtualiza = mSQLAtualiza & sFP
            stPos.Push(3)
            GoTo Executa
Retorno3:
            ' Sets pfuMandTimeRep to 1 on every row right after it is added; the other three new
            ' columns are not filled.
            mSQLAtualiza = "UPDATE PESSOA_FUNC SET pfuMandTimeRep = 1"
            stPos.Push(4)
            GoTo Executa
        End If
Retorno4:
        ' Checked on its own, whether or not the two ALTER blocks ran.
        If fSeJaExisteTabela("CAD_BRANCH") = False Then
            TableName = "Criando CAD_BRANCH"
            mSQLAtualiza = "CREATE " & mTableComplemento & " TABLE CAD_BRANCH ("
            mSQLAtualiza = mSQLAtualiza & " brhCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQLAtualiza = mSQLAtualiza & " brhCodBranch " & fTpDado(3, 0, True, 0)
            mSQLAtualiza = mSQLAtualiza & " brhDescricao " & fTpDado(10, 70, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndRua " & fTpDado(10, 70, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndNumero " & fTpDado(10, 20, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndComplem " & fTpDado(10, 30, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndBairro " & fTpDado(10, 70, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndCidade " & fTpDado(10, 70, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndEstado " & fTpDado(10, 2, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhEndCEP " & fTpDado(10, 8, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhTelefone " & fTpDado(10, 20, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhRamal " & fTpDado(10, 10, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhFax " & fTpDado(10, 20, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhHabilitado " & fTpDado(3, 0, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhCodTipoLogradouro " & fTpDado(10, 2, False, 0)
            mSQLAtualiza = mSQLAtualiza & " brhTipoLogradouro " & fTpDado(10, 20, False, 0)
            mSQLAtualiza = mSQLAtualiza & " CONSTRAINT PK_CADBRANCH "
            mSQLAtualiza = mSQLAtualiza & " PRIMARY KEY(brhCodEmpresa, brhCodBranch) "
            If mClasseBD = 1 Then
                mSQLAtualiza = mSQLAtualiza & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQLAtualiza = mSQLAtualiza & ") TABLESPACE " & gsTSDADOS
            Else
                mSQLAtualiza = mSQLAtualiza & ")"
            End If
            ' Code 5 returns to Retorno5, which falls out of the If into TerminarX.
            stPos.Push(5)
            GoTo Executa
Retorno5:
        End If

TerminarX:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack639 = ""
Terminar:
        oProg.CR_Termina()
        Exit Function

' The prompt and resume behave as in fSvcPack637; after a resumed failure the remaining blocks
' still run.
TrataErro:

        slError = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & TableName & vbNewLine & mSQLAtualiza

        If VB6Methods.MsgBox6(slError & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack639 = slError
        Resume Terminar

Executa:
        Call AtualizaPostgres(mSQLAtualiza)
        mHdlADO.Execute(mSQLAtualiza)

        ' CAD_BRANCH is the only CREATE here, so with mClasseBD 0 it is the only table name passed
        ' to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iPos = InStr(mSQLAtualiza, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                i = InStr(mSQLAtualiza, "(")
                sNomeTabela = Trim(Mid(mSQLAtualiza, iPos + Len("CREATE " & mTableComplemento & " TABLE"), i - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iContador = iContador + 1
        iPos = oProg.CR_SetProgresso(TableName, CShort(iContador * Percentual))
        VB6Methods.DoEvents6()

        If stPos.Count = 0 Then
            Call Err.Raise(3)
        End If

        ' Codes 1 to 5 map to Retorno1 to Retorno5, and each was pushed just before the GoTo
        ' Executa that precedes its label.
        Select Case stPos.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case Else
                Exit Function
        End Select

    End Function

End Module
