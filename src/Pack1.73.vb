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
            Dim nCmd_0002 As String
            lngText = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            nCmd_0002 = "pfiEscaninho " & fTpDado(eTpDado.eChar, 20, False, 4)
            lngText = lngText & nCmd_0002 & sFP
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
            Dim nCmd_0003 As String
            Dim nCmd_0004 As String
            Dim nCmd_0005 As String
            Dim nCmd_0006 As String
            Dim nCmd_0007 As String
            ' Column fragments are appended with no separator here, so each fTpDado result must
            ' end with its own separator before the next column or the Constraint clause.
            lngText = "CREATE " & mTableComplemento & " TABLE CST_INTEGCONSIGNADO" & " ("
            nCmd_0003 = fTpDado(eTpDado.eChar, 6, True, 0)
            lngText = lngText + "Competencia " & nCmd_0003
            nCmd_0004 = fTpDado(eTpDado.eNumber, 4, True, 0)
            lngText = lngText + "Parcela " & nCmd_0004
            nCmd_0005 = fTpDado(eTpDado.eNumber, 4, True, 0)
            lngText = lngText + "Folha " & nCmd_0005
            nCmd_0006 = fTpDado(eTpDado.eNumber, 10, True, 0)
            lngText = lngText + "CodPessoa " & nCmd_0006
            nCmd_0007 = fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "CodEmpresa " & nCmd_0007
            Dim nCmd_0008 As String
            nCmd_0008 = fTpDado(eTpDado.eChar, 5, True, 0)
            lngText = lngText + "CodFilial " & nCmd_0008
            Dim nCmd_0009 As String
            nCmd_0009 = fTpDado(eTpDado.eChar, 17, False, 0)
            lngText = lngText + "CodLotacao " & nCmd_0009
            Dim nCmd_0010 As String
            nCmd_0010 = fTpDado(eTpDado.eDecimal, 3, False, 0)
            lngText = lngText + "ParcelaValor " & nCmd_0010
            Dim nCmd_0011 As String
            nCmd_0011 = fTpDado(eTpDado.eNumber, 10, False, 0)
            lngText = lngText + "Estacao " & nCmd_0011
            Dim nCmd_0012 As String
            nCmd_0012 = fTpDado(eTpDado.eNumber, 1, False, 0)
            lngText = lngText + "Aprovado " & nCmd_0012
            Dim nCmd_0013 As String
            nCmd_0013 = fTpDado(eTpDado.eChar, 256, False, 0)
            lngText = lngText + "registro " & nCmd_0013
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
            Dim nCmd_0014 As String
            Dim nCmd_0015 As String
            Dim nCmd_0016 As String
            Dim nCmd_0017 As String
            Dim nCmd_0018 As String
            Dim nCmd_0019 As String
            Dim nCmd_0020 As String
            Dim nCmd_0021 As String
            Dim nCmd_0022 As String
            Dim nCmd_0023 As String
            Dim nCmd_0024 As String
            Dim nCmd_0025 As String
            Dim nCmd_0026 As String
            Dim nCmd_0027 As String
            lngText = "CREATE " & mTableComplemento & " TABLE CAD_CNES" & " ("
            nCmd_0014 = fTpDado(eTpDado.eChar, 10, True, 0)
            lngText = lngText + "codCNES " & nCmd_0014
            nCmd_0015 = fTpDado(eTpDado.eChar, 80, False, 0)
            lngText = lngText + "NomeUnidade " & nCmd_0015
            nCmd_0016 = fTpDado(eTpDado.eChar, 2, False, 0)
            lngText = lngText + "CodTipoLogradouro " & nCmd_0016
            nCmd_0017 = fTpDado(eTpDado.eChar, 20, False, 0)
            lngText = lngText + "TipoLogradouro " & nCmd_0017
            nCmd_0018 = fTpDado(eTpDado.eChar, 80, False, 0)
            lngText = lngText + "EndRua " & nCmd_0018
            nCmd_0019 = fTpDado(eTpDado.eChar, 10, False, 0)
            lngText = lngText + "EndNumero " & nCmd_0019
            nCmd_0020 = fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndComplem " & nCmd_0020
            nCmd_0021 = fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndBairro " & nCmd_0021
            nCmd_0022 = fTpDado(eTpDado.eChar, 60, False, 0)
            lngText = lngText + "EndCidade " & nCmd_0022
            nCmd_0023 = fTpDado(eTpDado.eChar, 2, False, 0)
            lngText = lngText + "EndEstado " & nCmd_0023
            nCmd_0024 = fTpDado(eTpDado.eChar, 8, False, 0)
            lngText = lngText + "EndCEP " & nCmd_0024
            nCmd_0025 = fTpDado(eTpDado.eChar, 20, False, 0)
            lngText = lngText + "Telefone " & nCmd_0025
            nCmd_0026 = fTpDado(eTpDado.eChar, 10, False, 0)
            lngText = lngText + "Ramal " & nCmd_0026
            nCmd_0027 = fTpDado(eTpDado.eChar, 15, False, 0)
            lngText = lngText + "CodMunIBGE " & nCmd_0027
            Dim nCmd_0028 As String
            nCmd_0028 = fTpDado(eTpDado.eChar, 100, False, 0)
            lngText = lngText + "email " & nCmd_0028
            Dim nCmd_0029 As String
            nCmd_0029 = fTpDado(eTpDado.eBoolean, 0, False, 0)
            lngText = lngText + "Habilitado " & nCmd_0029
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
            Dim nCmd_0030 As String
            lngText = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            nCmd_0030 = "expESCodCNES " & fTpDado(eTpDado.eChar, 20, False, 4)
            lngText = lngText & nCmd_0030 & sFP
            lStack.Push(2)
            GoTo ProximoBloco
        End If
