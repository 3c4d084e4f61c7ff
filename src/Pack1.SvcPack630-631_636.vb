' Three database update steps, 630, 631 and 636, each bring the schema to a given level while
' driving the shared progress window oProg until CR_Termina closes it. Each function builds one
' SQL statement at a time, pushes a step number onto a local Stack and jumps to proximocontrole.
' There the text is executed, progress advances, the number is popped and control jumps to the
' next step, working as a hand-made call and return. With mClasseBD = 1, both tablespace names are
' asked for first if either is blank. Errors land in PrepararErro, where the user either continues
' or stops; an empty result means the function reached its finishing label.
Imports VBLibrary.VB6Methods

Partial Module Pack1
    ''' <summary>
    ''' Creates REMAG_TRAB_RATEIO and then REMAG_TRAB_LOTAC, each only when fSeJaExisteTabela
    ''' reports it absent. A table that exists is skipped by falling through to the next label, so a
    ''' second run issues no CREATE. Returns the tablespace message if none are supplied, or the
    ''' error text if the user stops.
    ''' </summary>
    Function fSvcPack630() As String
        Dim lsSql As String = ""
        Dim lsProcesso As String = ""
        Dim lsNomeTab As String = ""
        Dim liTam As Short
        Dim lrQde As Double
        Dim lsMsgErro As String = ""
        Dim liPosIni, liPosFim As Short
        Dim lsMsgErroCriarTab As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""

        ' Holds the label number to return to after proximocontrole runs a statement; each push is
        ' matched by one pop there.
        Dim lPilhaRetorno As New Stack(Of Integer)

        On Error GoTo PrepararErro
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 630"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed statement sets the bar to liTam times lrQde, about 3.33. The check shows
        ' 3.33, the first CREATE 3.33 and the second 6.67, and then LBL0 sets 100.
        lrQde = 15 / 4.5
        liTam = 0
        oProg.CR_SetProgresso("Verificação", 1 * lrQde)
        DoEvents6()

        'assinala a criação do arquivo temporário no servidor.

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Reached when mClasseBD is 1 and a tablespace name is blank. If gfTSStatus is still
            ' false after SPTablespace, the function closes the progress window itself and returns
            ' before any SQL runs, since the CREATE text embeds those names.
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack630 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Formatação específica do banco de dados
        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)


        If Not fSeJaExisteTabela("REMAG_TRAB_RATEIO") Then
            lsProcesso = "Criando REMAG_TRAB_RATEIO"
            ' No comma is added between column entries here, so any separator has to come from the
            ' text fTpDado returns; the constraint clause follows the last column directly.
            lsSql = "CREATE " & mTableComplemento & " TABLE REMAG_TRAB_RATEIO "

            lsSql &= "("

            lsSql &= "rmtCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSql &= "rmtCodPessoa " & fTpDado(4, 0, True, 0)
            lsSql &= "rmtTpInscrEmpr " & fTpDado(3, 0, False, 0)
            lsSql &= "rmtNroFilial " & fTpDado(3, 0, True, 0)
            lsSql &= "rmtInscrEmpr " & fTpDado(10, 20, False, 0)
            lsSql &= "rmtTpInscrTom " & fTpDado(3, 0, False, 0)
            lsSql &= "rmtInscrTom " & fTpDado(10, 20, True, 0)
            lsSql &= "rmtInscrColab " & fTpDado(10, 15, False, 0)
            lsSql &= "rmtDtAdmissao " & fTpDado(8, 0, False, 0)
            lsSql &= "rmtCodGrps " & fTpDado(3, 0, False, 0)
            lsSql &= "rmtReserva " & fTpDado(10, 30, False, 0)

            lsSql &= "CONSTRAINT PK_REMTRBRAT "
            lsSql &= "PRIMARY KEY(rmtCodEmpresa, rmtCodPessoa, rmtNroFilial, rmtInscrTom) "

            ' The parenthesis closes after USING INDEX TABLESPACE, so that clause stays inside the
            ' table body, attached to the primary key, while the table itself gets gsTSDADOS.
            If mClasseBD = 1 Then
                lsSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSql &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSql &= ")"
            End If

            ' After execution, target 1 resumes at LBL1. Without the push, proximocontrole would
            ' find an empty stack and raise error 3.
            lPilhaRetorno.Push(1)
            GoTo proximocontrole
        End If


