' Two schema-update routines add tables for a service-pack level and return an empty string on
' success or an error text when they stop. Each step builds one DDL statement, pushes a return
' code on a local Stack and jumps to the shared monta_tabela block. That block executes the
' statement, advances the progress window and pops the code to decide which label to jump to next.
' Both routines read module state they do not own: oProg for progress, mHdlADO for execution,
' mClasseBD and mTableComplemento for dialect, and the tablespace globals. Any error goes to
' TrataErro, where the user chooses whether to continue or stop.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports ADODB
Imports CRLib80
Imports CRProg80
Imports CRLibFAD80
Partial Module Pack1
	
    ''' <summary>
    ''' Creates PARAMETRO_ESOCIAL_EMPRESA when it is missing. If an existing copy has a column
    ''' spelled paEmpConteudoParam, it first drops that copy and then creates the table again.
    ''' </summary>
    Function fSvcPack691() As String
        ' Holds the label code monta_tabela returns to. Each branch pushes exactly one code before
        ' jumping, and each pass through monta_tabela pops one, so the stack is empty again
        ' between steps.
        Dim gstAtualizacao As New Stack(Of Integer)

        ' Set before any work, so failures in the tablespace form, the existence checks or Execute
        ' all reach TrataErro with the description and SQL of the step in progress.
        On Error GoTo TrataErro

        Dim vsComandoSQL As String = ""
        Dim viPosIni As Short
        Dim viPosFim As Short
        Dim vsDescProcesso As String = ""
        Dim vsNomeTabela As String = ""
        Dim vsMsg As String = ""
        Dim vsFP As String = ""
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 691"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With 100 / 2 here, the step counter times this value gives 50 for the first step and 100
        ' for the second. That product is passed to CR_SetProgresso through CShort.
        Dim vsPorcentagem As Double = 100 / 2 '//valor inversamente proporcional a quantidade de passos dentro de cada select

        Dim viContPasso As Short : viContPasso = 0 '//inicializando com zero para contabilizar o primeiro passo.

        ' Shows 50 (50 * 1) before any step runs. The first executed step also reports 50, so the
        ' bar only moves when a second step completes.
        oProg.CR_SetProgresso("Verificação", vsPorcentagem * 1)
        VB6.DoEvents6()

        ' Tablespace names are needed only when mClasseBD = 1, because only that branch appends
        ' TABLESPACE clauses. Show(1, ...) opens the form modally. If gfTSStatus is still False
        ' afterwards, the routine returns a message without running any DDL, but it still closes
        ' the progress window through FimExec.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsDescProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then fSvcPack691 = "Tablespaces não informadas!" : GoTo FimExec
        End If


        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)

        ' The check looks for the paEmp spelling, while the table created below uses parEmp
        ' prefixes. A table this routine created is therefore not dropped again on a later run.
        If fSeJaExisteTabela("PARAMETRO_ESOCIAL_EMPRESA") Then
            If fSeJaExisteColuna("PARAMETRO_ESOCIAL_EMPRESA", "paEmpConteudoParam") Then
                vsDescProcesso = "Removendo registros de PARAMETRO_ESOCIAL_EMPRESA"
                ' DROP TABLE discards the existing rows, and nothing is copied into the recreated
                ' table. The push of 1 makes monta_tabela jump back to verificacao, where the
                ' table no longer exists and is created.
                vsComandoSQL = "DROP TABLE PARAMETRO_ESOCIAL_EMPRESA"
                gstAtualizacao.Push(1)
                GoTo monta_tabela
            End If
        End If