Apoio2:

        If Not fSeJaExisteColuna("SAU_ASO", "asoESprocRealizado") Then
            sTabela = "Alterando SAU_ASO"
            Dim nCmd_0031 As String
            lngText = "ALTER TABLE SAU_ASO" & sInc & sAP
            nCmd_0031 = "asoESprocRealizado " & fTpDado(eTpDado.eChar, 10, False, 4)
            lngText = lngText & nCmd_0031 & sFP
            lStack.Push(3)
            GoTo ProximoBloco
        End If
Apoio3:

        If Not fSeJaExisteColuna("RACACOR", "cadCodRAIS") Then
            sTabela = "Alterando RACACOR"
            Dim nCmd_0032 As String
            lngText = "ALTER TABLE RACACOR" & sInc & sAP
            nCmd_0032 = "cadCodRAIS " & fTpDado(eTpDado.eChar, 2, False, 4)
            lngText = lngText & nCmd_0032 & sFP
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
            Dim nCmd_0033 As String
            Dim nCmd_0034 As String
            Dim nCmd_0035 As String
            Dim nCmd_0036 As String
            Dim nCmd_0037 As String
            Dim nCmd_0038 As String
            Dim nCmd_0039 As String
            Dim nCmd_0040 As String
            Dim nCmd_0041 As String
            Dim nCmd_0042 As String
            Dim nCmd_0043 As String
            Dim nCmd_0044 As String
            Dim nCmd_0045 As String
            Dim nCmd_0046 As String
            Dim nCmd_0047 As String
            Dim nCmd_0048 As String
            Dim nCmd_0049 As String
            Dim nCmd_0050 As String
            Dim nCmd_0051 As String
            Dim nCmd_0052 As String
            Dim nCmd_0053 As String
            Dim nCmd_0054 As String
            Dim nCmd_0055 As String
            lngText = "CREATE " & mTableComplemento & " TABLE HIST_FUNCAO_CONFIANCA" & " ("
            nCmd_0033 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodPessoaTitular " & nCmd_0033
            nCmd_0034 = fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "CodEmpresaTit " & nCmd_0034
            nCmd_0035 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "FilialTit " & nCmd_0035
            nCmd_0036 = fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "CodTabelaTit " & nCmd_0036
            nCmd_0037 = fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "DataVigenciaTit " & nCmd_0037
            nCmd_0038 = fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "CodGratificacaoTit " & nCmd_0038
            nCmd_0039 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "CodPessoaSubstituto " & nCmd_0039
            nCmd_0040 = fTpDado(eTpDado.eChar, 3, True, 0)
            lngText = lngText + "CodEmpresaSub " & nCmd_0040
            nCmd_0041 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "FilialSub " & nCmd_0041
            nCmd_0042 = fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "CodTabelaSub " & nCmd_0042
            nCmd_0043 = fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "DataVigenciaSub " & nCmd_0043
            nCmd_0044 = fTpDado(eTpDado.eChar, 8, True, 0)
            lngText = lngText + "CodGratificacaoSub " & nCmd_0044
            nCmd_0045 = fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "DataDesignacao " & nCmd_0045
            nCmd_0046 = fTpDado(eTpDado.eChar, 50, False, 0)
            lngText = lngText + "CodAtoDesignacao " & nCmd_0046
            nCmd_0047 = fTpDado(eTpDado.eDate, 0, False, 0)
            lngText = lngText + "DataDispensa " & nCmd_0047
            nCmd_0048 = fTpDado(eTpDado.eChar, 50, False, 0)
            lngText = lngText + "CodAtoDispensa " & nCmd_0048
            nCmd_0049 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "TipoAtrib " & nCmd_0049
            nCmd_0050 = fTpDado(eTpDado.eNumber, 0, True, 0)
            lngText = lngText + "TipoSubs " & nCmd_0050
            nCmd_0051 = fTpDado(eTpDado.eChar, 200, False, 0)
            lngText = lngText + "OBS " & nCmd_0051
            nCmd_0052 = fTpDado(eTpDado.eDecimal, 0, False, 0)
            lngText = lngText + "Valor " & nCmd_0052
            nCmd_0053 = fTpDado(eTpDado.eDate, 0, True, 0)
            lngText = lngText + "DataVigenciaInicioSub " & nCmd_0053
            nCmd_0054 = fTpDado(eTpDado.eDate, 0, False, 0)
            lngText = lngText + "DataVigenciaFimSub " & nCmd_0054
            lngText = lngText + "Constraint PK_SUBST "
            ' The same holder and holder validity date can take the same substitute more than once
            ' only under a different DataDesignacao.
            nCmd_0055 = "Primary Key(CodPessoaTitular,DataVigenciaTit,CodPessoaSubstituto,DataDesignacao)"
            lngText = lngText + nCmd_0055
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
            Dim nCmd_0056 As String
            lngText = "ALTER TABLE CES_CARGO" & sInc & sAP
            ' The single-column alters in fSvcPack673 and fSvcPack675 pass 4 as the last argument.
            ' This one passes 2, the same value as the final column of the multi-column alters
            ' below.
            nCmd_0056 = "ElegivelFuncConf " & fTpDado(eTpDado.eBoolean, 0, False, 2)
            lngText = lngText & nCmd_0056 & sFP
            lStack.Push(2)
            GoTo ProximoBloco
        End If
