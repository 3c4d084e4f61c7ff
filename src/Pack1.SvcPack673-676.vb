Option Strict Off
Option Explicit On

Imports ADODB
Imports CRNInv80
Imports CRLib80.CRRotinas
Imports CRProg80
Imports CRRecordSet80
Imports CRDatas80
Imports VBLibrary
Imports VB = Microsoft.VisualBasic


Partial Module Pack1

    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Enum eBancoDeDados
        eAccess = 0
        eOracle = 1
    End Enum

    ''' <summary>
    ''' Adds column pfiEscaninho to PESSOA_FISICA when it is missing. Returns "" on success, or an
    ''' error text if the Oracle tablespaces are not given or the user stops after a failure. Each
    ''' step pushes a return number, jumps to ProximoBloco to run lngText, and comes back through
    ''' the Select Case at the end.
    ''' </summary>
    Public Function fSvcPack673() As String

        Dim lStack As New Stack(Of Integer)

        ' Set before anything else so any failure, including the Execute in ProximoBloco, lands in
        ' TrataErro.
        On Error GoTo TrataErro

        Dim i As Short

        'variavel para montar a instruçao sql dinamicame
        Dim lngText As String = ""

        Dim sInc As String = ""
        Dim IniTabela As Short

        Dim sTabela As String = ""
        Dim sMsgErro As String = ""

        'Por algum motivo, numa instrucao DDL(Create Table, por exemplo), quando o seu
        'lngText ja esta em  100%, ou quase, ou as vezes eh em 99% e depois pula p/ 100
        'eh disparado RunTime Error 94. O tratamento abaixo evita esta contingencia.
        Dim xPercent As Double
        Dim xinc As Short
        Dim sNomeTabela As String = ""

        'vide os inicializadores na rotina InicializaVariaveis
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 673"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        xPercent = 100

        ' xinc counts only the steps that reach ProximoBloco; skipped steps leave it unchanged.
        xinc = 0

        ' The first report is xPercent * 1 = 100. Each later step reports xinc * 100 (100, 200,
        ' 300, ...), so the value passed never drops below an earlier one.
        oProg.CR_SetProgresso("Verificação", xPercent * 1)
        VB6Methods.DoEvents6()

        'certas tabelas exigem dados do usuario qdo. o RDBMS eh Oracle
        If mClasseBD = eBancoDeDados.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            ' Show(1, ...) opens the form modally, so gfTSStatus is read only after the form
            ' closes.
            SPTablespace.Show(1, Nothing)

            'se nao informado, retornar uma menssagem c/ erro e sair ..
            If gfTSStatus = False Then
                fSvcPack673 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' Fills sInc, sAP and sFP, which wrap every ALTER TABLE below. It must
        ' run before the first step is built.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'INICIO - MODIFICACOES
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiEscaninho") Then
            sTabela = "Alterando PESSOA_FISICA"
            lngText = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            lngText = lngText & "pfiEscaninho " & fTpDado(eTpDado.eChar, 20, False, 4) & sFP
            ' The number pushed must match a Case in the Select Case after ProximoBloco. That Case
            ' jumps back to Apoio1 so execution carries on after this step.
            lStack.Push(1)
            GoTo ProximoBloco
        End If
Apoio1:
        'FINAL - MODIFICACOES

        'retorna
        fSvcPack673 = ""

Finaliza:
        'finaliza progresso
        oProg.CR_Termina()

        Exit Function

' Resume Next continues with the statement after the failing one. When Execute failed, that is the
' Access check, so progress still advances and the pushed number still brings control back to
' the next step.
TrataErro:

        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTabela & vbNewLine & lngText

        'msg - confirmaçao
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        ' Declining returns the error number, the step name and the SQL text, and still closes the
        ' progress window through Finaliza.
        fSvcPack673 = sMsgErro
        Resume Finaliza