LBL1:
        If Not fSeJaExisteTabela("REMAG_TRAB_LOTAC") Then
            lsProcesso = "Criando REMAG_TRAB_LOTAC"
            lsSql = "CREATE " & mTableComplemento & " TABLE REMAG_TRAB_LOTAC "

            lsSql &= "("

            lsSql &= "rtlCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSql &= "rtlCodPessoa " & fTpDado(4, 0, True, 0)
            lsSql &= "rtlNroFilial " & fTpDado(3, 0, True, 0)
            lsSql &= "rtlCodLotacao " & fTpDado(10, 20, True, 0)
            lsSql &= "rtlInscrTom " & fTpDado(10, 20, False, 0)

            lsSql &= "CONSTRAINT PK_REMTRBLOT "
            lsSql &= "PRIMARY KEY(rtlCodEmpresa, rtlCodPessoa, rtlNroFilial, rtlCodLotacao) "

            If mClasseBD = 1 Then
                lsSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                lsSql &= ") TABLESPACE " & gsTSDADOS
            Else
                lsSql &= ")"
            End If
            ' Target 2 leads to LBL0, which finishes the function.
            lPilhaRetorno.Push(2)
            GoTo proximocontrole
        End If

LBL0:
        ' Both the create path and the already-exists path converge here.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack630 = ""
LblSaida:
        oProg.CR_Termina()

        Exit Function

PrepararErro:
        ' The message carries the error number, description, step name and the SQL text. Yes
        ' resumes at the statement after the one that failed, so a failed Execute still advances
        ' progress and pops the stack, moving on to the next step. No returns the message and
        ' resumes at LblSaida, so the progress window is still closed.
        lsMsgErroCriarTab = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        If MsgBox6(lsMsgErroCriarTab & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next  'funcao continua a execucao da propria funcao com o proximo comando.
        Else
            fSvcPack630 = lsMsgErroCriarTab
            Resume LblSaida
        End If

proximocontrole:
        'Chamar a função que atualiza a base de dados
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)


        If mClasseBD = 0 Then
            ' Only for mClasseBD 0 and only for CREATE statements is the table name taken as the
            ' trimmed text between the CREATE ... TABLE prefix and the first "(". With the prefix
            ' at position 1 and P characters long, "(" sits at P+19 for REMAG_TRAB_LOTAC. Mid then
            ' takes 18 characters from P+1, " REMAG_TRAB_LOTAC ", and Trim leaves the name.
            liPosIni = InStr(lsSql, "CREATE " & mTableComplemento & " TABLE")
            If liPosIni Then
                liPosFim = InStr(lsSql, "(")
                lsNomeTab = Trim(Mid(lsSql, liPosIni + Len("CREATE " & mTableComplemento & " TABLE"), liPosFim - liPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTab)
            End If
        End If


        liTam += 1
        liPosIni = oProg.CR_SetProgresso(lsProcesso, liTam * lrQde)
        DoEvents6()

        ' An empty stack means proximocontrole was reached with no pushed return target; error 3
        ' sends control to PrepararErro.
        If lPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pop returns the latest push, sending control to the label after the step just executed.
        Select Case lPilhaRetorno.Pop
            Case 1
                GoTo LBL1
            Case 2
                GoTo LBL0

        End Select


    End Function

    ''' <summary>
    ''' Adds UsuarioAprovador01 and 02 to RGL_LOG_APROVACAO, then replaces the SIS_CONTROLE_SERVICO
    ''' row for version '7770' and service 631 with one dated today. If the first column already
    ''' exists, both control-row statements are skipped as well. The chain is ALTER (push 1), DELETE
    ''' at LBL0 (push 2), INSERT at LBL1 (push 3), then the finish at LBL2.
    ''' </summary>
    Function fSvcPack631() As String
        Dim lsSql As String = ""
        Dim liPosIni, liPosFim As Short
        Dim lsProcesso As String = ""
        Dim lsNomeTab As String = ""
        Dim lsMsgErro As String = ""
        Dim lsAP As String = ""
        Dim lsMsgErroCriarTab As String = ""
        Dim lsFP As String = ""
        Dim lsInc As String = ""


        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)


        On Error GoTo PrepararErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 631"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With


        Dim liTam As Short, lrQde As Double

        ' Three statements count toward progress (the ALTER and the two control-row statements), so
        ' each moves the bar by a third.
        lrQde = 100 / 3
        liTam = 0
        ' The check shows 33.3, the ALTER also 33.3 (liTam 1), the DELETE 66.7 and the INSERT 100.
        oProg.CR_SetProgresso("Verificação", 1 * lrQde)
        DoEvents6()

        'assinala a criação do arquivo temporário no servidor.

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack631 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Formatação específica do banco de dados
        InicializaVariaveis(lsMsgErroCriarTab, lsInc, lsAP, lsFP)

        ' A non-blank result from fSvcPack608 becomes this function's result and skips all SQL
        ' below, though LblSaida still closes the progress window.
        lsMsgErro = fSvcPack608()
        If Trim(lsMsgErro) <> "" Then
            fSvcPack631 = lsMsgErro
            GoTo LblSaida
        End If

        ' Only UsuarioAprovador01 is checked; if it is present, control goes straight to LBL2.
        If Not fSeJaExisteColuna("RGL_LOG_APROVACAO", "UsuarioAprovador01") Then
            lsProcesso = "Alterando RGL_LOG_APROVACAO"
            lsSql = "ALTER TABLE RGL_LOG_APROVACAO"
            lsSql &= lsInc
            lsSql &= lsAP
            ' lsInc, lsAP and lsFP, filled by InicializaVariaveis, frame the column list. The last
            ' column passes 4 as fTpDado's final argument, where the earlier one passes 3.
            lsSql &= "UsuarioAprovador01 " & fTpDado(10, 15, False, 3)
            lsSql &= "UsuarioAprovador02 " & fTpDado(10, 15, False, 4)
            lsSql &= lsFP
            lPilhaRetorno.Push(1)
            GoTo proximocontrole
        Else
            GoTo LBL2
        End If