Apoio2:

        ' Only gpsAtoDesignacao is checked. If it already exists, the whole statement is skipped,
        ' so columns added to this list later will not reach databases that already have it.
        If Not fSeJaExisteColuna("GRATIF_PESSOA", "gpsAtoDesignacao") Then
            sTabela = "Alterando GRATIF_PESSOA"
            Dim nCmd_0057 As String
            Dim nCmd_0058 As String
            Dim nCmd_0059 As String
            Dim nCmd_0060 As String
            Dim nCmd_0061 As String
            Dim nCmd_0062 As String
            Dim nCmd_0063 As String
            Dim nCmd_0064 As String
            lngText = "ALTER TABLE GRATIF_PESSOA" & sInc & sAP
            ' Every column except the last passes 3 as the last fTpDado argument, and the last
            ' passes 2 before sFP closes the statement. Keep that split when adding or
            ' reordering columns.
            nCmd_0057 = "gpsAtoDesignacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText & nCmd_0057
            nCmd_0058 = "gpsAtoDispensa " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + nCmd_0058
            nCmd_0059 = "gpsAtoIncorporacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + nCmd_0059
            nCmd_0060 = "gpsIncorporaFuncao " & fTpDado(eTpDado.eBoolean, 0, False, 3)
            lngText = lngText + nCmd_0060
            nCmd_0061 = "gpsDataIniFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0061
            nCmd_0062 = "gpsDataFimFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0062
            nCmd_0063 = "gpsDataIncorporacao " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0063
            nCmd_0064 = "gpsValorIncorporacao " & fTpDado(eTpDado.eDecimal, 0, False, 2)
            lngText = lngText & nCmd_0064 & sFP
            lStack.Push(3)
            GoTo ProximoBloco
        End If
Apoio3:

        ' Same single-column check as for GRATIF_PESSOA: AtoDesignacao stands for all eight
        ' columns in this statement.
        If Not fSeJaExisteColuna("RGL_HISTORICO_GRATIFICACAO", "AtoDesignacao") Then
            sTabela = "Alterando RGL_HISTORICO_GRATIFICACAO"
            Dim nCmd_0065 As String
            Dim nCmd_0066 As String
            Dim nCmd_0067 As String
            Dim nCmd_0068 As String
            Dim nCmd_0069 As String
            Dim nCmd_0070 As String
            Dim nCmd_0071 As String
            Dim nCmd_0072 As String
            lngText = "ALTER TABLE RGL_HISTORICO_GRATIFICACAO" & sInc & sAP
            nCmd_0065 = "AtoDesignacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText & nCmd_0065
            nCmd_0066 = "AtoDispensa " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + nCmd_0066
            nCmd_0067 = "AtoIncorporacao " & fTpDado(eTpDado.eChar, 50, False, 3)
            lngText = lngText + nCmd_0067
            nCmd_0068 = "IncorporaFuncao " & fTpDado(eTpDado.eBoolean, 0, False, 3)
            lngText = lngText + nCmd_0068
            nCmd_0069 = "DataIniFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0069
            nCmd_0070 = "DataFimFuncConf " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0070
            nCmd_0071 = "DataIncorporacao " & fTpDado(eTpDado.eDate, 0, False, 3)
            lngText = lngText + nCmd_0071
            nCmd_0072 = "ValorIncorporacao " & fTpDado(eTpDado.eDecimal, 0, False, 2)
            lngText = lngText & nCmd_0072 & sFP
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
