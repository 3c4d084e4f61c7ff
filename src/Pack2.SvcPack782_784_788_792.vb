' Four schema-upgrade routines each bring the database to one update level. Each one creates a
' table or adds columns only when a probe shows they are missing. It returns an empty string on
' success, or a message otherwise. Each routine first sets up the progress window. When mClasseBD
' is 1 and either tablespace global is empty, it asks for tablespaces through SPTablespace, then
' gets the ALTER fragments from InicializaVariaveis. Each routine runs its SQL in one shared block
' reached by GoTo: the step pushes a number on PilhaStatus and jumps there, and the block pops the
' number to jump back, working like GoSub/Return. Any error goes to the Fim handler, where the
' user can continue past the failed statement or stop with the message as the result.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Runs up to two ALTER TABLE statements in a fixed order, RUBRICA_ESOCIAL_PROCESSOS first and
    ''' then ESO_S1010_TAB_RUBRICA. Each is skipped when its first new column already exists, so a
    ''' table that has only some of the group's columns counts as done. Returns "" on success, the
    ''' tablespace message when gfTSStatus is False, or the formatted error when the user chooses
    ''' not to continue.
    ''' </summary>
    Public Function fSvcPack792() As String
        ' Return-address stack for the shared block at Continua_3: 1 goes back to Continua_1 and 2
        ' to Continua_2. Each GoTo into that block comes right after exactly one Push.
        Dim PilhaStatus As New Stack(Of Integer)
        Dim sSqlTmp As String
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sSqlCmd As String
        Dim sTableName As String
        Dim sMsgErro As String
        Dim iPasso As Short
        Dim dPasso As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Every runtime error below, including Err.Raise(3) and failures inside mHdlADO.Execute,
        ' is handled at Fim.
        On Error GoTo Fim

        sSqlTmp = ""
        sMsgErro = ""
        sSqlCmd = ""        'Nome completo do sql atual
        sTableName = ""     'Nome da tabela corrente

        ' Ajusta janela de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 792"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed statement adds dPasso (100 / 2) to the progress value. After two
        ' statements the bar is given 100.
        dPasso = 100 / 2
        iPasso = 0
        ' With dPasso at 50, the bar already reads 50 before any statement runs. One executed
        ' statement sets it to 1 * 50 = 50, and a second sets 2 * 50 = 100.
        oProg.CR_SetProgresso("Verificação", dPasso * 1)
        VB6Methods.DoEvents6()

        'Verifica Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Set before the dialog so that an error raised while it is shown is reported by Fim
            ' under this step name.
            sSqlCmd = "Solicitação Tablespaces"
            'Solicita dados do Tablespace
            SPTablespace.Show(1, Nothing)
            ' gfTSStatus is read after SPTablespace.Show returns. False stops the update before
            ' any SQL is built or run.
            If Not gfTSStatus Then
                fSvcPack792 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Inicializa Variaveis de formatacao de SQLs...
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only rubESTipoProcesso10INSS is probed. If it exists, all eighteen columns of the group
        ' are taken as present, and control falls through to Continua_1 because there is no Else.
        If fSeJaExisteColuna("RUBRICA_ESOCIAL_PROCESSOS", "rubESTipoProcesso10INSS") = False Then

            sSqlCmd = "Alterando RUBRICA_ESOCIAL_PROCESSOS"

            ' The statement is built as ALTER TABLE plus the name, then sInc and sAP, then one
            ' fTpDado fragment per column, then sFP. No separator is written between columns here,
            ' so any separator comes from the fTpDado text.
            sSqlTmp = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sInc & sAP
            sSqlTmp = sSqlTmp & "rubESTipoProcesso10INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso10INSS " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso10INSS " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "rubESTipoProcesso11INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso11INSS " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso11INSS " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "rubESTipoProcesso12INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso12INSS " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso12INSS " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "rubESTipoProcesso13INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso13INSS " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso13INSS " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "rubESTipoProcesso14INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso14INSS " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso14INSS " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "rubESTipoProcesso15INSS " & fTpDado(3, 0, False, 3)
            sSqlTmp = sSqlTmp & "rubESNroProcesso15INSS " & fTpDado(10, 20, False, 3)
            ' The last fTpDado argument is 4 only on this final column, as on extDecisaoCP16
            ' below. Every other column in both lists passes 3.
            sSqlTmp = sSqlTmp & "rubESExtDecProcesso15INSS " & fTpDado(3, 0, False, 4)

            sSqlTmp = sSqlTmp & sFP

            ' Step 1 makes the shared block return to Continua_1. The second table is then checked
            ' after this statement runs, or after the user chooses to continue past its failure.
            PilhaStatus.Push(1)
            GoTo Continua_3
        End If
' Reached directly when the first group already exists, or by popping step 1.
Continua_1:

        ' As above, only tpProcessoCP8 is probed, standing for all thirty-six columns from CP8
        ' through CP16.
        If fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "tpProcessoCP8") = False Then

            sSqlCmd = "Alterando ESO_S1010_TAB_RUBRICA"

            sSqlTmp = "ALTER TABLE ESO_S1010_TAB_RUBRICA" & sInc & sAP

            sSqlTmp = sSqlTmp & "tpProcessoCP8 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP8 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP8 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP8 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP9 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP9 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP9 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP9 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP10 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP10 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP10 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP10 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP11 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP11 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP11 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP11 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP12 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP12 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP12 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP12 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP13 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP13 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP13 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP13 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP14 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP14 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP14 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP14 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP15 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP15 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP15 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP15 " & fTpDado(3, 0, False, 3)

            sSqlTmp = sSqlTmp & "tpProcessoCP16 " & fTpDado(10, 1, False, 3)
            sSqlTmp = sSqlTmp & "nrProcessoCP16 " & fTpDado(10, 50, False, 3)
            sSqlTmp = sSqlTmp & "codSuspCP16 " & fTpDado(10, 20, False, 3)
            sSqlTmp = sSqlTmp & "extDecisaoCP16 " & fTpDado(3, 0, False, 4)

            sSqlTmp = sSqlTmp & sFP

            ' Step 2 returns to Continua_2, which ends the function with the success result.
            PilhaStatus.Push(2)

        Else
            GoTo Continua_2

        End If

        ' Only the Push(2) path reaches this jump; the Else branch skips execution completely.
        GoTo Continua_3

Continua_2:
        ' Also returned when neither table needed changes. In that case no statement ran, and the
        ' bar stays at the 50 set during verification.
        fSvcPack792 = ""        'Tudo certo!

' Common exit for success and for a stop chosen at Fim; it closes the progress window in both
' cases.
FimOK:
        oProg.CR_Termina()
        Exit Function

Fim:    'Deu tilt ou usuário interrompeu processo
        ' The message joins the error number and description with the current step name and SQL
        ' text. sSqlCmd and sSqlTmp therefore have to be set before each statement for the report
        ' to match it.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSqlCmd & vbNewLine & sSqlTmp
        ' Yes resumes at the statement after the one that failed. For example, a failed Execute
        ' continues with the progress update and the pop, so the remaining steps still run. No
        ' falls through and returns the message.
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack792 = sMsgErro
        ' Resume, unlike GoTo, clears the error state before the exit path runs.
        Resume FimOK

Continua_3:
        ' Shared execution block, entered only by GoTo after a Push. AtualizaPostgres gets the
        ' statement text before mHdlADO.Execute runs it.
        AtualizaPostgres(sSqlTmp)

        'Executa o comando
        mHdlADO.Execute(sSqlTmp)

        'Verifica se é um create, ou create temp table
        If mClasseBD = 0 Then
            ' Only CREATE statements contain this prefix. Both ALTER statements built in this
            ' function give 0 here and skip the table-name step.
            iPos1 = InStr(sSqlTmp, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSqlTmp, "(")
                ' The name is the text between the end of the prefix and the first "(". If the
                ' prefix is at position p with length L, Mid starts at p + L and takes iPos2 - p -
                ' L characters. For "...TABLE X (" this gives " X ", and Trim leaves X.
                sTableName = Trim(Mid(sSqlTmp, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                'Para alter creat pode incluir restricao de campo com valor NULO?
                'Caso Sim, verificar se a tabela esta sendo criada ou Alterada
                'O valor da variavel e usada para alter table, somente no Access
                sSetPermiteStrNula(sTableName)
            End If
        End If

        ' Counts only statements actually executed, so skipped steps do not move the bar.
        iPasso = iPasso + 1
        'Ajusta barra de progresso
        iPos1 = oProg.CR_SetProgresso(sSqlCmd, iPasso * dPasso)
        VB6Methods.DoEvents6()

        ' An empty stack means the block was reached without a Push. Error 3 is VB's "Return
        ' without GoSub"; raising it sends control to Fim.
        If PilhaStatus.Count = 0 Then Err.Raise(3)

        ' The popped number picks the label to continue from. A number with no matching Case would
        ' leave the Select and reach End Function.
        Select Case PilhaStatus.Pop()
            Case 1
                GoTo Continua_1
            Case 2
                GoTo Continua_2

        End Select

    End Function

    ''' <summary>
    ''' Creates CST_ITAU_VINC_FOLHA, as this routine's only statement, when fSeJaExisteTabela
    ''' reports it missing. If the table exists, control jumps straight to the final progress update
    ''' and success.
    ''' </summary>
    Public Function fSvcPack782() As String
        Dim PilhaStatus As New Stack(Of Integer)
        Dim sSqlTmp As String
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sSqlCmd As String
        Dim sTableName As String
        Dim sMsgErro As String
        Dim iPasso As Short
        Dim dPasso As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo Fim

        sSqlTmp = ""
        sMsgErro = ""
        sSqlCmd = ""        'Nome completo do sql atual
        sTableName = ""     'Nome da tabela corrente

        ' Ajusta janela de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 782"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' At most one statement, so one step fills the whole bar. The verification call already
        ' shows 100.
        dPasso = 100
        iPasso = 0
        oProg.CR_SetProgresso("Verificação", dPasso * 1)
        VB6Methods.DoEvents6()

        'Verifica Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSqlCmd = "Solicitação Tablespaces"
            'Solicita dados do Tablespace
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack782 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Inicializa Variaveis de formatacao de SQLs...
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only the table's existence is checked. The columns of an existing table are not compared
        ' with the list below.
        If fSeJaExisteTabela("CST_ITAU_VINC_FOLHA") = False Then
            sSqlCmd = "Criando CST_ITAU_VINC_FOLHA"
            sSqlTmp = "CREATE " & mTableComplemento & " TABLE CST_ITAU_VINC_FOLHA ("
            sSqlTmp = sSqlTmp & "CodFolha " & fTpDado(10, 4, True, 0)
            sSqlTmp = sSqlTmp & "IdTipoCheque " & fTpDado(10, 2, False, 0)
            sSqlTmp = sSqlTmp & " Constraint PK_ITAU_VIN_FOL"
            sSqlTmp = sSqlTmp & " Primary Key(CodFolha)"
            ' With mClasseBD 1, the key index goes in gsTSINDEX and the table in gsTSDADOS; the
            ' tablespace check above must have passed before this point. Other values just close
            ' the column list.
            If mClasseBD = 1 Then
                sSqlTmp = sSqlTmp & " USING INDEX TABLESPACE " & gsTSINDEX
                sSqlTmp = sSqlTmp & ") TABLESPACE " & gsTSDADOS
            Else
                sSqlTmp = sSqlTmp & ")"
            End If
            ' The only step; after execution the pop returns to Continua_1.
            PilhaStatus.Push(1)
            GoTo Continua_2
        Else
            GoTo Continua_1
        End If

        ' Última alteração do sistema