' Shared runner for every step. It executes lngText and then returns to the label whose number the
' step pushed.
ProximoBloco:

        Call AtualizaPostgres(lngText)
        'executa o comando sql
        mHdlADO.Execute(lngText)

        'se for Access
        If mClasseBD = eBancoDeDados.eAccess Then
            IniTabela = InStr(lngText, "CREATE " & mTableComplemento & " TABLE")

            'obtem o nome da tabela
            If IniTabela <> 0 Then
                'detecta final do nome da tabela

                i = InStr(lngText, "(")

                ' Only CREATE TABLE text gets here. ALTER and DROP statements do not match the
                ' InStr, so sSetPermiteStrNula is called only for tables created in this pack.
                sNomeTabela = Trim$(Mid$(lngText, IniTabela + Len("CREATE " & mTableComplemento & " TABLE"), i - IniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                'permite string nula nos campos texto da tabela criada
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'incrementa p/ que o progresso sempre avance alem do jah informado
        xinc += 1
        'atualiza informes de progresso
        IniTabela = oProg.CR_SetProgresso(sTabela, xinc * (xPercent))
        'p/ entrar no evento q' testa se o usuario clicou no botao cancela
        VB6Methods.DoEvents6()

        ' An empty stack means ProximoBloco was reached without a step pushing a return number.
        ' Error 3 (Return without GoSub) sends that case to TrataErro.
        If lStack.Count = 0 Then
            Err.Raise(3)
        End If

        ' A popped value with no matching Case falls through to Exit Function and bypasses
        ' Finaliza, so every pushed number needs its own Case.
        Select Case lStack.Pop()
            Case 1
                GoTo Apoio1
        End Select
        Exit Function

    End Function

    ''' <summary>
    ''' Drops CST_INTEGCONSIGNADO when it exists and then recreates it, so the rows it holds are
    ''' lost on every run of this pack. Return values and the step scheme are the same as in
    ''' fSvcPack673.
    ''' </summary>
    Public Function fSvcPack674() As String

        Dim lStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim i As Short

        'variavel para montar a instruçao sql dinamicame
        Dim lngText As String = ""

        Dim sInc As String = ""
        Dim IniTabela As Short

        Dim sTabela As String = ""
        Dim sMsgErro As String = ""

        'Por algum motivo, numa instrucao DDL(Create Table, por exemplo), quando o seu
        'lngText ja esta em  100%, ou quase, ou as vezes eh em 99% e depois pula p/ 100
        'eh disparado RunTime Error 94. O tratamento abaixo evita esta contingencia.
        Dim xPercent As Double
        Dim xinc As Short
        Dim sNomeTabela As String = ""

        'vide os inicializadores na rotina InicializaVariaveis
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 674"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        xPercent = 100 / 2

        xinc = 0

        oProg.CR_SetProgresso("Verificação", xPercent * 1)
        VB6Methods.DoEvents6()

        'certas tabelas exigem dados do usuario qdo. o RDBMS eh Oracle
        If mClasseBD = eBancoDeDados.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            'se nao informado, retornar uma menssagem c/ erro e sair ..
            If gfTSStatus = False Then
                fSvcPack674 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'INICIO - MODIFICACOES
        If fSeJaExisteTabela("CST_INTEGCONSIGNADO") Then
            sTabela = "Removendo CST_INTEGCONSIGNADO"
            lngText = "DROP TABLE CST_INTEGCONSIGNADO"
            lStack.Push(1)
            GoTo ProximoBloco

        End If

Apoio1:

        ' Checked again after the drop. If the drop failed and the user chose to continue, the
        ' table still exists and creation is skipped through Apoio2.
        If Not fSeJaExisteTabela("CST_INTEGCONSIGNADO") Then
            sTabela = "Criando CST_INTEGCONSIGNADO"
            ' Column fragments are appended with no separator here, so each fTpDado result must
            ' end with its own separator before the next column or the Constraint clause.
            lngText = "CREATE " & mTableComplemento & " TABLE CST_INTEGCONSIGNADO" & " ("
            lngText = lngText + "Competencia " & fTpDado(eTpDado.eChar, 6, True, 0)
            lngText = lngText + "Parcela " & fTpDado(eTpDado.eNumber, 4, True, 0)
            lngText = lngText + "Folha " & fTpDado(eTpDado.eNumber, 4, True, 0)
            lngText = lngText + "CodPessoa " & fTpDado(eTpDado.eNumber, 10, True, 0)
            lngText = lngText + "CodEmpresa " & fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "CodFilial " & fTpDado(eTpDado.eChar, 5, True, 0)
            lngText = lngText + "CodLotacao " & fTpDado(eTpDado.eChar, 17, False, 0)
            lngText = lngText + "ParcelaValor " & fTpDado(eTpDado.eDecimal, 3, False, 0)
            lngText = lngText + "Estacao " & fTpDado(eTpDado.eNumber, 10, False, 0)
            lngText = lngText + "Aprovado " & fTpDado(eTpDado.eNumber, 1, False, 0)
            lngText = lngText + "registro " & fTpDado(eTpDado.eChar, 256, False, 0)
            lngText = lngText + "Constraint CSTINTCONSIG "
            ' The key is (Competencia, parcela, CodPessoa). A person can have only one row per
            ' competence and installment, whatever the Folha, company or branch.
            lngText = lngText + "Primary Key(Competencia, parcela, CodPessoa)"
            ' On Oracle the key index and the table go into the tablespaces asked for at the
            ' start. Other databases only close the column list.
            If mClasseBD = eBancoDeDados.eOracle Then
                lngText = lngText + " USING INDEX TABLESPACE " + gsTSINDEX
                lngText = lngText + ") TABLESPACE " + gsTSDADOS
            Else
                lngText = lngText + ")"
            End If
            lStack.Push(2)
            GoTo ProximoBloco
        Else
            GoTo Apoio2
        End If

Apoio2:

        ' Reached either by the Else jump or by returning from ProximoBloco. Both paths end here
        ' before the result is set.
        oProg.CR_SetProgresso("Setando Versão", 100)

        'retorna
        fSvcPack674 = ""

Finaliza:
        'finaliza progresso
        oProg.CR_Termina()

        Exit Function
TrataErro:

        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTabela & vbNewLine & lngText

        'msg - confirmaçao
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack674 = sMsgErro
        Resume Finaliza

ProximoBloco:

        Call AtualizaPostgres(lngText)
        'executa o comando sql
        mHdlADO.Execute(lngText)

        'se for Access
        If mClasseBD = eBancoDeDados.eAccess Then
            IniTabela = InStr(lngText, "CREATE " & mTableComplemento & " TABLE")

            'obtem o nome da tabela
            If IniTabela <> 0 Then
                'detecta final do nome da tabela

                i = InStr(lngText, "(")

                sNomeTabela = Trim$(Mid$(lngText, IniTabela + Len("CREATE " & mTableComplemento & " TABLE"), i - IniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                'permite string nula nos campos texto da tabela criada
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'incrementa p/ que o progresso sempre avance alem do jah informado
        xinc += 1
        'atualiza informes de progresso
        IniTabela = oProg.CR_SetProgresso(sTabela, xinc * (xPercent))
        'p/ entrar no evento q' testa se o usuario clicou no botao cancela
        VB6Methods.DoEvents6()

        If lStack.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case lStack.Pop()
            Case 1
                GoTo Apoio1
            Case 2
                GoTo Apoio2
        End Select
        Exit Function

    End Function

    ''' <summary>
    ''' Creates the CAD_CNES facility registry and adds one column each to EXAME_MEDICO_PESSOA,
    ''' SAU_ASO and RACACOR, each only when missing. The steps are independent, and a skipped step
    ''' falls straight through to its Apoio label.
    ''' </summary>
    Public Function fSvcPack675() As String

        Dim lStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim i As Short

        'variavel para montar a instruçao sql dinamicame
        Dim lngText As String = ""

        Dim sInc As String = ""
        Dim IniTabela As Short

        Dim sTabela As String = ""
        Dim sMsgErro As String = ""

        'Por algum motivo, numa instrucao DDL(Create Table, por exemplo), quando o seu
        'lngText ja esta em  100%, ou quase, ou as vezes eh em 99% e depois pula p/ 100
        'eh disparado RunTime Error 94. O tratamento abaixo evita esta contingencia.
        Dim xPercent As Double
        Dim xinc As Short
        Dim sNomeTabela As String = ""

        'vide os inicializadores na rotina InicializaVariaveis
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 675"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        xPercent = 100 / 4

        xinc = 0

        oProg.CR_SetProgresso("Verificação", xPercent * 1)
        VB6Methods.DoEvents6()

        'certas tabelas exigem dados do usuario qdo. o RDBMS eh Oracle
        If mClasseBD = eBancoDeDados.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            'se nao informado, retornar uma menssagem c/ erro e sair ..
            If gfTSStatus = False Then
                fSvcPack675 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'INICIO - MODIFICACOES
        If Not fSeJaExisteTabela("CAD_CNES") Then
            sTabela = "Criando CAD_CNES"
            lngText = "CREATE " & mTableComplemento & " TABLE CAD_CNES" & " ("
            lngText = lngText + "codCNES " & fTpDado(eTpDado.eChar, 10, True, 0)
            lngText = lngText + "NomeUnidade " & fTpDado(eTpDado.eChar, 80, False, 0)
            lngText = lngText + "CodTipoLogradouro " & fTpDado(eTpDado.eChar, 2, False, 0)
            lngText = lngText + "TipoLogradouro " & fTpDado(eTpDado.eChar, 20, False, 0)
            lngText = lngText + "EndRua " & fTpDado(eTpDado.eChar, 80, False, 0)
            lngText = lngText + "EndNumero " & fTpDado(eTpDado.eChar, 10, False, 0)
            lngText = lngText + "EndComplem " & fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndBairro " & fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndCidade " & fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndEstado " & fTpDado(eTpDado.eChar, 2, False, 0)
            lngText = lngText + "EndCEP " & fTpDado(eTpDado.eChar, 8, False, 0)
            lngText = lngText + "Telefone " & fTpDado(eTpDado.eChar, 20, False, 0)
            lngText = lngText + "Ramal " & fTpDado(eTpDado.eChar, 10, False, 0)
            lngText = lngText + "CodMunIBGE " & fTpDado(eTpDado.eChar, 15, False, 0)
            lngText = lngText + "email " & fTpDado(eTpDado.eChar, 100, False, 0)
            lngText = lngText + "Habilitado " & fTpDado(eTpDado.eBoolean, 0, False, 0)
            lngText = lngText + "Constraint PK_CADCNES "
            ' codCNES alone is the key, so each code can appear only once in the registry.
            lngText = lngText + "Primary Key(codCNES)"
            If mClasseBD = eBancoDeDados.eOracle Then
                lngText = lngText + " USING INDEX TABLESPACE " + gsTSINDEX
                lngText = lngText + ") TABLESPACE " + gsTSDADOS
            Else
                lngText = lngText + ")"
            End If
            lStack.Push(1)
            GoTo ProximoBloco
        End If
Apoio1:

        ' Runs whether or not CAD_CNES was just created, because this ALTER does not reference
        ' that table.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expESCodCNES") Then
            sTabela = "Alterando EXAME_MEDICO_PESSOA"
            lngText = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            lngText = lngText & "expESCodCNES " & fTpDado(eTpDado.eChar, 20, False, 4) & sFP
            lStack.Push(2)
            GoTo ProximoBloco
        End If
Apoio2:

        If Not fSeJaExisteColuna("SAU_ASO", "asoESprocRealizado") Then
            sTabela = "Alterando SAU_ASO"
            lngText = "ALTER TABLE SAU_ASO" & sInc & sAP
            lngText = lngText & "asoESprocRealizado " & fTpDado(eTpDado.eChar, 10, False, 4) & sFP
            lStack.Push(3)
            GoTo ProximoBloco
        End If
Apoio3:

        If Not fSeJaExisteColuna("RACACOR", "cadCodRAIS") Then
            sTabela = "Alterando RACACOR"
            lngText = "ALTER TABLE RACACOR" & sInc & sAP
            lngText = lngText & "cadCodRAIS " & fTpDado(eTpDado.eChar, 2, False, 4) & sFP
            lStack.Push(4)
            GoTo ProximoBloco
        End If
Apoio4:
        'FINAL - MODIFICACOES

        oProg.CR_SetProgresso("Setando Versão", 100)

        'retorna
        fSvcPack675 = ""

Finaliza:
        'finaliza progresso
        oProg.CR_Termina()

        Exit Function

TrataErro:

        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTabela & vbNewLine & lngText

        'msg - confirmaçao
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack675 = sMsgErro
        Resume Finaliza

ProximoBloco:

        Call AtualizaPostgres(lngText)
        'executa o comando sql
        mHdlADO.Execute(lngText)

        'se for Access
        If mClasseBD = eBancoDeDados.eAccess Then
            IniTabela = InStr(lngText, "CREATE " & mTableComplemento & " TABLE")

            'obtem o nome da tabela
            If IniTabela <> 0 Then
                'detecta final do nome da tabela

                i = InStr(lngText, "(")

                sNomeTabela = Trim$(Mid$(lngText, IniTabela + Len("CREATE " & mTableComplemento & " TABLE"), i - IniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                'permite string nula nos campos texto da tabela criada
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'incrementa p/ que o progresso sempre avance alem do jah informado
        xinc += 1
        'atualiza informes de progresso
        IniTabela = oProg.CR_SetProgresso(sTabela, xinc * (xPercent))
        'p/ entrar no evento q' testa se o usuario clicou no botao cancela
        VB6Methods.DoEvents6()

        If lStack.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case lStack.Pop()
            Case 1
                GoTo Apoio1
            Case 2
                GoTo Apoio2
            Case 3
                GoTo Apoio3
            Case 4
                GoTo Apoio4
        End Select
        Exit Function

    End Function

    ''' <summary>
    ''' Creates HIST_FUNCAO_CONFIANCA and adds acting-position columns to CES_CARGO, GRATIF_PESSOA
    ''' and RGL_HISTORICO_GRATIFICACAO. It is declared without As, so it returns Object, but the
    ''' values assigned are the same strings as in the other packs.
    ''' </summary>
    Public Function fSvcPack676()

        Dim lStack As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim i As Short

        'variavel para montar a instruçao sql dinamicame
        Dim lngText As String = ""

        Dim sInc As String = ""
        Dim IniTabela As Short

        Dim sTabela As String = ""
        Dim sMsgErro As String = ""

        'Por algum motivo, numa instrucao DDL(Create Table, por exemplo), quando o seu
        'lngText ja esta em  100%, ou quase, ou as vezes eh em 99% e depois pula p/ 100
        'eh disparado RunTime Error 94. O tratamento abaixo evita esta contingencia.
        Dim xPercent As Double
        Dim xinc As Short
        Dim sNomeTabela As String = ""

        'vide os inicializadores na rotina InicializaVariaveis
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 676"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        xPercent = 100 / 4

        xinc = 0

        oProg.CR_SetProgresso("Verificação", xPercent * 1)
        VB6Methods.DoEvents6()

        'certas tabelas exigem dados do usuario qdo. o RDBMS eh Oracle
        If mClasseBD = eBancoDeDados.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            'se nao informado, retornar uma menssagem c/ erro e sair ..
            If gfTSStatus = False Then
                fSvcPack676 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'INICIO - MODIFICACOES
        If Not fSeJaExisteTabela("HIST_FUNCAO_CONFIANCA") Then
            sTabela = "Criando HIST_FUNCAO_CONFIANCA"
            lngText = "CREATE " & mTableComplemento & " TABLE HIST_FUNCAO_CONFIANCA" & " ("
            lngText = lngText + "CodPessoaTitular " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodEmpresaTit " & fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "FilialTit " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodTabelaTit " & fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "DataVigenciaTit " & fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "CodGratificacaoTit " & fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "CodPessoaSubstituto " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodEmpresaSub " & fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "FilialSub " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodTabelaSub " & fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "DataVigenciaSub " & fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "CodGratificacaoSub " & fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "DataDesignacao " & fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "CodAtoDesignacao " & fTpDado(eTpDado.eChar, 50, False, 0)
            lngText = lngText + "DataDispensa " & fTpDado(eTpDado.eDate, 0, False, 0)
            lngText = lngText + "CodAtoDispensa " & fTpDado(eTpDado.eChar, 50, False, 0)
            lngText = lngText + "TipoAtrib " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "TipoSubs " & fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "OBS " & fTpDado(eTpDado.eChar, 200, False, 0)
            lngText = lngText + "Valor " & fTpDado(eTpDado.eDecimal, 0, False, 0)
            lngText = lngText + "DataVigenciaInicioSub " & fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "DataVigenciaFimSub " & fTpDado(eTpDado.eDate, 0, False, 0)
            lngText = lngText + "Constraint PK_SUBST "
            ' The same holder and holder validity date can take the same substitute more than once
            ' only under a different DataDesignacao.
            lngText = lngText + "Primary Key(CodPessoaTitular,DataVigenciaTit,CodPessoaSubstituto,DataDesignacao)"
            If mClasseBD = eBancoDeDados.eOracle Then
                lngText = lngText + " USING INDEX TABLESPACE " + gsTSINDEX
                lngText = lngText + ") TABLESPACE " + gsTSDADOS
            Else
                lngText = lngText + ")"
            End If
            lStack.Push(1)
            GoTo ProximoBloco
        End If
Apoio1:

        If Not fSeJaExisteColuna("CES_CARGO", "ElegivelFuncConf") Then
            sTabela = "Alterando CES_CARGO"
            lngText = "ALTER TABLE CES_CARGO" & sInc & sAP
            ' The single-column alters in fSvcPack673 and fSvcPack675 pass 4 as the last argument.
            ' This one passes 2, the same value as the final column of the multi-column alters
            ' below.
            lngText = lngText & "ElegivelFuncConf " & fTpDado(eTpDado.eBoolean, 0, False, 2) & sFP
            lStack.Push(2)
            GoTo ProximoBloco
        End If
Apoio2:

        ' Only gpsAtoDesignacao is checked. If it already exists, the whole statement is skipped,
        ' so columns added to this list later will not reach databases that already have it.
        If Not fSeJaExisteColuna("GRATIF_PESSOA", "gpsAtoDesignacao") Then
            sTabela = "Alterando GRATIF_PESSOA"
            lngText = "ALTER TABLE GRATIF_PESSOA" & sInc & sAP
            ' Every column except the last passes 3 as the last fTpDado argument, and the last
            ' passes 2 before sFP closes the statement. Keep that split when adding or
            ' reordering columns.
            lngText = lngText & "gpsAtoDesignacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "gpsAtoDispensa " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "gpsAtoIncorporacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "gpsIncorporaFuncao " & fTpDado(eTpDado.eBoolean, 0, False, 3)
            lngText = lngText + "gpsDataIniFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + "gpsDataFimFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + "gpsDataIncorporacao " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText & "gpsValorIncorporacao " & fTpDado(eTpDado.eDecimal, 0, False, 2) & sFP
            lStack.Push(3)
            GoTo ProximoBloco
        End If
Apoio3:

        ' Same single-column check as for GRATIF_PESSOA: AtoDesignacao stands for all eight
        ' columns in this statement.
        If Not fSeJaExisteColuna("RGL_HISTORICO_GRATIFICACAO", "AtoDesignacao") Then
            sTabela = "Alterando RGL_HISTORICO_GRATIFICACAO"
            lngText = "ALTER TABLE RGL_HISTORICO_GRATIFICACAO" & sInc & sAP
            lngText = lngText & "AtoDesignacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "AtoDispensa " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "AtoIncorporacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + "IncorporaFuncao " & fTpDado(eTpDado.eBoolean, 0, False, 3)
            lngText = lngText + "DataIniFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + "DataFimFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + "DataIncorporacao " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText & "ValorIncorporacao " & fTpDado(eTpDado.eDecimal, 0, False, 2) & sFP
            lStack.Push(4)
            GoTo ProximoBloco
        Else
            GoTo Apoio4
        End If

Apoio4:

        oProg.CR_SetProgresso("Setando Versão", 100)

        'retorna
        fSvcPack676 = ""

Finaliza:
        'finaliza progresso
        oProg.CR_Termina()

        Exit Function
TrataErro:

        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTabela & vbNewLine & lngText

        'msg - confirmaçao
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack676 = sMsgErro
        Resume Finaliza

ProximoBloco:

        Call AtualizaPostgres(lngText)
        'executa o comando sql
        mHdlADO.Execute(lngText)

        'se for Access
        If mClasseBD = eBancoDeDados.eAccess Then
            IniTabela = InStr(lngText, "CREATE " & mTableComplemento & " TABLE")

            'obtem o nome da tabela
            If IniTabela <> 0 Then
                'detecta final do nome da tabela

                i = InStr(lngText, "(")

                sNomeTabela = Trim$(Mid$(lngText, IniTabela + Len("CREATE " & mTableComplemento & " TABLE"), i - IniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                'permite string nula nos campos texto da tabela criada
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'incrementa p/ que o progresso sempre avance alem do jah informado
        xinc += 1
        'atualiza informes de progresso
        IniTabela = oProg.CR_SetProgresso(sTabela, xinc * (xPercent))
        'p/ entrar no evento q' testa se o usuario clicou no botao cancela
        VB6Methods.DoEvents6()

        If lStack.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case lStack.Pop()
            Case 1
                GoTo Apoio1
            Case 2
                GoTo Apoio2
            Case 3
                GoTo Apoio3
            Case 4
                GoTo Apoio4
        End Select
        Exit Function

    End Function

End Module
