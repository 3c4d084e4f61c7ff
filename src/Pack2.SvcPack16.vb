' Rebuilds the DIRF table and records version '7750SP16' in DB_VERSAO, while a progress window
' stays open. The fSvcPack16 function first sets up that window and, for database class 1, asks
' for the data and index tablespace names when either is blank. It then runs up to four SQL
' statements in order: an optional DROP, the CREATE, a DELETE and an INSERT. Each one goes through
' a single shared execute block, and an integer stack plays the part of GoSub/Return to jump back
' to the step that comes next. Any error shows a Yes/No box: Yes resumes at the next statement,
' and No ends the update and returns the error text.
Imports VBLibrary

Partial Module Pack2
    Public Function fSvcPack16() As String
        ' Return points for the shared execute block at Forward1_1. Each step pushes a code from 1
        ' to 4 and then jumps there, and the Select Case after the block pops that code to reach
        ' the matching Backward label. A step must push before it jumps, or the empty-stack check
        ' raises an error.
        Dim stack As New Collections.Generic.Stack(Of Integer)
        ' Armed before any work is done, so a failure in the tablespace prompt, in building the
        ' SQL or in any Execute call ends up in the Erro handler.
        On Error GoTo Erro
        Dim sSQL As String = ""
        Dim sPROCESSO As String = ""
        Dim sTable As String = ""
        ' Goes up by one for each statement that passes through the shared execute block.
        Dim mContador As Short
        Dim mPercPasso As Double
        Dim sNomeTabela As String = ""
        Dim iAux1 As Short
        Dim iAux2 As Short
        Dim sMSGSysErr As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #16"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Every step reports the same value, 100, to the progress window rather than a running
        ' share.
        mPercPasso = 100
        mContador = 0

        oProg.CR_SetProgresso("Verificação", mPercPasso * 1)
        VB6Methods.DoEvents6()
        ' Only database class 1 needs the tablespace names, because the CREATE statement adds
        ' tablespace clauses only for that class. Both `And` and `Or` evaluate both operands here.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sPROCESSO = "Solicitação Tablespaces"
            ' The form is shown modally (style 1), so execution waits until it closes and
            ' gfTSStatus has been set.
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' This early exit closes the progress window itself, because it returns without
                ' passing through Cancela.
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' DIRF is dropped only when it already exists, so the CREATE below always starts on a new
        ' table, and any rows it held are lost. Code 1 brings the flow back to Backward1_1 after
        ' the drop.
        If CRRotinas.fSeJaExisteTabela("DIRF") Then
            sPROCESSO = "Removendo DIRF"
            sSQL = "DROP TABLE DIRF"
            stack.Push(1)
            GoTo Forward1_1
        End If