Continua_1:
        ' Both the executed path and the skipped path end here, so the bar reads 100 either way.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack782 = ""        'Tudo certo!

FimOK:
        oProg.CR_Termina()
        Exit Function

Fim:    'Deu tilt ou usuário interrompeu processo
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSqlCmd & vbNewLine & sSqlTmp
        ' Choosing Yes after a failed CREATE resumes after Execute. The progress update and the
        ' pop then still run, and the function returns "".
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack782 = sMsgErro
        Resume FimOK

Continua_2:
        AtualizaPostgres(sSqlTmp)

        'Executa o comando
        mHdlADO.Execute(sSqlTmp)

        'Verifica se é um create, ou create temp table
        If mClasseBD = 0 Then
            iPos1 = InStr(sSqlTmp, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSqlTmp, "(")
                ' For this routine the extracted name is CST_ITAU_VINC_FOLHA. It is passed to
                ' sSetPermiteStrNula only when mClasseBD is 0.
                sTableName = Trim(Mid(sSqlTmp, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                'Para alter creat pode incluir restricao de campo com valor NULO?
                'Caso Sim, verificar se a tabela esta sendo criada ou Alterada
                'O valor da variavel e usada para alter table, somente no Access
                sSetPermiteStrNula(sTableName)
            End If
        End If

        iPasso = iPasso + 1
        'Ajusta barra de progresso
        iPos1 = oProg.CR_SetProgresso(sSqlCmd, dPasso * iPasso)
        VB6Methods.DoEvents6()

        ' The only path into Continua_2 pushes 1 first, so this raise is reached only if that
        ' order changes.
        If PilhaStatus.Count = 0 Then Err.Raise(3)

        ' Only Case 1 exists because this routine has a single step.
        Select Case PilhaStatus.Pop()
            Case 1
                GoTo Continua_1
        End Select

    End Function

    ''' <summary>
    ''' Adds eveDataVencimento to TRN_EVENTO and then crsPeriodicidadeVencimento to TRN_CURSO, each
    ''' only when that column is missing. At most two single-column ALTER statements run, in that
    ''' order.
    ''' </summary>
    Public Function fSvcPack784() As String
        Dim PilhaStatus As New Stack(Of Integer)
        Dim sSqlTmp As String
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sSqlCmd As String
        Dim sTableName As String
        Dim sMsgErro As String
        Dim iPasso As Short
        Dim dPasso As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo Fim

        sSqlTmp = ""
        sMsgErro = ""
        sSqlCmd = ""        'Nome completo do sql atual
        sTableName = ""     'Nome da tabela corrente

        ' Ajusta janela de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 784"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Two possible steps of 50 each. The success path at Continua_2 sets no final value, so
        ' the bar ends at 50 after zero or one statement and at 100 after two.
        dPasso = 100 / 2
        iPasso = 0
        oProg.CR_SetProgresso("Verificação", dPasso * 1)
        VB6Methods.DoEvents6()

        'Verifica Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSqlCmd = "Solicitação Tablespaces"
            'Solicita dados do Tablespace
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack784 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Inicializa Variaveis de formatacao de SQLs...
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Each table gets one new column, so the probe checks exactly the column being added.
        If fSeJaExisteColuna("TRN_EVENTO", "eveDataVencimento") = False Then

            sSqlCmd = "Alterando TRN_EVENTO"

            sSqlTmp = "ALTER TABLE TRN_EVENTO" & sInc & sAP
            ' Single-column ALTERs pass 2 as the last fTpDado argument, unlike the multi-column
            ' lists in fSvcPack792.
            sSqlTmp = sSqlTmp & "eveDataVencimento " & fTpDado(8, 0, False, 2)

            sSqlTmp = sSqlTmp & sFP

            ' Step 1 returns to Continua_1, so TRN_CURSO is checked next.
            PilhaStatus.Push(1)
            GoTo Continua_3

        Else
            GoTo Continua_1

        End If

' Reached through the Else above or by popping step 1, so TRN_CURSO is checked whether or not
' TRN_EVENTO changed.
Continua_1:

        If fSeJaExisteColuna("TRN_CURSO", "crsPeriodicidadeVencimento") = False Then

            sSqlCmd = "Alterando TRN_CURSO"

            sSqlTmp = "ALTER TABLE TRN_CURSO" & sInc & sAP
            sSqlTmp = sSqlTmp & "crsPeriodicidadeVencimento " & fTpDado(3, 0, False, 2)

            sSqlTmp = sSqlTmp & sFP

            ' Step 2 returns to Continua_2 and the success result.
            PilhaStatus.Push(2)

        Else
            GoTo Continua_2

        End If

        ' Only the Push(2) path gets here; the Else has already jumped to Continua_2.
        GoTo Continua_3

Continua_2:
        fSvcPack784 = ""        'Tudo certo!

FimOK:
        oProg.CR_Termina()
        Exit Function

Fim:    'Deu tilt ou usuário interrompeu processo
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSqlCmd & vbNewLine & sSqlTmp
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack784 = sMsgErro
        Resume FimOK

Continua_3:
        AtualizaPostgres(sSqlTmp)

        'Executa o comando
        mHdlADO.Execute(sSqlTmp)

        'Verifica se é um create, ou create temp table
        If mClasseBD = 0 Then
            ' Neither ALTER statement contains the CREATE prefix, so InStr returns 0 for both and
            ' sSetPermiteStrNula is not called.
            iPos1 = InStr(sSqlTmp, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSqlTmp, "(")
                sTableName = Trim(Mid(sSqlTmp, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                'Para alter creat pode incluir restricao de campo com valor NULO?
                'Caso Sim, verificar se a tabela esta sendo criada ou Alterada
                'O valor da variavel e usada para alter table, somente no Access
                sSetPermiteStrNula(sTableName)
            End If
        End If

        iPasso = iPasso + 1
        'Ajusta barra de progresso
        iPos1 = oProg.CR_SetProgresso(sSqlCmd, dPasso * iPasso)
        VB6Methods.DoEvents6()

        If PilhaStatus.Count = 0 Then Err.Raise(3)

        ' 1 and 2 match the two Push calls above. A new step needs both a Push before its GoTo and
        ' a Case here.
        Select Case PilhaStatus.Pop()
            Case 1
                GoTo Continua_1

            Case 2
                GoTo Continua_2

        End Select

    End Function

    ''' <summary>
    ''' Creates ESO_REG_PRELIMINAR, with ten columns and a primary key on Codigo, when the table is
    ''' missing. It follows the same single-step pattern as fSvcPack782.
    ''' </summary>
    Public Function fSvcPack788() As String
        Dim PilhaStatus As New Stack(Of Integer)
        Dim sSqlTmp As String
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sSqlCmd As String
        Dim sTableName As String
        Dim sMsgErro As String
        Dim iPasso As Short
        Dim dPasso As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo Fim

        sSqlTmp = ""
        sMsgErro = ""
        sSqlCmd = ""        'Nome completo do sql atual
        sTableName = ""     'Nome da tabela corrente

        ' Ajusta janela de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 788"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' A single step, so the bar is at 100 from the verification call onward.
        dPasso = 100
        iPasso = 0
        oProg.CR_SetProgresso("Verificação", dPasso * 1)
        VB6Methods.DoEvents6()

        'Verifica Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sSqlCmd = "Solicitação Tablespaces"
            'Solicita dados do Tablespace
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack788 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Inicializa Variaveis de formatacao de SQLs...
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' As in fSvcPack782, an existing table is left unchanged whatever its columns are.
        If fSeJaExisteTabela("ESO_REG_PRELIMINAR") = False Then
            sSqlCmd = "Criando ESO_REG_PRELIMINAR"
            sSqlTmp = "CREATE " & mTableComplemento & " TABLE ESO_REG_PRELIMINAR ("
            ' All ten columns pass True as the third fTpDado argument. In fSvcPack782 only the key
            ' column CodFolha does.
            sSqlTmp = sSqlTmp & "Codigo " & fTpDado(4, 0, True, 0)
            sSqlTmp = sSqlTmp & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSqlTmp = sSqlTmp & "NroFilial " & fTpDado(3, 0, True, 0)
            sSqlTmp = sSqlTmp & "NomeExtenso " & fTpDado(10, 70, True, 0)
            sSqlTmp = sSqlTmp & "NroCPF " & fTpDado(10, 15, True, 0)
            sSqlTmp = sSqlTmp & "DtNascimento " & fTpDado(8, 0, True, 0)
            sSqlTmp = sSqlTmp & "DtAdmissao " & fTpDado(8, 0, True, 0)

            sSqlTmp = sSqlTmp & "Gerado " & fTpDado(3, 0, True, 0)
            sSqlTmp = sSqlTmp & "Desabilitado " & fTpDado(3, 0, True, 0)
            sSqlTmp = sSqlTmp & "Admitido " & fTpDado(3, 0, True, 0)
            sSqlTmp = sSqlTmp & " Constraint PK_ESO_PRELIMIN"
            sSqlTmp = sSqlTmp & " Primary Key(Codigo)"
            ' Same tablespace rule as in fSvcPack782: with mClasseBD 1 the key index goes in
            ' gsTSINDEX and the table in gsTSDADOS.
            If mClasseBD = 1 Then
                sSqlTmp = sSqlTmp & " USING INDEX TABLESPACE " & gsTSINDEX
                sSqlTmp = sSqlTmp & ") TABLESPACE " & gsTSDADOS
            Else
                sSqlTmp = sSqlTmp & ")"
            End If
            ' Step 1 returns to Continua_1 after the CREATE runs.
            PilhaStatus.Push(1)
            GoTo Continua_2
        Else
            GoTo Continua_1
        End If

        ' Última alteração do sistema
Continua_1:
        ' Reached after the CREATE or when the table already exists, so the bar reads 100 in both
        ' cases.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack788 = ""        'Tudo certo!

FimOK:
        oProg.CR_Termina()
        Exit Function

Fim:    'Deu tilt ou usuário interrompeu processo
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sSqlCmd & vbNewLine & sSqlTmp
        ' Choosing Yes after a failed CREATE continues after Execute, reaches Continua_1 through
        ' the pop, and returns "".
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack788 = sMsgErro
        Resume FimOK

Continua_2:
        AtualizaPostgres(sSqlTmp)

        'Executa o comando
        mHdlADO.Execute(sSqlTmp)

        'Verifica se é um create, ou create temp table
        If mClasseBD = 0 Then
            iPos1 = InStr(sSqlTmp, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSqlTmp, "(")
                ' For this CREATE the extracted name is ESO_REG_PRELIMINAR, which is then passed
                ' to sSetPermiteStrNula.
                sTableName = Trim(Mid(sSqlTmp, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                'Para alter creat pode incluir restricao de campo com valor NULO?
                'Caso Sim, verificar se a tabela esta sendo criada ou Alterada
                'O valor da variavel e usada para alter table, somente no Access
                sSetPermiteStrNula(sTableName)
            End If
        End If

        iPasso = iPasso + 1
        'Ajusta barra de progresso
        iPos1 = oProg.CR_SetProgresso(sSqlCmd, dPasso * iPasso)
        VB6Methods.DoEvents6()

        ' The only path into Continua_2 pushes 1 first, so the stack holds exactly one entry here.
        If PilhaStatus.Count = 0 Then Err.Raise(3)

        ' With one step, 1 is the only value that can be popped.
        Select Case PilhaStatus.Pop()
            Case 1
                GoTo Continua_1

        End Select

    End Function

End Module