' Reached by falling through when no drop was needed, or by the jump from monta_tabela after the
' drop.
verificacao:

        If Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_EMPRESA") Then
            vsDescProcesso = "Criando PARAMETRO_ESOCIAL_EMPRESA"
            ' The CREATE prefix includes mTableComplemento between CREATE and TABLE. monta_tabela
            ' searches for the same text to extract the table name, so both places must build the
            ' prefix identically.
            vsComandoSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_EMPRESA ("
            ' The third fTpDado argument is True for exactly the two primary-key columns. No
            ' separator is added between definitions or before the constraint, so it must come
            ' from the fTpDado text.
            vsComandoSQL = vsComandoSQL & "parEmpCodEmpresa " & fTpDado(10, 3, True, 0)
            vsComandoSQL = vsComandoSQL & "parEmpNroSequencial " & fTpDado(3, 0, True, 0)
            vsComandoSQL = vsComandoSQL & "parEmpNomeParametro " & fTpDado(10, 70, False, 0)
            vsComandoSQL = vsComandoSQL & "parEmpConteudoParam " & fTpDado(10, 250, False, 0)
            vsComandoSQL = vsComandoSQL & "parEmpConteudoData " & fTpDado(8, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "parEmpConteudoValorInt " & fTpDado(4, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "parEmpConteudoValorDbl " & fTpDado(7, 0, False, 0)

            vsComandoSQL = vsComandoSQL & "Constraint PK_PARESEMPRESA "
            vsComandoSQL = vsComandoSQL & "Primary Key(parEmpCodEmpresa,  parEmpNroSequencial)"

            ' With mClasseBD = 1, the index tablespace goes inside the parentheses after the key
            ' and the data tablespace after the closing parenthesis, giving "Primary Key(...)
            ' USING INDEX TABLESPACE <gsTSINDEX>) TABLESPACE <gsTSDADOS>".
            If mClasseBD = 1 Then
                vsComandoSQL = vsComandoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vsComandoSQL = vsComandoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vsComandoSQL = vsComandoSQL & ")"
            End If
            ' Code 2 sends control to seta_versao once the CREATE has run.
            gstAtualizacao.Push(2)
            GoTo monta_tabela
        End If

' Reached by falling through when the table already exists with the new spelling, or by the jump
' after the CREATE. An empty return value signals success.
seta_versao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack691 = ""
' Common exit for success, a refused tablespace form and the user choosing to stop. CR_Termina
' runs on each of these paths.
FimExec:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' vsDescProcesso and vsComandoSQL hold whatever the last step set. An error before any DDL
        ' shows the tablespace description or an empty SQL text.
        vsMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & vsDescProcesso & vbNewLine & vsComandoSQL
        ' Yes resumes at the statement after the failing one. For example, after a failed Execute,
        ' the name parsing, progress update and Pop still run, so the remaining steps continue.
        If VB6.MsgBox6(vsMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' No returns the message as the result. Resume FimExec clears the error state and still
        ' closes the progress window.
        fSvcPack691 = vsMsg
        Resume FimExec

' Shared executor. It expects vsComandoSQL and vsDescProcesso to be set for the current step and
' one return code to be on the stack.
monta_tabela:

        AtualizaPostgres(vsComandoSQL)
        mHdlADO.Execute(vsComandoSQL)

        ' Only for mClasseBD = 0, the created table's name is passed to sSetPermiteStrNula. A DROP
        ' statement lacks the CREATE prefix, so InStr returns 0 and the block is skipped.
        If mClasseBD = 0 Then

            ' The name is cut from the end of the CREATE prefix, whose length follows
            ' mTableComplemento, up to the first "(" and is passed to sSetPermiteStrNula.
            viPosIni = InStr(vsComandoSQL, "CREATE " & mTableComplemento & " TABLE")
            ' Relies on the first "(" in the statement being the one after the table name, so
            ' mTableComplemento must not contain "(".
            If viPosIni <> 0 Then
                viPosFim = InStr(vsComandoSQL, "(")
                vsNomeTabela = Trim(Mid(vsComandoSQL, viPosIni + Len("CREATE " & mTableComplemento & " TABLE"), viPosFim - viPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vsNomeTabela)
            End If
        End If

        ' The counter multiplied by 50 gives 50 after the first step and 100 after the second.
        ' CShort converts the Double product.
        viContPasso = viContPasso + 1
        ' viPosIni is reused to receive the return value, since its position value is no longer
        ' needed.
        viPosIni = oProg.CR_SetProgresso(vsDescProcesso, CShort(viContPasso * vsPorcentagem))
        VB6.DoEvents6()

        ' Reaching this point with nothing pushed is turned into error 3 so that it goes through
        ' TrataErro like any other failure.
        If gstAtualizacao.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop removes the code. 1 goes back to verificacao to create the table after the drop, and
        ' 2 finishes at seta_versao.
        Select Case gstAtualizacao.Pop
            Case 1
                GoTo verificacao
            Case 2
                GoTo seta_versao
        End Select


    End Function
''' <summary>
''' Creates DIRF_RRA and then COMPR_REND_PAGOS_RRA, skipping each one that already exists. Both
''' statements go through the same monta_tabela block.
''' </summary>
Function fSvcPack694() As String
        ' Receives code 1 after DIRF_RRA and 2 after COMPR_REND_PAGOS_RRA. The stack never holds
        ' more than one code at a time.
        Dim gstAtualizacao As New Stack(Of Integer)

        On Error GoTo TrataErro

        Dim vsComandoSQL As String = ""
        Dim viPosIni As Short
        Dim viPosFim As Short
        Dim vsDescProcesso As String = ""
        Dim vsNomeTabela As String = ""
        Dim vsMsg As String = ""
        Dim vsFP As String = ""
        Dim vsInc As String = ""
        Dim vsAlt As String = ""
        Dim vsAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 694"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' If both tables are created, the steps report 50 and then 100. If only one is created, it
        ' reports 50 and seta_versao jumps to 100.
        Dim vsPorcentagem As Double = 100 / 2 '//valor inversamente proporcional a quantidade de passos dentro de cada select

        Dim viContPasso As Short : viContPasso = 0 '//inicializando com zero para contabilizar o primeiro passo.

        oProg.CR_SetProgresso("Verificação", vsPorcentagem * 1)
        VB6.DoEvents6()

        ' Same tablespace rule as in fSvcPack691: if the modal form ends with gfTSStatus False, no
        ' table is created and the text is returned.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vsDescProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then fSvcPack694 = "Tablespaces não informadas!" : GoTo FimExec
        End If


        InicializaVariaveis(vsAlt, vsInc, vsAP, vsFP)


        ' When DIRF_RRA exists, control falls through to atualiz_estrutura_pessoal without pushing
        ' anything.
        If Not fSeJaExisteTabela("DIRF_RRA") Then
            vsDescProcesso = "Criando DIRF_RRA"
            vsComandoSQL = "CREATE " & mTableComplemento & " TABLE DIRF_RRA ("
            ' The third fTpDado argument is True for exactly the five primary-key columns declared
            ' below.
            vsComandoSQL = vsComandoSQL & "drfCodEmpresa " & fTpDado(10, 3, True, 0)
            vsComandoSQL = vsComandoSQL & "drfNroFilial " & fTpDado(3, 0, True, 0)
            vsComandoSQL = vsComandoSQL & "drfCodRetencao " & fTpDado(10, 10, True, 0)
            vsComandoSQL = vsComandoSQL & "drfTipoPessoa " & fTpDado(3, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfIdentificacao " & fTpDado(10, 14, True, 0)
            vsComandoSQL = vsComandoSQL & "drfNomeBenef " & fTpDado(10, 70, False, 0)
            vsComandoSQL = vsComandoSQL & "drfNrRRA " & fTpDado(3, 0, True, 0)
            vsComandoSQL = vsComandoSQL & "drfDeclPagador " & fTpDado(3, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfNroProcesso " & fTpDado(10, 50, False, 0)
            vsComandoSQL = vsComandoSQL & "drfIdTpAdv " & fTpDado(3, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfInscrAdv " & fTpDado(10, 20, False, 0)
            vsComandoSQL = vsComandoSQL & "drfNomeAdv " & fTpDado(10, 70, False, 0)

            vsComandoSQL = vsComandoSQL & "drfNatureza " & fTpDado(10, 250, False, 0)

            ' Fourteen numbered groups, suffixes 01 to 14, repeat the same eight columns, all
            ' built with fTpDado(7, 0, False, 0).
            vsComandoSQL = vsComandoSQL & "drfRTRT01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6501 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES01 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6502 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES02 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6503 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES03 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6504 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES04 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6505 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES05 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6506 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES06 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6507 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES07 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6508 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES08 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6509 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES09 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6510 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES10 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6511 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES11 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6512 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES12 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6513 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES13 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTRT14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPO14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTPA14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRTIRF14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIMOG14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfRIP6514 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfDAJUD14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfQTMESES14 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfCodPessoa " & fTpDado(4, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "drfNroMatrExterno " & fTpDado(4, 0, False, 0)

            ' The key is company, branch, retention code, identification and RRA number. The same
            ' values cannot repeat across the numbered groups of one row.
            vsComandoSQL = vsComandoSQL & "Constraint PK_DIRFRRA "
            vsComandoSQL = vsComandoSQL & "Primary Key(drfCodEmpresa, drfNroFilial, drfCodRetencao, drfIdentificacao, drfNrRRA)"

            If mClasseBD = 1 Then
                vsComandoSQL = vsComandoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vsComandoSQL = vsComandoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vsComandoSQL = vsComandoSQL & ")"
            End If
            ' Code 1 returns to atualiz_estrutura_pessoal so that the second table is checked
            ' next.
            gstAtualizacao.Push(1)
            GoTo monta_tabela
        End If

' Reached by falling through when DIRF_RRA already existed, or by the jump after creating it.
atualiz_estrutura_pessoal:

        ' Uses a single unnumbered set of the eight value columns and keys on cprCPF where
        ' DIRF_RRA uses drfIdentificacao. Both are 14-character, non-null columns.
        If Not fSeJaExisteTabela("COMPR_REND_PAGOS_RRA") Then
            vsDescProcesso = "Criando COMPR_REND_PAGOS_RRA"
            vsComandoSQL = "CREATE " & mTableComplemento & " TABLE COMPR_REND_PAGOS_RRA ("
            vsComandoSQL = vsComandoSQL & "cprCodEmpresa " & fTpDado(10, 3, True, 0)
            vsComandoSQL = vsComandoSQL & "cprNroFilial " & fTpDado(3, 0, True, 0)
            vsComandoSQL = vsComandoSQL & "cprCodRetencao " & fTpDado(10, 10, True, 0)
            vsComandoSQL = vsComandoSQL & "cprCPF " & fTpDado(10, 14, True, 0)
            vsComandoSQL = vsComandoSQL & "cprCodPessoa " & fTpDado(4, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNomeBenef " & fTpDado(10, 70, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNrRRA " & fTpDado(3, 0, True, 0)
            vsComandoSQL = vsComandoSQL & "cprDeclPagador " & fTpDado(3, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNroProcesso " & fTpDado(10, 50, False, 0)
            vsComandoSQL = vsComandoSQL & "cprIdTpAdv " & fTpDado(3, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprInscrAdv " & fTpDado(10, 20, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNomeAdv " & fTpDado(10, 70, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNatureza " & fTpDado(10, 250, False, 0)

            vsComandoSQL = vsComandoSQL & "cprObservacao " & fTpDado(10, 250, False, 0)

            vsComandoSQL = vsComandoSQL & "cprRTRT " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprRTPO " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprRTPA " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprRTIRF " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprRIMOG " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprRIP65 " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprDAJUD " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprQTMESES " & fTpDado(7, 0, False, 0)
            vsComandoSQL = vsComandoSQL & "cprNroFilialCentral " & fTpDado(3, 0, False, 0)

            ' The third fTpDado argument is True for exactly the five columns listed in this key.
            vsComandoSQL = vsComandoSQL & "Constraint PK_CPRENDPGRRA "
            vsComandoSQL = vsComandoSQL & "Primary Key(cprCodEmpresa, cprNroFilial, cprCodRetencao, cprCPF, cprNrRRA)"

            If mClasseBD = 1 Then
                vsComandoSQL = vsComandoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vsComandoSQL = vsComandoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vsComandoSQL = vsComandoSQL & ")"
            End If
            ' Code 2 ends the run at seta_versao after this CREATE.
            gstAtualizacao.Push(2)
            GoTo monta_tabela
        End If

' Also reached directly when COMPR_REND_PAGOS_RRA already exists.
seta_versao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack694 = ""
' CR_Termina runs on success, on a refused tablespace form and when the user stops after an error.
FimExec:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        vsMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & vsDescProcesso & vbNewLine & vsComandoSQL
        ' Yes continues after the failing statement, so the remaining table can still be
        ' attempted. No returns the message and exits through FimExec.
        If VB6.MsgBox6(vsMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack694 = vsMsg
        Resume FimExec

' Same executor as in fSvcPack691. It requires the statement, its description and one pushed code.
monta_tabela:

        AtualizaPostgres(vsComandoSQL)
        mHdlADO.Execute(vsComandoSQL)

        If mClasseBD = 0 Then

            ' With an n-character mTableComplemento, the prefix is 13+n long and "(" sits at 24+n
            ' in "CREATE ... TABLE DIRF_RRA (". Mid then starts at 14+n with length 10, and Trim
            ' leaves DIRF_RRA.
            viPosIni = InStr(vsComandoSQL, "CREATE " & mTableComplemento & " TABLE")
            If viPosIni <> 0 Then
                viPosFim = InStr(vsComandoSQL, "(")
                vsNomeTabela = Trim(Mid(vsComandoSQL, viPosIni + Len("CREATE " & mTableComplemento & " TABLE"), viPosFim - viPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vsNomeTabela)
            End If
        End If

        ' One step gives 50 and two steps give 100. The product passes through CShort.
        viContPasso = viContPasso + 1
        viPosIni = oProg.CR_SetProgresso(vsDescProcesso, CShort(viContPasso * vsPorcentagem))
        VB6.DoEvents6()

        ' An empty stack here is raised as error 3 and handled by TrataErro.
        If gstAtualizacao.Count = 0 Then
            Err.Raise(3)
        End If

        ' 1 continues with COMPR_REND_PAGOS_RRA and 2 finishes at seta_versao.
        Select Case gstAtualizacao.Pop
            Case 1
                GoTo atualiz_estrutura_pessoal
            Case 2
                GoTo seta_versao
        End Select

    End Function
End Module
