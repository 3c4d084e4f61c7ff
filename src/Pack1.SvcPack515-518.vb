' Applies database schema updates #515 to #518, one function each. Each function checks which
' tables or columns are missing, builds the CREATE, ALTER or DROP text, and runs it through a
' shared block under the Atualiza label. A local Stack(Of Integer) stands in for GoSub: a step
' pushes a number and jumps to Atualiza, and the Select Case at the end pops that number and jumps
' back to the label after the step. Steps therefore run in source order, and a step whose object
' already exists is skipped. All four functions use the module state oProg, mHdlADO, mClasseBD,
' mTableComplemento and the tablespace names, and return an empty string on success or a message
' when stopped.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Adds four columns to DEPENDENTE in one ALTER. The presence test looks only at depDINumero,
    ''' so the four columns are treated as added together.
    ''' </summary>
    Public Function fSvcPack515() As String

        'Atualização #515
        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)

        ' Set before anything else, so a failure in the tablespace prompt, an existence check or a
        ' statement lands in Erro_Default, which can resume at the next statement.
        On Error GoTo Erro_Default

        Dim lsSql As String = ""
        Dim lPosA, lPosB As Int16
        Dim sMsg As String = ""
        Dim sNomeTabela As String = ""
        Dim sTitulo As String = ""
        'Variaveis genericas para atualizaçao de QUALQUER tabela.
        Dim lContador As Int16
        Dim lProgresso As Double
        Dim sFP As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #515"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' One statement is expected, so that step is worth the whole 100, and the first
        ' Verificação report already shows one step's worth.
        lProgresso = 100
        lContador = 0

        'FAZ CRITICAS INICIAIS DA ATUALIZACAO

        oProg.CR_SetProgresso("Verificação", lProgresso * ((1) / 1))
        VB6Methods.DoEvents6()

        'solicita tablespace se nao informado
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' The tablespaces are asked for only when mClasseBD = 1. The form is modal and sets
            ' gfTSStatus; if it is still False, the update closes the progress window and stops
            ' before any DDL.
            sTitulo = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' This must run before any ALTER text is built, because each ALTER concatenates sInc,
        ' sAP and sFP.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'ALTERACOES TABELA DEPENDENTE

        If Not fSeJaExisteColuna("DEPENDENTE", "depDINumero") Then

            sTitulo = "Alterando DEPENDENTE"
            lsSql = "ALTER TABLE DEPENDENTE" & sInc & sAP
            ' Each column except the last passes 3 as the fourth fTpDado argument and the last
            ' passes 4, the same pattern as every ALTER in these functions; sFP ends the statement
            ' after that.
            lsSql = lsSql & "depDINumero " & fTpDado(10, 20, False, 3)
            lsSql = lsSql & "depDIDtEmissao " & fTpDado(8, 0, False, 3)
            lsSql = lsSql & "depDIOrgaoEmissor " & fTpDado(10, 10, False, 3)
            lsSql = lsSql & "depDIEstado " & fTpDado(10, 2, False, 4)
            lsSql = lsSql & sFP

            ' Return code 1 makes the Select Case after Atualiza jump back to AtualReg.
            lPilhaRetorno.Push(1)

            GoTo Atualiza
        End If
' Reached directly when the column exists, or from Atualiza after the ALTER ran; the final
' progress value is 100 whether or not the step ran.
AtualReg:
        oProg.CR_SetProgresso("Setando Versão", 100)
        'O comando abaixo retorna um valor
        fSvcPack515 = ""
' Common exit. The error path resumes here after storing its message as the result, so the
' progress window is closed on success and on abort alike.
Proximo:
        oProg.CR_Termina()
        Exit Function

' The message holds the error number and text, the step title and the SQL last built. Yes resumes
' at the statement after the failing one, so a failed Execute inside Atualiza still advances the
' progress and pops its return code. No makes the message the function result and leaves through
' Proximo.
Erro_Default:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                                               "Processo: " & sTitulo & vbCrLf &
                                                lsSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next

        'Return string with error name
        fSvcPack515 = sMsg
        Resume Proximo