LBL0:
        ' Deleting first means the INSERT at LBL1 leaves one row for '7770' and 631 rather than
        ' adding another on each run.
        lsSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 631"
        lPilhaRetorno.Push(2)
        GoTo proximocontrole

LBL1:
        ' With no column list, the values must follow SIS_CONTROLE_SERVICO's column order. Today's
        ' date is formatted day/month/year and passed with mClasseBD to CR_fFormatDataEdit for the
        ' literal.
        lsSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        lsSql &= " VALUES "
        lsSql &= "("
        lsSql &= "'7770'"
        lsSql &= ",631"
        lsSql &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")

        lsSql &= ")"
        lPilhaRetorno.Push(3)
        GoTo proximocontrole

LBL2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack631 = ""
LblSaida:
        oProg.CR_Termina()

        Exit Function

PrepararErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        ' A Yes after a failed ALTER still continues into the DELETE and INSERT, so the control
        ' row is rewritten even when the columns were not added.
        If MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next  'funcao continua a execucao da propria funcao com o proximo comando.
        Else
            fSvcPack631 = lsMsgErro
            Resume LblSaida
        End If

proximocontrole:
        'Chamar a função que atualiza a base de dados
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' Every statement here is an ALTER, DELETE or INSERT, so InStr finds no CREATE prefix
            ' and sSetPermiteStrNula is not called.
            liPosIni = InStr(lsSql, "CREATE " & mTableComplemento & " TABLE")
            If liPosIni Then
                liPosFim = InStr(lsSql, "(")
                lsNomeTab = Trim(Mid(lsSql, liPosIni + Len("CREATE " & mTableComplemento & " TABLE"), liPosFim - liPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTab)
            End If
        End If


        liTam = liTam + 1
        liPosIni = oProg.CR_SetProgresso(lsProcesso, liTam * lrQde)
        DoEvents6()

        If lPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Targets 1, 2 and 3 chain the ALTER to the DELETE, the DELETE to the INSERT and the
        ' INSERT to the finish.
        Select Case lPilhaRetorno.Pop
            Case 1
                GoTo LBL0

            Case 2
                GoTo LBL1

            Case 3
                GoTo LBL2
        End Select
    End Function


    ''' <summary>
    ''' Adds six flag columns to PESSOA_CANDIDATO when pcaPossuiCarro is missing, following the same
    ''' order as fSvcPack631. fSvcPack608 runs first, then the ALTER, then a DELETE and INSERT of
    ''' the SIS_CONTROLE_SERVICO row for '7770' and 636, then the finish at LBL2.
    ''' </summary>
    Function fSvcPack636() As String
        Dim lsSql As String = ""
        Dim liPosIni, liPosFim As Short
        Dim lsProcesso As String = ""
        Dim lsNomeTab As String = ""
        Dim lsMsgErro As String = ""
        Dim lsAP As String = ""
        Dim lsMsgErroCriarTab As String = ""
        Dim lsFP As String = ""
        Dim lsInc As String = ""


        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)


        On Error GoTo PrepararErro

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 636"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With


        Dim liTam As Short, lrQde As Double

        lrQde = 100 / 3
        liTam = 0
        ' Progress matches fSvcPack631: 33.3 after the check and after the ALTER, 66.7 after the
        ' DELETE and 100 after the INSERT.
        oProg.CR_SetProgresso("Verificação", 1 * lrQde)
        DoEvents6()

        'assinala a criação do arquivo temporário no servidor.

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack636 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Formatação específica do banco de dados
        InicializaVariaveis(lsMsgErroCriarTab, lsInc, lsAP, lsFP)

        lsMsgErro = fSvcPack608()
        If Trim(lsMsgErro) <> "" Then
            fSvcPack636 = lsMsgErro
            GoTo LblSaida
        End If
        ' Only pcaPossuiCarro is checked; when it exists, the ALTER and both control-row
        ' statements are skipped.
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaPossuiCarro") Then
            lsProcesso = "Alterando PESSOA_CANDIDATO"
            lsSql = "ALTER TABLE PESSOA_CANDIDATO"
            lsSql &= lsInc
            lsSql &= lsAP
            ' The last column passes 4 as fTpDado's final argument, the earlier five pass 3.
            lsSql &= "pcaPossuiCarro " & fTpDado(3, 0, False, 3)
            lsSql &= "pcaPossuiMoto " & fTpDado(3, 0, False, 3)
            lsSql &= "pcaExerceAtivCarro " & fTpDado(3, 0, False, 3)
            lsSql &= "pcaExerceAtivMoto " & fTpDado(3, 0, False, 3)
            lsSql &= "pcaHabRegulCarro " & fTpDado(3, 0, False, 3)
            lsSql &= "pcaHabRegulMoto " & fTpDado(3, 0, False, 4)
            lsSql &= lsFP
            lPilhaRetorno.Push(1)
            GoTo proximocontrole
        Else
            GoTo LBL2
        End If


LBL0:
        ' The service number here must match the one in the INSERT below, or the DELETE would not
        ' remove the row an earlier run inserted.
        lsSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 636"
        lPilhaRetorno.Push(2)
        GoTo proximocontrole

LBL1:
        lsSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        lsSql &= " VALUES "
        lsSql &= "("
        lsSql &= "'7770'"
        lsSql &= ",636"
        lsSql &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        lsSql &= ")"

        lPilhaRetorno.Push(3)
        GoTo proximocontrole

LBL2:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack636 = ""
LblSaida:
        oProg.CR_Termina()

        Exit Function

PrepararErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSql
        ' Because Yes resumes after the failing statement, the stack chain can still reach LBL2
        ' and return an empty string.
        If MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next  'funcao continua a execucao da propria funcao com o proximo comando.
        Else
            fSvcPack636 = lsMsgErro
            Resume LblSaida
        End If

proximocontrole:
        'Chamar a função que atualiza a base de dados
        AtualizaPostgres(lsSql)

        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' As in fSvcPack631, no statement here is a CREATE, so this block is passed over.
            liPosIni = InStr(lsSql, "CREATE " & mTableComplemento & " TABLE")
            If liPosIni Then
                liPosFim = InStr(lsSql, "(")
                lsNomeTab = Trim(Mid(lsSql, liPosIni + Len("CREATE " & mTableComplemento & " TABLE"), liPosFim - liPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTab)
            End If
        End If


        liTam = liTam + 1
        liPosIni = oProg.CR_SetProgresso(lsProcesso, liTam * lrQde)
        DoEvents6()

        If lPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case lPilhaRetorno.Pop
            Case 1
                GoTo LBL0

            Case 2
                GoTo LBL1

            Case 3
                GoTo LBL2
        End Select
    End Function

End Module