' Reached in two ways: by falling through when DIRF does not exist, and by the stack return after
' the drop.
Backward1_1:

        sPROCESSO = "Criando DIRF"
        ' mTableComplemento is placed between CREATE and TABLE. The table-name extraction in the
        ' execute block rebuilds the same prefix, so both places must keep the same spacing.
        sSQL = "CREATE " & mTableComplemento & " TABLE DIRF ("
        ' The four columns given True as the third fTpDado argument are the same four that form
        ' the primary key. Every other column gets False. A new key column should follow that
        ' pattern.
        sSQL = sSQL & "drfCodEmpresa " & fTpDado(10, 3, True, 0)
        sSQL = sSQL & "drfNroFilial " & fTpDado(3, 0, True, 0)
        sSQL = sSQL & "drfCodRetencao " & fTpDado(10, 10, True, 0)
        sSQL = sSQL & "drfTipoPessoa " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "drfIdentificacao " & fTpDado(10, 14, True, 0)
        sSQL = sSQL & "drfNomeBenef " & fTpDado(10, 70, False, 0)
        ' From here each numbered column takes fTpDado(7, 0, False, 0). The numbers run from 01 to
        ' 14, with the seven amounts for one number grouped together before the next number
        ' starts. No comma is added between columns in this code, so the statement depends on each
        ' fTpDado fragment to separate one definition from the next.
        sSQL = sSQL & "drfRend01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfRend14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDed14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedDp14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevOfic14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPensaoAl14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDedPrevPriv14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIR14 " & fTpDado(7, 0, False, 0)
        ' From here on, each name lists all fourteen numbers in a row instead of being
        ' interleaved. The table's column order follows the order of the text exactly.
        sSQL = sSQL & "drfDiariasAjudaCusto01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfDiariasAjudaCusto14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfIndenRescContrTrab14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfAbonoPecuniario14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfPensaoAposRefor14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfParcIsentaAposent14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfLucrosDividPagos1996 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVlrPagTitualSocioEPP " & fTpDado(7, 0, False, 0)
        ' One of the few text columns among the amount columns, sized 60 through fTpDado(10, 60,
        ' ...). Its numbered amounts follow right after it.
        sSQL = sSQL & "drfOutrRendIsentosDenom " & fTpDado(10, 60, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfOutrRendIsentos14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfMedicoResidente14 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa01 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa02 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa03 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa04 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa05 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa06 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa07 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa08 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa09 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa10 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa11 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa12 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa13 " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "drfVoluntarioFifa14 " & fTpDado(7, 0, False, 0)
        ' The last two columns use type code 4. They are not part of the key.
        sSQL = sSQL & "drfCodPessoa " & fTpDado(4, 0, False, 0)
        sSQL = sSQL & "drfNroMatrExterno " & fTpDado(4, 0, False, 0)
        ' The constraint follows the last column fragment directly, so it depends on that
        ' fragment's trailing separator in the same way the columns do.
        sSQL = sSQL & "Constraint PK_DIRF "
        ' The key is company, branch, withholding code and identification. A second row with the
        ' same four values is rejected.
        sSQL = sSQL & "Primary Key(drfCodEmpresa, drfNroFilial, drfCodRetencao, drfIdentificacao)"
        ' For class 1 the end reads "...drfIdentificacao) USING INDEX TABLESPACE <index>)
        ' TABLESPACE <data>". The index clause sits inside the column list, and the data clause
        ' comes after the closing parenthesis. Other classes just close the list.
        If mClasseBD = 1 Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Code 2 resumes at the DB_VERSAO steps once the CREATE has run.
        stack.Push(2)
        GoTo Forward1_1
Backward1_2:


        sPROCESSO = "Alterando DB_VERSAO"
        ' Deleting the version row first means a rerun of this pack leaves one '7750SP16' row, not
        ' two.
        sSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP16'"
        stack.Push(3)
        GoTo Forward1_1
Backward1_3:

        sSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and then passed to CR_fFormatDataEdit together
        ' with mClasseBD, which produces the literal placed in the VALUES list. The INSERT gives
        ' no column list, so it relies on the column order of DB_VERSAO.
        sSQL = sSQL & "'7750SP16'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        ' Unlike the other steps, this one needs no GoTo: after the push, execution falls straight
        ' into Forward1_1, and the pop of 4 leads to the final step.
        stack.Push(4)
Forward1_1:

        ' Receives the same text that is executed on the next line, and runs before it.
        AtualizaPostgres(sSQL)

        ' A failure here jumps to Erro. If the user answers Yes, Resume Next continues with the
        ' class-0 check below, so the progress update and the stack return still happen and the
        ' following step runs.
        mHdlADO.Execute(sSQL)

        ' Only for class 0, and only for the CREATE statement: InStr returns 0 for the DROP,
        ' DELETE and INSERT texts, so the inner block is skipped for them.
        If mClasseBD = 0 Then
            iAux1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iAux1 Then
                ' Example: if the prefix is L characters long and starts at position 1, "(" is
                ' found at L + 7. Mid then takes 6 characters from position L + 1, giving " DIRF
                ' ", which Trim reduces to "DIRF".
                iAux2 = InStr(sSQL, "(")
                ' The text taken runs from the end of the CREATE prefix to the first opening parenthesis, and
                ' Trim removes the surrounding spaces before the name is passed on.
                sNomeTabela = Trim(Mid(sSQL, iAux1 + Len("CREATE " & mTableComplemento & " TABLE"), iAux2 - iAux1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        mContador = mContador + 1
        ' iAux1 is reused to hold the return value of CR_SetProgresso. The table-name search does
        ' not need it after this point.
        iAux1 = oProg.CR_SetProgresso(sPROCESSO, mPercPasso)
        VB6Methods.DoEvents6()
        GoTo Skip1_1

Skip1_1:
        ' Reaching this point with nothing pushed means the block was entered without a return
        ' point, so error 3 is raised and the Erro handler takes over.
        If stack.Count = 0 Then Err.Raise(3)
        ' Codes 1 to 3 return to the step after the DROP, the CREATE and the DELETE. Code 4
        ' returns to Backward1_4 after the INSERT.
        Select Case stack.Pop
            Case 1 : GoTo Backward1_1
            Case 2 : GoTo Backward1_2
            Case 3 : GoTo Backward1_3
            Case 4 : GoTo Backward1_4
        End Select
' Reached only through the return after the INSERT, so it is the last step of the sequence.
Backward1_4:
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty string is the success result. Every failure path returns a non-empty message
        ' instead.
        fSvcPack16 = ""

' Both the success path and a declined error come here, so the progress window is closed on either
' path.
Cancela:
        Call oProg.CR_Termina()

        Exit Function

Erro:
        ' The message takes the form "(<number>)-<description>", then the process name and the
        ' failing SQL on separate lines, which tells the user which step and statement failed.
        sMSGSysErr = "(" & Err.Number & ")-" & Err.Description
        sMSGSysErr = sMSGSysErr & vbCrLf & _
                "Processo: " & sPROCESSO & vbCrLf & _
                sSQL
        ' The "!Continua atualização?" text is joined to the SQL directly, so the prompt comes
        ' right after the statement text.
        If VB6Methods.MsgBox6(sMSGSysErr & "!Continua atualização?", _
                   MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues with the statement after the one that raised the error, so the
            ' remaining steps still run.
            Resume Next
        End If
        ' When the user declines, the error text becomes the return value, and Resume Cancela
        ' closes the progress window before the exit.
        fSvcPack16 = sMSGSysErr
        Resume Cancela
    End Function
End Module