Atualiza:

        ' The statement goes to AtualizaPostgres before it is executed on the shared connection
        ' mHdlADO, and both calls get the same text.
        AtualizaPostgres(lsSql)
        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' Only CREATE TABLE statements match. For them the table name, cut from the prefix end
            ' up to the first "(", goes to sSetPermiteStrNula. ALTER and DROP statements skip
            ' this.
            lPosA = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lPosA Then
                lPosB = InStr(lsSql, "(")
                sNomeTabela = Trim(Mid$(lsSql, lPosA + Len("CREATE " + mTableComplemento + " TABLE"), lPosB - lPosA - Len("CREATE " + mTableComplemento + " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        ' Each executed statement reports lContador * lProgresso, so the second statement shows 2 *
        ' 100 = 200.
        lPosA = oProg.CR_SetProgresso(sTitulo, lContador * lProgresso)
        VB6Methods.DoEvents6()

        ' An empty stack means Atualiza was entered without a pushed return code. Error 3 sends
        ' that case to Erro_Default instead of letting Pop run on an empty stack.
        If lPilhaRetorno.Count = 0 Then Err.Raise(3)

        ' This function pushes only code 1, so only that case is listed.
        Select Case lPilhaRetorno.Pop()
            Case 1 : GoTo AtualReg
        End Select

    End Function

    ''' <summary>
    ''' Rebuilds RATEIO_PROJETO_ATIV: it drops the table if present, then creates it with the
    ''' columns and the ten-column primary key below.
    ''' </summary>
    Public Function fSvcPack517() As String

        'Atualização #517
        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo Erro_Default
        Dim lsSql As String = ""
        Dim lPosA, lPosB As Int16
        Dim sMsg As String = ""
        Dim sNomeTabela As String = ""
        Dim sTitulo As String = ""
        'Variaveis genericas para atualizaçao de QUALQUER tabela.
        Dim lContador As Int16
        Dim lProgresso As Double
        Dim sFP As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #517"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Two statements at 50 each. A DROP followed by a CREATE reaches 100 inside Atualiza. On a
        ' database without the table only the CREATE runs, and the bar shows 50 until the final
        ' 100.
        lProgresso = 100 / 2
        lContador = 0

        'FAZ CRITICAS INICIAIS DA ATUALIZACAO

        oProg.CR_SetProgresso("Verificação", lProgresso * ((1) / 1))
        VB6Methods.DoEvents6()

        'solicita tablespace se nao informado
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'TRABALHANDO BASE PARA ACRECENTAR TABELA

        If fSeJaExisteTabela("RATEIO_PROJETO_ATIV") Then
            sTitulo = "Removendo RATEIO_PROJETO_ATIV"
            ' Dropping first means rows of an existing table are not kept; the table comes back
            ' empty with the current column list.
            lsSql = "DROP TABLE RATEIO_PROJETO_ATIV"
            lPilhaRetorno.Push(1)
            GoTo Atualiza
        End If
AtualReg1:
        ' Checked again instead of assumed dropped. If the DROP failed and the user chose to
        ' continue, the table still exists and the CREATE is skipped.
        If Not fSeJaExisteTabela("RATEIO_PROJETO_ATIV") Then
            sTitulo = "Criando RATEIO_PROJETO_ATIV"

            lsSql = "CREATE " + mTableComplemento + " TABLE RATEIO_PROJETO_ATIV ("
            ' In every CREATE in these functions, the columns passing True as the third fTpDado
            ' argument are exactly the primary-key columns; keep that match when changing the key.
            lsSql = lsSql & "rtpCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSql = lsSql & "rtpCodProjeto " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "rtpCodAtividade " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "rtpCodPessoa " & fTpDado(4, 0, True, 0)
            lsSql = lsSql & "rtpTipoFolha " & fTpDado(10, 4, False, 0)
            lsSql = lsSql & "rtpTipoFolhaSecund " & fTpDado(10, 4, True, 0)
            lsSql = lsSql & "rtpDataCompet " & fTpDado(4, 0, True, 0)
            lsSql = lsSql & "rtpDtInicVigencia " & fTpDado(8, 0, True, 0)
            lsSql = lsSql & "rtpDtFimVigencia " & fTpDado(8, 0, False, 0)
            lsSql = lsSql & "rtpCaracFolha " & fTpDado(3, 0, True, 0)
            lsSql = lsSql & "rtpCodigoRubrica " & fTpDado(3, 0, True, 0)
            lsSql = lsSql & "rtpValorReferencia " & fTpDado(7, 0, False, 0)
            lsSql = lsSql & "rtpValorMonetario " & fTpDado(7, 0, False, 0)
            lsSql = lsSql & "rtpDataPagto " & fTpDado(8, 0, False, 0)
            lsSql = lsSql & "rtpCodLotacao " & fTpDado(10, 17, True, 0)

            ' The constraint text is appended directly after the last column's fTpDado output;
            ' this code adds no separator of its own.
            lsSql = lsSql & "Constraint PK_RATPRJATIV "
            lsSql = lsSql & "Primary Key(rtpCodEmpresa,rtpCodProjeto,rtpCodAtividade,rtpCodPessoa,rtpDataCompet,rtpTipoFolhaSecund,rtpDtInicVigencia,rtpCaracFolha,rtpCodigoRubrica,rtpCodLotacao)"

            ' With mClasseBD = 1, the key index goes to gsTSINDEX and the table to gsTSDADOS, the
            ' values checked or prompted for at the start. The parenthesis closing the column list
            ' comes before TABLESPACE. Other classes only close the list.
            If mClasseBD = 1 Then
                lsSql = lsSql & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
            Else
                lsSql = lsSql & ")"
            End If

            ' Code 2 returns to AtualReg2, past the CREATE. Code 1 from the DROP returns to
            ' AtualReg1, so the CREATE check runs next.
            lPilhaRetorno.Push(2)
            GoTo Atualiza

        End If
AtualReg2:

        oProg.CR_SetProgresso("Setando Versão", 100)
        'O comando abaixo retorna um valor
        fSvcPack517 = ""
Proximo:
        oProg.CR_Termina()
        Exit Function

Erro_Default:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                                               "Processo: " & sTitulo & vbCrLf &
                                                lsSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next

        'Return string with error name
        fSvcPack517 = sMsg
        Resume Proximo

Atualiza:
        AtualizaPostgres(lsSql)
        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' The DROP text has no CREATE prefix and skips this block. For the CREATE, if the
            ' prefix is 14 characters long and found at 1, the space follows at 15,
            ' RATEIO_PROJETO_ATIV spans 16 to 34 and "(" sits at 36. Mid then takes 36 - 1 - 14 =
            ' 21 characters from position 15, and Trim leaves the bare name.
            lPosA = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lPosA Then
                lPosB = InStr(lsSql, "(")
                sNomeTabela = Trim(Mid$(lsSql, lPosA + Len("CREATE " + mTableComplemento + " TABLE"), lPosB - lPosA - Len("CREATE " + mTableComplemento + " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lPosA = oProg.CR_SetProgresso(sTitulo, lContador * lProgresso)
        VB6Methods.DoEvents6()

        If lPilhaRetorno.Count = 0 Then Err.Raise(3)

        ' Only codes 1 and 2 are pushed in this function.
        Select Case lPilhaRetorno.Pop()
            Case 1 : GoTo AtualReg1
            Case 2 : GoTo AtualReg2
        End Select

    End Function

    ''' <summary>
    ''' Adds four observation columns to TRN_CURSO in one ALTER; only crsObservacao1 is tested, so
    ''' the four are treated as added together.
    ''' </summary>
    Public Function fSvcPack518() As String

        'Atualização #518
        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo Erro_Default
        Dim lsSql As String = ""
        Dim lPosA, lPosB As Int16
        Dim sMsg As String = ""
        Dim sNomeTabela As String = ""
        Dim sTitulo As String = ""
        'Variaveis genericas para atualizaçao de QUALQUER tabela.
        Dim lContador As Int16
        Dim lProgresso As Double
        Dim sFP As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #518"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' A single ALTER, so one step counts as the whole 100.
        lProgresso = 100
        lContador = 0

        'FAZ CRITICAS INICIAIS DA ATUALIZACAO

        oProg.CR_SetProgresso("Verificação", lProgresso * ((1) / 1))
        VB6Methods.DoEvents6()

        'solicita tablespace se nao informado
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteColuna("TRN_CURSO", "crsObservacao1") Then

            sTitulo = "Alterando TRN_CURSO"
            lsSql = "ALTER TABLE TRN_CURSO" & sInc & sAP
            lsSql = lsSql & "crsObservacao1 " & fTpDado(10, 250, False, 3)
            lsSql = lsSql & "crsObservacao2 " & fTpDado(10, 250, False, 3)
            lsSql = lsSql & "crsObservacao3 " & fTpDado(10, 250, False, 3)
            lsSql = lsSql & "crsObservacao4 " & fTpDado(10, 250, False, 4)
            lsSql = lsSql & sFP

            ' Code 1 makes Atualiza come back to AtualReg1, which writes the final progress.
            lPilhaRetorno.Push(1)

            GoTo Atualiza
        End If
AtualReg1:

        oProg.CR_SetProgresso("Setando Versão", 100)
        'O comando abaixo retorna um valor
        fSvcPack518 = ""
Proximo:
        oProg.CR_Termina()
        Exit Function

Erro_Default:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                                               "Processo: " & sTitulo & vbCrLf &
                                                lsSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next

        'Return string with error name
        fSvcPack518 = sMsg
        Resume Proximo
Atualiza:

        AtualizaPostgres(lsSql)
        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            lPosA = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            ' This function builds only ALTER TABLE text, which never contains the CREATE prefix,
            ' so sSetPermiteStrNula is not reached here.
            If lPosA Then
                lPosB = InStr(lsSql, "(")
                sNomeTabela = Trim(Mid$(lsSql, lPosA + Len("CREATE " + mTableComplemento + " TABLE"), lPosB - lPosA - Len("CREATE " + mTableComplemento + " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lPosA = oProg.CR_SetProgresso(sTitulo, lContador * lProgresso)
        VB6Methods.DoEvents6()

        If lPilhaRetorno.Count = 0 Then Err.Raise(3)

        Select Case lPilhaRetorno.Pop()
            Case 1 : GoTo AtualReg1
        End Select

    End Function

    ''' <summary>
    ''' Runs up to eight independent steps in order: new columns for TERMO_RESC_HEADER, SINDICATO,
    ''' TIPCONTR, TERMO_RESC_DETALHE, PESSOA_FUNC and RGL_GRUPO_HORARIO, and the new tables TPCTTRCT
    ''' and LANCAMENTO_CONTABIL_COMPL. A step is skipped when its object already exists.
    ''' </summary>
    Public Function fSvcPack516() As String

        'Atualização #516
        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo Erro_Default

        Dim lsSql As String = ""
        Dim lPosA, lPosB As Int16
        Dim sMsg As String = ""
        Dim sNomeTabela As String = ""
        Dim sTitulo As String = ""
        'Variaveis genericas para atualizaçao de QUALQUER tabela.
        Dim lContador As Int16
        Dim lProgresso As Double
        Dim sFP As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #516"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Eight steps at 12.5 each: when all eight run, the last Atualiza report is 8 * 12.5 =
        ' 100. On a partly updated database the bar stops lower until the final 100.
        lProgresso = 100 / 8
        lContador = 0

        'FAZ CRITICAS INICIAIS DA ATUALIZACAO

        oProg.CR_SetProgresso("Verificação", lProgresso * ((1) / 1))
        VB6Methods.DoEvents6()

        'solicita tablespace se nao informado
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'adicionar coluna nas tabela TERMO_RESC_HEADER
        If Not fSeJaExisteColuna("TERMO_RESC_HEADER", "trhPensaoAlimFGTS") Then
            sTitulo = "Alterando TERMO_RESC_HEADER"
            lsSql = "ALTER TABLE TERMO_RESC_HEADER" & sInc & sAP
            lsSql = lsSql & "trhPensaoAlimFGTS " & fTpDado(7, 0, False, 4)
            lsSql = lsSql & sFP
            ' Each step pushes the number of the label that follows it, so code 1 resumes at
            ' AtualReg1 and the SINDICATO check.
            lPilhaRetorno.Push(1)
            GoTo Atualiza
        End If
AtualReg1:
        If Not fSeJaExisteColuna("SINDICATO", "sinCodigoSindical") Then
            sTitulo = "Alterando SINDICATO"
            lsSql = "ALTER TABLE SINDICATO" & sInc & sAP
            lsSql = lsSql & "sinCodigoSindical " & fTpDado(10, 20, False, 4)
            lsSql = lsSql & sFP
            lPilhaRetorno.Push(2)
            GoTo Atualiza
        End If
AtualReg2:
        If Not fSeJaExisteColuna("TIPCONTR", "cadCodTipoContrTRCT") Then
            sTitulo = "Alterando TIPCONTR"
            lsSql = "ALTER TABLE TIPCONTR" & sInc & sAP
            lsSql = lsSql & "cadCodTipoContrTRCT " & fTpDado(10, 2, False, 4)
            lsSql = lsSql & sFP
            lPilhaRetorno.Push(3)
            GoTo Atualiza
        End If
AtualReg3:

        ' Unlike fSvcPack517, an existing TPCTTRCT is kept as it is; the CREATE runs only when the
        ' table is absent.
        If Not fSeJaExisteTabela("TPCTTRCT") Then
            sTitulo = "Criando TPCTTRCT"
            lsSql = "CREATE " + mTableComplemento + " TABLE TPCTTRCT ("
            lsSql = lsSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            lsSql = lsSql & "cadDenominacao " & fTpDado(10, 50, False, 0)
            lsSql = lsSql & "cadReserva " & fTpDado(10, 20, False, 0)
            lsSql = lsSql & "Constraint PK_TPCTTRCT "
            lsSql = lsSql & "Primary Key(cadCodDetAssunto)"
            ' Same tablespace split as the other CREATE statements: the index goes to gsTSINDEX
            ' and the data to gsTSDADOS only for mClasseBD = 1.
            If mClasseBD = 1 Then
                lsSql = lsSql & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
            Else
                lsSql += ")"
            End If
            lPilhaRetorno.Push(4)
            GoTo Atualiza
        End If
AtualReg4:

        ' Six columns added together, tested only by trdCodRubrica3.
        If Not fSeJaExisteColuna("TERMO_RESC_DETALHE", "trdCodRubrica3") Then
            sTitulo = "Alterando TERMO_RESC_DETALHE"
            lsSql = "ALTER TABLE TERMO_RESC_DETALHE" & sInc & sAP
            lsSql = lsSql & "trdCodRubrica3 " & fTpDado(3, 0, False, 3)
            lsSql = lsSql & "trdReferencia3 " & fTpDado(7, 0, False, 3)
            lsSql = lsSql & "trdValor3 " & fTpDado(7, 0, False, 3)
            lsSql = lsSql & "trdDenRubrica1 " & fTpDado(10, 70, False, 3)
            lsSql = lsSql & "trdDenRubrica2 " & fTpDado(10, 70, False, 3)
            lsSql = lsSql & "trdDenRubrica3 " & fTpDado(10, 70, False, 4)
            lsSql = lsSql & sFP
            lPilhaRetorno.Push(5)
            GoTo Atualiza
        End If
AtualReg5:

        If Not fSeJaExisteTabela("LANCAMENTO_CONTABIL_COMPL") Then
            sTitulo = "Criando LANCAMENTO_CONTABIL_COMPL"
            lsSql = "CREATE " + mTableComplemento + " TABLE LANCAMENTO_CONTABIL_COMPL ("
            lsSql = lsSql & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSql = lsSql & "lctDataCompet " & fTpDado(4, 0, True, 0)
            lsSql = lsSql & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
            lsSql = lsSql & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
            lsSql = lsSql & "lctCodigoArea " & fTpDado(10, 17, False, 0)
            lsSql = lsSql & "lctDenominacaoArea " & fTpDado(10, 70, False, 0)
            lsSql = lsSql & "Constraint PK_LCTOCTBLCOPL "
            ' The seven key columns are the seven columns declared with True, so lctCodigoArea and
            ' lctDenominacaoArea stay outside the key.
            lsSql = lsSql & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito)"
            If mClasseBD = 1 Then
                lsSql = lsSql & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
            Else
                lsSql += ")"
            End If
            lPilhaRetorno.Push(6)
            GoTo Atualiza
        End If
AtualReg6:

        ' Two columns added together, tested only by pffSiglaPessoa.
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pffSiglaPessoa") Then
            sTitulo = "Alterando PESSOA_FUNC"
            lsSql = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            lsSql = lsSql & "pffSiglaPessoa " & fTpDado(10, 10, False, 3)
            lsSql = lsSql & "pffIdTimeSheet " & fTpDado(4, 0, False, 4)
            lsSql = lsSql & sFP
            lPilhaRetorno.Push(7)
            GoTo Atualiza
        End If
AtualReg7:

        If Not fSeJaExisteColuna("RGL_GRUPO_HORARIO", "CHTimeSheet") Then
            sTitulo = "Alterando RGL_GRUPO_HORARIO"
            lsSql = "ALTER TABLE RGL_GRUPO_HORARIO" & sInc & sAP
            lsSql = lsSql & "CHTimeSheet " & fTpDado(7, 0, False, 4)
            lsSql = lsSql & sFP
            lPilhaRetorno.Push(8)
            GoTo Atualiza
        End If
' Every path ends here, whether the eight steps ran or were skipped, before the final 100 and the
' empty result.
AtualReg8:
        oProg.CR_SetProgresso("Setando Versão", 100)
        'O comando abaixo retorna um valor
        fSvcPack516 = ""
Proximo:
        oProg.CR_Termina()
        Exit Function

Erro_Default:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                                               "Processo: " & sTitulo & vbCrLf &
                                                lsSql

        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next

        'Return string with error name
        fSvcPack516 = sMsg
        Resume Proximo
Atualiza:

        AtualizaPostgres(lsSql)
        mHdlADO.Execute(lsSql)

        If mClasseBD = 0 Then
            ' Both CREATE steps here, codes 4 and 6, match this search. For TPCTTRCT the cut-out
            ' name is "TPCTTRCT", which goes to sSetPermiteStrNula when mClasseBD = 0.
            lPosA = InStr(lsSql, "CREATE " + mTableComplemento + " TABLE")
            If lPosA Then
                lPosB = InStr(lsSql, "(")
                sNomeTabela = Trim(Mid$(lsSql, lPosA + Len("CREATE " + mTableComplemento + " TABLE"), lPosB - lPosA - Len("CREATE " + mTableComplemento + " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lPosA = oProg.CR_SetProgresso(sTitulo, lContador * lProgresso)
        VB6Methods.DoEvents6()

        If lPilhaRetorno.Count = 0 Then Err.Raise(3)

        ' Codes 1 to 8 each map to the label right after the step that pushed them. A value
        ' outside that range would leave the Select Case and end the function with no result
        ' assigned.
        Select Case lPilhaRetorno.Pop()
            Case 1 : GoTo AtualReg1
            Case 2 : GoTo AtualReg2
            Case 3 : GoTo AtualReg3
            Case 4 : GoTo AtualReg4
            Case 5 : GoTo AtualReg5
            Case 6 : GoTo AtualReg6
            Case 7 : GoTo AtualReg7
            Case 8 : GoTo AtualReg8
        End Select

    End Function


End Module
