' Four database update steps for version '7770'. Pack 801 gives each person whose type has
' tppTipoFisJur = 2 a PESSOA_JURIDICA row. Pack 802 clears depESPlanPrivSaude on dependants, 804
' alters ESO_S1280_INFO_COMPL_PERIODIC for verProc, and 810 may alter PESSOA_FIS_FUNC for four
' columns. Each function drives the shared oProg progress window, may first prompt for
' tablespaces, and then records itself in SIS_CONTROLE_SERVICO by deleting and re-inserting its
' control row. Statements run through a local Sql_Exec block reached by GoTo, with a Stack(Of
' Integer) of return codes standing in for GoSub/Return. The result is an empty string on success,
' or the error or tablespace message otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack2
	
#Region " Versão 7.7.7.0 "
#Region " Pack Rel. 80  "
#Region " Imposto Sindical "

	''' <summary>
	''' Completes PESSOA_JURIDICA for type-2 persons, then writes the control row for pack 801.
	''' </summary>
	Public Function fSvcPack801() As String

        ' Before each GoTo Sql_Exec a label number is pushed, and Sql_Exec pops it to jump back; a
        ' missing or wrong push sends control to the wrong label or raises error 3.
        Dim oGoSub As New Stack(Of Integer)

        ' From here on any runtime error, including the Err.Raise inside Sql_Exec, goes to
        ' ErrTrap.
        On Error GoTo ErrTrap

        Dim oRs, oRs2 As ADODB.Recordset
        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sMensagem As String = ""
        ' This counter is an Integer, so it can count every row of a large loop.
        Dim iNumReg As Integer
        Dim vPercent As Double
        Dim iPosIni, iPosFim As Short
        Dim sTableNome As String = ""

        ' The progress window is configured before any query so every later CR_SetProgresso call,
        ' and CR_Termina on every exit path, acts on it.
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #801"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        sSql = "SELECT Count(pesCodpessoa) as TotReg "
        sSql = sSql & "FROM PESSOA_PESS,TIPO_PESSOA "
        sSql = sSql & "WHERE tppCodTipoPessoa = pesTipoPessoa "
        sSql = sSql & "AND tppTipoFisJur = 2"
        oRs = mHdlADO.Execute(sSql, , 0)
        ' Each row's share of the bar: with 200 matching persons vPercent is 0.5, so the 200th row
        ' reports 100.
        vPercent = 100 / oRs.Fields("TotReg").Value
        iNumReg = 0

        ' Shows one row's share under "Verificação" before any work starts.
        oProg.CR_SetProgresso("Verificação", vPercent * 1)
        DoEvents6()


        ' The tablespace prompt comes before any change, so cancelling it leaves the data
        ' untouched.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            'Solicita informação para criação das Tablespaces
            sProcesso = "Solicitação Tablespaces"
            ' Shown with style 1 (modal), so gfTSStatus is only read after the dialog closes.
            SPTablespace.Show(1, Nothing)


            If gfTSStatus = False Then
                fSvcPack801 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        sSql = "SELECT pesCodpessoa FROM PESSOA_PESS,TIPO_PESSOA "
        sSql = sSql & "WHERE tppCodTipoPessoa = pesTipoPessoa "
        sSql = sSql & "AND tppTipoFisJur = 2"
        ' The count recordset is closed before oRs is reused for the row list.
        sFechaRecordset769(oRs)
        oRs = mHdlADO.Execute(sSql, , 0)
        Do While Not oRs.EOF
            ' The existence check makes reruns harmless: persons who already have a
            ' PESSOA_JURIDICA row get no second insert. The code is concatenated unquoted, so it
            ' is treated as a number.
            sSql = "SELECT * FROM PESSOA_JURIDICA WHERE pjuCodPessoa = " & oRs.Fields("pesCodpessoa").Value
            oRs2 = mHdlADO.Execute(sSql, , 0)
            If oRs2.EOF Then
                sSql = "INSERT INTO PESSOA_JURIDICA "
                sSql = sSql & "("
                sSql = sSql & "pjuCodPessoa"
                sSql = sSql & ")"
                sSql = sSql & " VALUES "
                sSql = sSql & "(" & oRs.Fields("pesCodpessoa").Value & ")"
                ' These inserts call mHdlADO.Execute directly and bypass Sql_Exec, so
                ' AtualizaPostgres and the return stack are not involved for them.
                mHdlADO.Execute(sSql)
            End If
            sFechaRecordset769(oRs2)

            iNumReg = iNumReg + 1
            ' sProcesso is still empty here unless the tablespace dialog ran, so that is the label
            ' shown with each row's progress.
            iPosIni = oProg.CR_SetProgresso(sProcesso, iNumReg * vPercent)

            oRs.MoveNext()
        Loop
        sFechaRecordset769(oRs)

        ' Deleting first means a rerun replaces, rather than duplicates, the control row for
        ' version '7770', pack 801.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 801"
        oGoSub.Push(1)
        GoTo Sql_Exec

Retorno_1:
        ' With no column list, this relies on SIS_CONTROLE_SERVICO having version, service number
        ' and date as its columns in that order.
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",801"
        ' Today's date is formatted as dd/mm/yyyy and handed with mClasseBD to CR_fFormatDataEdit,
        ' so the date literal can vary by database class.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        oGoSub.Push(2)
        GoTo Sql_Exec

' Reached only from Sql_Exec after the control-row insert; the empty result signals success to the
' caller.
Terminar:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack801 = ""
Fim:
        oProg.CR_Termina()


        Exit Function
' Shows error number, description, current process and the SQL being run, and lets the user
' continue or stop.
ErrTrap:

        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues at the statement after the failing one. If mHdlADO.Execute in
            ' Sql_Exec fails, the Oracle check and the stack pop still run, so the remaining steps
            ' go on.
            Resume Next
        Else
            fSvcPack801 = sMensagem
            ' Answering No returns the message and goes to Fim, so the progress window is still
            ' closed.
            Resume Fim
        End If

' Shared statement runner: AtualizaPostgres is called with the SQL before it is executed on
' mHdlADO, then progress is updated and the popped code picks the return label.
Sql_Exec:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        'Se for oracle precisamos ver se a query foi uma create, para atualizar a tabela de complemento
        If mClasseBD = 0 Then
            ' Only when mClasseBD = 0 is the SQL searched for "CREATE <mTableComplemento> TABLE";
            ' InStr is 1-based and returns 0 when absent, which skips the block.
            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSql, "(")
                ' The table name is the text between that phrase and the first "(". Example:
                ' phrase at 1 with length 20 and "(" at 26 gives Mid from 21 for 26 - 1 - 20 = 5
                ' characters, positions 21 to 25.
                sTableNome = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                'Coloca aqui o método que deixa null para que não de problema nas tabelas padrões
                sSetPermiteStrNula(sTableNome)
            End If
        End If

        iNumReg = iNumReg + 1
        ' In this pack every Sql_Exec pass reports 100, since the row loop has already filled the
        ' bar.
        iPosIni = oProg.CR_SetProgresso(sProcesso, 100)
        DoEvents6()
        ' An empty stack means Sql_Exec was reached without a push; error 3 (Return without GoSub)
        ' is raised and handled by ErrTrap.
        If oGoSub.Count = 0 Then Err.Raise(3)
        ' Codes: 1 resumes at Retorno_1 to insert the control row, 2 goes to Terminar.
        Select Case oGoSub.Pop()
            Case 1
                GoTo Retorno_1
            Case 2
                GoTo Terminar
        End Select

    End Function

#End Region
#Region " Desconsidera Matrícula no CTPS "

	''' <summary>
	''' Sets depESPlanPrivSaude to 0 on every dependant where it is 1, then writes the control row
	''' for pack 802.
	''' </summary>
	Public Function fSvcPack802() As String

        Dim oGoSub As New Stack(Of Integer)

        On Error GoTo ErrTrap

        Dim oRs As ADODB.Recordset
        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sMensagem As String = ""
        Dim iNumReg As Integer
        Dim vPercent As Double
        Dim iPosIni, iPosFim As Short
        Dim sTableNome As String = ""

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #802"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        sSql = "SELECT Count(depCodpessoa) as TotReg "
        sSql = sSql & "FROM DEPENDENTE WHERE  depESPlanPrivSaude = 1"
        ' Counts flagged dependants first, both to size the progress steps and to skip all work
        ' when none exist.
        oRs = mHdlADO.Execute(sSql, , 0)
        ' With no flagged dependants, this jumps straight to recording the pack.
        If oRs.Fields("TotReg").Value = 0 Then GoTo Gravar_Controle

        ' Example: 4 flagged dependants give vPercent 25, so the loop reports 25, 50, 75 and 100.
        vPercent = 100 / oRs.Fields("TotReg").Value
        iNumReg = 0

        oProg.CR_SetProgresso("Verificação", vPercent * 1)
        DoEvents6()


        ' When the count is zero the jump to Gravar_Controle also skips this tablespace prompt.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            'Solicita informação para criação das Tablespaces
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)


            If gfTSStatus = False Then
                fSvcPack802 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' oRs is reassigned to the full row list; the count recordset is not used again.
        sSql = "SELECT * FROM DEPENDENTE WHERE depESPlanPrivSaude = 1"
        oRs = mHdlADO.Execute(sSql, , 0)
        Do While Not oRs.EOF
            ' Each update is keyed on both depCodPessoa and depNroDepend, so only that one
            ' dependant row changes.
            sSql = "UPDATE DEPENDENTE SET depESPlanPrivSaude = 0"
            sSql = sSql & " WHERE depCodPessoa = " & oRs.Fields("depCodPessoa").Value
            sSql = sSql & " AND depNroDepend = " & oRs.Fields("depNroDepend").Value
            mHdlADO.Execute(sSql)

            iNumReg = iNumReg + 1
            iPosIni = oProg.CR_SetProgresso(sProcesso, iNumReg * vPercent)

            oRs.MoveNext()
        Loop

' Both the normal path and the zero-count jump arrive here.
Gravar_Controle:
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 802"
        oGoSub.Push(1)
        GoTo Sql_Exec

Retorno_1:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",802"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        oGoSub.Push(2)
        GoTo Sql_Exec

Terminar:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack802 = ""
Fim:
        oProg.CR_Termina()


        Exit Function
ErrTrap:

        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack802 = sMensagem
            Resume Fim
        End If

Sql_Exec:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        'Se for oracle precisamos ver se a query foi uma create, para atualizar a tabela de complemento
        If mClasseBD = 0 Then
            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSql, "(")
                sTableNome = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                'Coloca aqui o método que deixa null para que não de problema nas tabelas padrões
                sSetPermiteStrNula(sTableNome)
            End If
        End If

        iNumReg = iNumReg + 1
        ' When the count was zero, vPercent and iNumReg stay 0, so these calls report 0 until
        ' Terminar sets 100.
        iPosIni = oProg.CR_SetProgresso(sProcesso, iNumReg * vPercent)
        DoEvents6()
        If oGoSub.Count = 0 Then Err.Raise(3)
        Select Case oGoSub.Pop()
            Case 1
                GoTo Retorno_1
            Case 2
                GoTo Terminar
        End Select

    End Function

#End Region
#Region " Implementação de tabela de complemento para S-1280 "

	''' <summary>
	''' Runs an ALTER TABLE on ESO_S1280_INFO_COMPL_PERIODIC for a verProc column, then writes the
	''' control row for pack 804.
	''' </summary>
	Public Function fSvcPack804() As String

        Dim oGoSub As New Stack(Of Integer)

        On Error GoTo ErrTrap

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sMensagem As String = ""
        Dim iNumReg As Short
        Dim vPercent As Double
        Dim iPosIni, iPosFim As Short
        Dim sTableNome As String = ""

        'Inicializações do SQL dos campos (MSSQLSERVER)
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #804"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."


        ' Three Sql_Exec passes (ALTER, DELETE, INSERT), so each is a third of the bar.
        vPercent = 100 / 3
        oProg.CR_SetProgresso("Verificação", vPercent * 1)
        DoEvents6()


        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            'Solicita informação para criação das Tablespaces
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)


            If gfTSStatus = False Then
                fSvcPack804 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If


        'Inicialização de Variaveis nas Packages
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The statement is put together as table name, then sAlt and sAP, then column
        ' name and type, then sFP. Changing that order breaks the generated SQL.
        sSql = "ALTER TABLE ESO_S1280_INFO_COMPL_PERIODIC" & sAlt & sAP
        sSql = sSql & "verProc " & fTpDado(10, 20, False, 2) & sFP
        ' Code 1 returns to Retorno_1, which goes on to the control-row delete.
        oGoSub.Push(1)
        GoTo Sql_Exec

Retorno_1:
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 804"
        oGoSub.Push(2)
        GoTo Sql_Exec

Retorno_2:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",804"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        oGoSub.Push(3)
        GoTo Sql_Exec

Terminar:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack804 = ""
Fim:
        oProg.CR_Termina()


        Exit Function
ErrTrap:

        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack804 = sMensagem
            Resume Fim
        End If

Sql_Exec:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        'Se for oracle precisamos ver se a query foi uma create, para atualizar a tabela de complemento
        If mClasseBD = 0 Then
            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSql, "(")
                sTableNome = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                'Coloca aqui o método que deixa null para que não de problema nas tabelas padrões
                sSetPermiteStrNula(sTableNome)
            End If
        End If

        ' iNumReg goes 1, 2, 3 over the three passes, giving about 33.3, 66.7 and 100.
        iNumReg = iNumReg + 1
        iPosIni = oProg.CR_SetProgresso(sProcesso, iNumReg * vPercent)
        DoEvents6()
        If oGoSub.Count = 0 Then Err.Raise(3)
        ' Codes: 1 to Retorno_1, 2 to Retorno_2, 3 to Terminar; each label pushes the next code
        ' before calling Sql_Exec again.
        Select Case oGoSub.Pop()
            Case 1
                GoTo Retorno_1
            Case 2
                GoTo Retorno_2
            Case 3
                GoTo Terminar
        End Select

    End Function

#End Region
#Region " Cadastro trabalhador em outro órgão "

	''' <summary>
	''' Issues up to four ALTER TABLE statements on PESSOA_FIS_FUNC, each guarded by
	''' fSeJaExisteColuna, then writes the control row for pack 810.
	''' </summary>
	Public Function fSvcPack810() As String

        Dim oGoSub As New Stack(Of Integer)

        On Error GoTo ErrTrap

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sMensagem As String = ""
        Dim iNumReg As Short
        Dim vPercent As Double
        Dim iPosIni, iPosFim As Short
        Dim sTableNome As String = ""

        'Inicializações do SQL dos campos (MSSQLSERVER)
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #810"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."


        iNumReg = 0
        ' Up to six Sql_Exec passes (four ALTERs, DELETE, INSERT), about 16.67 each. If every
        ' ALTER is skipped, the bar reaches only about 33.3 before Terminar sets 100.
        vPercent = 100 / 6
        oProg.CR_SetProgresso("Verificação", vPercent * 1)
        DoEvents6()


        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            'Solicita informação para criação das Tablespaces
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)


            If gfTSStatus = False Then
                fSvcPack810 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If


        'Inicialização de Variaveis nas Packages
        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        'Alteração de tabelas (Inclusão de coluna)
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatriculaAnterior") Then

            sProcesso = "Alterando PESSOA_FIS_FUNC"

            ' This ALTER runs only when fSeJaExisteColuna returns True; otherwise nothing is
            ' pushed and control falls straight through to Retorno_1.
            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSql = sSql & "pffESMatriculaAnterior " & fTpDado(10, 50, False, 2) & sFP
            oGoSub.Push(1)
            GoTo Sql_Exec
        End If
' Reached both by falling through the skipped check and by popping code 1. The same pattern
' repeats for the next three columns with codes 2 to 4.
Retorno_1:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMatriculaCedente") Then

            sProcesso = "Alterando PESSOA_FIS_FUNC"

            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSql = sSql & "pffESMatriculaCedente " & fTpDado(10, 50, False, 2) & sFP
            oGoSub.Push(2)
            GoTo Sql_Exec
        End If
Retorno_2:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESMSMatricOrigem") Then

            sProcesso = "Alterando PESSOA_FIS_FUNC"

            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSql = sSql & "pffESMSMatricOrigem " & fTpDado(10, 50, False, 2) & sFP
            oGoSub.Push(3)
            GoTo Sql_Exec
        End If
Retorno_3:
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESmatricTrabSubstituido") Then

            sProcesso = "Alterando PESSOA_FIS_FUNC"

            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSql = sSql & "pffESmatricTrabSubstituido " & fTpDado(10, 50, False, 2) & sFP
            oGoSub.Push(4)
            GoTo Sql_Exec
        End If

' The control-row delete and insert always run, whichever ALTERs were skipped.
Retorno_4:
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 810"
        oGoSub.Push(5)
        GoTo Sql_Exec

Retorno_5:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",810"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        oGoSub.Push(6)
        GoTo Sql_Exec

Terminar:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack810 = ""
Fim:
        oProg.CR_Termina()


        Exit Function
ErrTrap:

        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack810 = sMensagem
            Resume Fim
        End If

Sql_Exec:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        'Se for oracle precisamos ver se a query foi uma create, para atualizar a tabela de complemento
        If mClasseBD = 0 Then
            iPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSql, "(")
                sTableNome = Trim(Mid(sSql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                'Coloca aqui o método que deixa null para que não de problema nas tabelas padrões
                sSetPermiteStrNula(sTableNome)
            End If
        End If

        ' iNumReg counts only the statements actually run. Example: with two ALTERs skipped there
        ' are four passes, ending near 66.7.
        iNumReg = iNumReg + 1
        iPosIni = oProg.CR_SetProgresso(sProcesso, iNumReg * vPercent)
        DoEvents6()
        If oGoSub.Count = 0 Then Err.Raise(3)
        ' Codes 1 to 5 resume at the matching Retorno label and 6 goes to Terminar. A new step
        ' needs a new code here and a matching push.
        Select Case oGoSub.Pop()
            Case 1
                GoTo Retorno_1
            Case 2
                GoTo Retorno_2
            Case 3
                GoTo Retorno_3
            Case 4
                GoTo Retorno_4
            Case 5
                GoTo Retorno_5
            Case 6
                GoTo Terminar
        End Select

    End Function

#End Region

#End Region
#End Region


End Module
