' Creates or upgrades database tables and columns in three update steps, each returning an empty
' string on success or a message text on cancel or failure. Each function checks whether a table
' or column exists, builds one SQL statement, records a step number on a stack and jumps to a
' shared execution block. That block runs the statement, advances the progress window and pops the
' step number to decide which check comes next. On Oracle each function first needs both
' tablespace names, which every CREATE in this module embeds. fSvcPack777 first runs fSvcPack775
' and fSvcPack774, and it continues only when both return an empty string.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRCommon.ModuleConstantes
Imports CRDAO.ModuleConstantes
Imports CRLib80.CRExec
Imports CRLib80.CRStrings
Imports CRRegistry.ModuleConstantes
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' Database class: guards the tablespace prompt and clauses, so it is Oracle (1).
    Private Const cBaseOracle As Short = 1
    ' fTpDado type codes.
    Private Const cTpTexto As Short = 10
    ''' <summary>
    ''' cTpCodigo, cTpData and cTpDecimal are always passed a size of 0 or no size, while cTpTexto
    ''' always carries an explicit length such as 1, 3, 17 or 100.
    ''' </summary>
    Private Const cTpCodigo As Short = 4
    Private Const cTpData As Short = 8
    Private Const cTpDecimal As Short = 7
    ' fTpDado pNotNULL.
    Private Const fNuloPerm As Boolean = False
    ''' <summary>
    ''' Every primary-key column built in this module passes True for this argument, either as a
    ''' literal or through this constant, and optional columns pass fNuloPerm.
    ''' </summary>
    Private Const fNuloNPerm As Boolean = True

    ''' <summary>
    ''' Runs at most seven statements, one per pass through ExecutaComando, and resumes after each
    ''' one at the label chosen by the popped step number. Because every block is skipped when its
    ''' table already exists, a rerun after a partial failure creates only what is still missing.
    ''' </summary>
    Function fSvcPack776() As String
        Dim lsSQL As String
        Dim lPosFim As Short
        Dim lPosIni As Short
        Dim lsErro As String
        Dim lsProcesso As String
        ' Holds at most one entry at a time, because each block pushes exactly one step number and
        ' ExecutaComando pops it right away. The entry serves as the return point for the shared
        ' execution block.
        Dim Tabelas As New Stack(Of Integer)

        On Error GoTo verifica_Erro

        lsSQL = ""

        Dim lsTable As String : Dim lsInc As String : Dim lsFP As String : Dim lsAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 776"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 100 / 7 ≈ 14.29 is one step's share. The longest path has seven statements: four lookup
        ' tables, the drop, the recreate and RATEIO_CONTRATO. After the third statement, CShort(3
        ' * 14.29) = CShort(42.86) = 43.
        Dim mPercent As Double = 100 / 7
        Dim mCont As Short = 0

        ' Shows one step's share before any check has run, and the first executed statement sets
        ' the same value again.
        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()

        ' The Oracle SQL below puts both tablespace names into every CREATE, so both must be
        ' known before any table is built. If the user does not supply them, the function returns
        ' before running any statement.
        If mClasseBD = cBaseOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack776 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        '------------------------------------------------------------------------------------------
        InicializaVariaveis(lsTable, lsInc, lsAP, lsFP)

        If Not fSeJaExisteTabela("RATEIO_CAD_CLIENTE") Then

            lsProcesso = "Criando RATEIO_CAD_CLIENTE"

            ' mTableComplemento sits between CREATE and TABLE, and the table-name extraction in
            ' ExecutaComando searches for this exact text. The spacing here must therefore match
            ' that search string.
            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_CAD_CLIENTE "
            lsSQL = lsSQL & "("

            'Empresa
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(cTpTexto, 3, True)

            'Código do Cliente
            lsSQL = lsSQL & "CodCliente " & fTpDado(cTpTexto, 17, True)

            'Denominação
            lsSQL = lsSQL & "DenomCliente " & fTpDado(cTpTexto, 100)

            'Habilitado
            lsSQL = lsSQL & "Habilitado " & fTpDado(3)

            lsSQL = lsSQL & "CONSTRAINT PK_CAD_CLIENTE "  'Chave primária
            lsSQL = lsSQL & "PRIMARY KEY (CodEmpresa, CodCliente) "
            ' On Oracle the closing parenthesis comes after the USING INDEX clause, so the key's
            ' index goes to gsTSINDEX and the table to gsTSDADOS. The statement ends like "PRIMARY
            ' KEY (CodEmpresa, CodCliente)  USING INDEX TABLESPACE <index>) TABLESPACE <data>".
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Step 1 makes ExecutaComando resume at the RATEIO_CAD_CONTRATO check.
            Tabelas.Push(1)

            GoTo ExecutaComando

        End If
' Reached in one of two ways: by falling through when RATEIO_CAD_CLIENTE already existed, or
' through popped step 1.
fSvcPack776_CAD_CONTRATO:
        '------------------------------------------------------------------------------------------

        If Not fSeJaExisteTabela("RATEIO_CAD_CONTRATO") Then

            lsProcesso = "Criando RATEIO_CAD_CONTRATO"

            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_CAD_CONTRATO "
            lsSQL = lsSQL & "("

            'Empresa
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(cTpTexto, 3, True)

            'Código do Contrato
            lsSQL = lsSQL & "CodContrato " & fTpDado(cTpTexto, 17, True)

            'Denominação
            lsSQL = lsSQL & "DenomContrato " & fTpDado(cTpTexto, 100)

            'Habilitado
            lsSQL = lsSQL & "Habilitado " & fTpDado(3)

            lsSQL = lsSQL & "CONSTRAINT PK_CAD_CONTRATO "  'Chave primária
            lsSQL = lsSQL & "PRIMARY KEY (CodEmpresa, CodContrato) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Steps 2, 3 and 4 chain the lookup tables in the fixed order CONTRATO, PROJETO,
            ' ATIVIDADE, then HIST_COLAB.
            Tabelas.Push(2)

            GoTo ExecutaComando

        End If
fSvcPack776_CAD_PROJETO:
        '------------------------------------------------------------------------------------------

        If Not fSeJaExisteTabela("RATEIO_CAD_PROJETO") Then

            lsProcesso = "Criando RATEIO_CAD_PROJETO"

            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_CAD_PROJETO "
            lsSQL = lsSQL & "("

            'Empresa
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(cTpTexto, 3, True)

            'Código do Projeto
            lsSQL = lsSQL & "CodProjeto " & fTpDado(cTpTexto, 17, True)

            'Denominação
            lsSQL = lsSQL & "DenomProjeto " & fTpDado(cTpTexto, 100)

            'Habilitado
            lsSQL = lsSQL & "Habilitado " & fTpDado(3)

            lsSQL = lsSQL & "CONSTRAINT PK_CAD_PROJETO "  'Chave primária
            lsSQL = lsSQL & "PRIMARY KEY (CodEmpresa, CodProjeto) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            Tabelas.Push(3)

            GoTo ExecutaComando

        End If
fSvcPack776_CAD_ATIVIDADE:
        '------------------------------------------------------------------------------------------

        If Not fSeJaExisteTabela("RATEIO_CAD_ATIVIDADE") Then

            lsProcesso = "Criando RATEIO_CAD_ATIVIDADE"

            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_CAD_ATIVIDADE "
            lsSQL = lsSQL & "("

            'Empresa
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(cTpTexto, 3, True)

            'Código da Atividade
            lsSQL = lsSQL & "CodAtividade " & fTpDado(cTpTexto, 17, True)

            'Denominação
            lsSQL = lsSQL & "DenomAtividade " & fTpDado(cTpTexto, 100)

            'Habilitado
            lsSQL = lsSQL & "Habilitado " & fTpDado(3)

            lsSQL = lsSQL & "CONSTRAINT PK_CAD_ATIVIDADE "  'Chave primária
            lsSQL = lsSQL & "PRIMARY KEY (CodEmpresa, CodAtividade) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            Tabelas.Push(4)

            GoTo ExecutaComando

        End If
' There are three outcomes. A missing table is created. An existing table that still has the Horas
' column is dropped and rebuilt. Any other existing table is left alone and control moves on to
' RATEIO_CONTRATO.
fSvcPack776_HIST_COLAB:
        '------------------------------------------------------------------------------------------

        If Not fSeJaExisteTabela("RATEIO_HIST_COLAB") Then

            lsProcesso = "Criando RATEIO_HIST_COLAB"

            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_HIST_COLAB "
            lsSQL = lsSQL & "("

            'Pessoa
            lsSQL = lsSQL & "CodPessoa " & fTpDado(cTpCodigo, 0, True)

            'Competencia
            lsSQL = lsSQL & "Competencia " & fTpDado(cTpCodigo, 0, True)

            'Codigo do Cliente
            lsSQL = lsSQL & "CodCliente " & fTpDado(cTpTexto, 17, True)

            'Codigo do Contrato
            lsSQL = lsSQL & "CodContrato " & fTpDado(cTpTexto, 17, True)

            'Codigo do Atividade
            lsSQL = lsSQL & "CodAtividade " & fTpDado(cTpTexto, 17, True)

            'Codigo do Projeto
            lsSQL = lsSQL & "CodProjeto " & fTpDado(cTpTexto, 17, True)

            'Data da Ocorrência
            lsSQL = lsSQL & "Dia " & fTpDado(cTpCodigo, 0, fNuloPerm)

            'Total de Dias
            lsSQL = lsSQL & "TotDias " & fTpDado(cTpCodigo, 0, fNuloPerm)

            'Total de Horas
            lsSQL = lsSQL & "TotHoras " & fTpDado(cTpDecimal, 0, fNuloPerm)

            lsSQL = lsSQL & "CONSTRAINT PK_HIST_COLAB "  'Chave primária
            ' Every column in this six-part key was declared with True as the third argument of
            ' fTpDado.
            lsSQL = lsSQL & "PRIMARY KEY (CodPessoa, Competencia, CodCliente, CodContrato, CodAtividade, CodProjeto) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            Tabelas.Push(5)

            GoTo ExecutaComando

        ElseIf fSeJaExisteColuna("RATEIO_HIST_COLAB", "Horas") Then

            'Apaga e recria porque a PK é en NULL
            lsSQL = "DROP TABLE RATEIO_HIST_COLAB"

            ' Step 6 sends control to ApagaRATEIO_HIST_COLAB, so a successful drop is followed by
            ' the recreate in the same run. Rows present before the drop are not copied anywhere.
            Tabelas.Push(6)

            GoTo ExecutaComando

' Reached only through popped step 6, after the DROP has run.
ApagaRATEIO_HIST_COLAB:

            lsProcesso = "Atualizando RATEIO_HIST_COLAB"

            ' The column list and key repeat the creation block above, so a change to one
            ' definition must be made to both.
            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_HIST_COLAB "
            lsSQL = lsSQL & "("

            'Pessoa
            lsSQL = lsSQL & "CodPessoa " & fTpDado(cTpCodigo, 0, True)

            'Competencia
            lsSQL = lsSQL & "Competencia " & fTpDado(cTpCodigo, 0, True)

            'Codigo do Cliente
            lsSQL = lsSQL & "CodCliente " & fTpDado(cTpTexto, 17, True)

            'Codigo do Contrato
            lsSQL = lsSQL & "CodContrato " & fTpDado(cTpTexto, 17, True)

            'Codigo do Atividade
            lsSQL = lsSQL & "CodAtividade " & fTpDado(cTpTexto, 17, True)

            'Codigo do Projeto
            lsSQL = lsSQL & "CodProjeto " & fTpDado(cTpTexto, 17, True)

            'Data da Ocorrência
            lsSQL = lsSQL & "Dia " & fTpDado(cTpCodigo, 0, fNuloPerm)

            'Total de Dias
            lsSQL = lsSQL & "TotDias " & fTpDado(cTpCodigo, 0, fNuloPerm)

            'Total de Horas
            lsSQL = lsSQL & "TotHoras " & fTpDado(cTpDecimal, 0, fNuloPerm)

            lsSQL = lsSQL & "CONSTRAINT PK_HIST_COLAB "  'Chave primária
            lsSQL = lsSQL & "PRIMARY KEY (CodPessoa, Competencia, CodCliente, CodContrato, CodAtividade, CodProjeto) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Step 7, like step 5, continues at the RATEIO_CONTRATO check.
            Tabelas.Push(7)

            GoTo ExecutaComando

        End If
fSvcPack776_RATEIO_CONT:
        '------------------------------------------------------------------------------------------

        If Not fSeJaExisteTabela("RATEIO_CONTRATO") Then

            lsProcesso = "Criando RATEIO_CONTRATO"

            lsSQL = "CREATE " & mTableComplemento & " TABLE RATEIO_CONTRATO "
            lsSQL = lsSQL & "("

            'Empresa
            lsSQL = lsSQL & "rtlCodEmpresa " & fTpDado(cTpTexto, 3, True)

            'Filial
            lsSQL = lsSQL & "rtlNroFilial " & fTpDado(cTpCodigo, 0, True)

            'Lotação
            lsSQL = lsSQL & "rtlCodLotacao " & fTpDado(cTpTexto, 17, True)

            'Pessoa
            lsSQL = lsSQL & "rtlCodPessoa " & fTpDado(cTpCodigo, 0, True)

            'Código do Cliente
            lsSQL = lsSQL & "rtlCodCliente " & fTpDado(cTpTexto, 17, fNuloPerm)

            'Código do Contrato
            lsSQL = lsSQL & "rtlCodContrato " & fTpDado(cTpTexto, 17, fNuloPerm)

            'Código da Atividade
            lsSQL = lsSQL & "rtlCodAtividade " & fTpDado(cTpTexto, 17, fNuloPerm)

            'Código do Projeto
            lsSQL = lsSQL & "rtlCodProjeto " & fTpDado(cTpTexto, 17, fNuloPerm)

            'Chave Concatenada
            lsSQL = lsSQL & "rtlChaveConcat " & fTpDado(cTpTexto, 100, fNuloNPerm)

            'Tipo da Folha
            lsSQL = lsSQL & "rtlTipoFolha " & fTpDado(cTpTexto, 4, fNuloPerm)

            'Tipo da Folha Secundária
            lsSQL = lsSQL & "rtlTipoFolhaSecund " & fTpDado(cTpTexto, 4, fNuloNPerm)

            'Data de Competência
            lsSQL = lsSQL & "rtlDataCompet " & fTpDado(cTpCodigo, 0, fNuloNPerm)

            'Data de Início da Vigência
            lsSQL = lsSQL & "rtlDtInicVigencia " & fTpDado(cTpData, 0, fNuloNPerm)

            'Data de Fim da Vigência
            lsSQL = lsSQL & "rtlDtFimVigencia " & fTpDado(cTpData, 0, fNuloPerm)

            'Caracteristica da folha
            lsSQL = lsSQL & "rtlCaracFolha " & fTpDado(cTpCodigo, 0, fNuloNPerm)

            'Código da Rubrica
            lsSQL = lsSQL & "rtlCodigoRubrica " & fTpDado(cTpCodigo, 0, fNuloNPerm)

            'Valor por Unidade de Referência da Rubrica
            lsSQL = lsSQL & "rtlValorReferencia " & fTpDado(cTpDecimal, 0, fNuloPerm)

            'Valor Monetário da Rubrica
            lsSQL = lsSQL & "rtlValorMonetario " & fTpDado(cTpDecimal, 0, fNuloPerm)

            'Data do Pagamento
            lsSQL = lsSQL & "rtlDataPagto " & fTpDado(cTpData, 0, fNuloPerm)

            'Tipo de Pessoa
            lsSQL = lsSQL & "rtlTipoPessoa " & fTpDado(cTpTexto, 2, fNuloPerm)

            'Tipo de Salário
            lsSQL = lsSQL & "rtlTipoSalario " & fTpDado(cTpTexto, 1, fNuloPerm)

            'Tipo de Recebimento
            lsSQL = lsSQL & "rtlCodRecebimento " & fTpDado(cTpTexto, 1, fNuloPerm)

            'Tipo de Mão de Obra
            lsSQL = lsSQL & "rtlCodMaoObra " & fTpDado(cTpTexto, 2, fNuloPerm)

            'Cód.Time
            lsSQL = lsSQL & "rtlCodTime " & fTpDado(cTpTexto, 17, fNuloPerm)

            lsSQL = lsSQL & "CONSTRAINT PK_RATEIO_CONT "  'Chave primária
            ' This key has ten columns, and rtlChaveConcat through rtlCodigoRubrica use fNuloNPerm
            ' so that all of them are declared with True.
            lsSQL = lsSQL & "PRIMARY KEY (rtlCodEmpresa, rtlNroFilial, rtlCodLotacao, rtlCodPessoa, rtlChaveConcat, "
            lsSQL = lsSQL & "rtlTipoFolhaSecund, rtlDataCompet, rtlDtInicVigencia, rtlCaracFolha, rtlCodigoRubrica) "
            If mClasseBD = cBaseOracle Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If

            ' Step 8 ends the run through Concluido. No GoTo is needed because ExecutaComando
            ' follows directly.
            Tabelas.Push(8)

        Else
            ' Any earlier step has already executed and popped its step number before reaching
            ' this check, so jumping straight to Concluido here skips nothing still pending.
            GoTo Concluido
        End If
        '------------------------------------------------------------------------------------------

ExecutaComando:

        ' AtualizaPostgres receives each statement before it is executed on mHdlADO.
        AtualizaPostgres(lsSQL)

        ' If this fails and the user answers Yes in verifica_Erro, execution resumes on the next
        ' line. The step is still counted and its number popped, so the run moves on as if the
        ' statement had succeeded.
        mHdlADO.Execute(lsSQL)

        ' Acts only on CREATE statements when mClasseBD is 0. For "CREATE <compl> TABLE
        ' RATEIO_CAD_CLIENTE (", the text between the prefix and the first "(" is trimmed to
        ' RATEIO_CAD_CLIENTE and passed to sSetPermiteStrNula. DROP statements give an InStr
        ' result of 0 and are skipped.
        If mClasseBD = 0 Then
            lPosIni = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosIni Then
                lPosFim = InStr(lsSQL, "(")
                lsTable = Trim$(Mid$(lsSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsTable)
            End If
        End If

        'Incremento do progresso
        mCont = mCont + 1
        ' Each executed statement adds mPercent (100 / 7) to the value sent, so the value stays
        ' within 100.
        lPosIni = oProg.CR_SetProgresso(lsProcesso, CShort(mCont * mPercent))

        DoEvents6()

        ' An empty stack means control arrived here without a pending step. Raising an error sends
        ' it to verifica_Erro instead of letting Pop throw.
        If Tabelas.Count = 0 Then
            Err.Raise(3)
        End If

        ' The popped number picks where the checks resume. Steps 5 and 7 share a destination
        ' because both the create path and the rebuild path of RATEIO_HIST_COLAB lead to
        ' RATEIO_CONTRATO.
        Select Case Tabelas.Pop()
            Case 1
                GoTo fSvcPack776_CAD_CONTRATO
            Case 2
                GoTo fSvcPack776_CAD_PROJETO
            Case 3
                GoTo fSvcPack776_CAD_ATIVIDADE
            Case 4
                GoTo fSvcPack776_HIST_COLAB
            Case 5
                GoTo fSvcPack776_RATEIO_CONT
            Case 6
                GoTo ApagaRATEIO_HIST_COLAB
            Case 7
                GoTo fSvcPack776_RATEIO_CONT
            Case 8
                GoTo Concluido
        End Select

        Exit Function

' Marks success with an empty string, then falls into fim so the progress window is closed as
' well.
Concluido:
        fSvcPack776 = ""
fim:
        ' Runs both on success and after the user declines to continue, so the progress window is
        ' closed on either path.
        oProg.CR_Termina()

        Exit Function

verifica_Erro:
        ' The text joins the error number and description, the current step name and the failing
        ' SQL. "!Continua atualização?" is appended right after the SQL.
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSQL
        If MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Continues with the statement after the one that failed, which for a failed Execute
            ' is the progress update that follows it.
            Resume Next
        Else
            fSvcPack776 = lsErro
            ' Returns the error text as the function result and closes the progress window through
            ' fim.
            Resume fim
        End If

    End Function

    ''' <summary>
    ''' Adds columns to RAIS and GRATIF_PESSOA after running the two earlier update functions. It
    ''' uses the same stack-driven execution block and returns an empty string on success or a
    ''' message text otherwise.
    ''' </summary>
    Function fSvcPack777() As String
        Dim lsSQL As String
        Dim lPosFim As Short
        Dim lPosIni As Short
        Dim lsErro As String
        Dim lsProcesso As String
        Dim Tabelas As New Stack(Of Integer)

        On Error GoTo verifica_Erro

        lsSQL = ""

        Dim lsTable As String : Dim lsInc As String : Dim lsFP As String : Dim lsAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 777"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' At most two statements run here, so the progress goes 50 at verification, 50 after the
        ' first statement and 100 after the second.
        Dim mPercent As Double = 100 / 2
        Dim mCont As Short = 0

        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()

        If mClasseBD = cBaseOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack777 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsTable, lsInc, lsAP, lsFP)

        ' These run before this pack's own steps. A message one of them returns ends this pack.
        fSvcPack777 = fSvcPack775()
        ' fSvcPack774 runs only after fSvcPack775 has returned an empty string.
        If fSvcPack777 = "" Then fSvcPack777 = fSvcPack774()
        ' Jumping to fim skips Concluido, so the earlier function's message stays as this
        ' function's result while the progress window is still closed.
        If fSvcPack777 <> "" Then GoTo fim
        '-----------------------------------------------------------------------------------------
        If fSeJaExisteTabela("RAIS") Then
            ' Only raiVincAprGrav is checked, so its presence is taken to mean that all four RAIS
            ' columns already exist. A missing RAIS table skips this block entirely.
            If Not fSeJaExisteColuna("RAIS", "raiVincAprGrav") Then
                lsProcesso = "Alterando RAIS"
                ' The column list is wrapped by lsInc, lsAP and lsFP as set by
                ' InicializaVariaveis, and this pattern is shared by every ALTER in this module.
                lsSQL = "ALTER TABLE RAIS" & lsInc & lsAP

                'Vinculo de Aprendizagem Patrocínio Grave e Gratuito
                lsSQL = lsSQL & "raiVincAprGrav " & fTpDado(cTpTexto, 1, fNuloPerm, 3)
                'Trabalho Parcial
                lsSQL = lsSQL & "raiIdTrabParcial " & fTpDado(cTpTexto, 1, fNuloPerm, 3)
                'Teletrabalho
                lsSQL = lsSQL & "raiIdTeletrabalho " & fTpDado(cTpTexto, 1, fNuloPerm, 3)
                'Trabalho intermitente
                lsSQL = lsSQL & "raiIdTrabInterm " & fTpDado(cTpTexto, 1, fNuloPerm, 4)

                lsSQL = lsSQL & lsFP

                ' Step 1 makes the execution block resume at the GRATIF_PESSOA check.
                Tabelas.Push(1)

                GoTo fSvcPack777F
            End If
        End If
fSvcPack777C:
        '-----------------------------------------------------------------------------------------
        If Not fSeJaExisteColuna("GRATIF_PESSOA", "gpsDtFimVigencia") Then
            lsProcesso = "Alterando GRATIF_PESSOA"
            lsSQL = "ALTER TABLE GRATIF_PESSOA" & lsInc & lsAP
            'Final da Vigência
            lsSQL = lsSQL & "gpsDtFimVigencia " & fTpDado(cTpData, , fNuloPerm, 2)
            lsSQL = lsSQL & lsFP
            ' No GoTo is needed because fSvcPack777F follows directly, and popping step 2 leads to
            ' Concluido.
            Tabelas.Push(2)
        Else
            ' When the column already exists the function finishes, whether or not the RAIS
            ' statement ran.
            GoTo Concluido
        End If
        '-----------------------------------------------------------------------------------------
fSvcPack777F:

        AtualizaPostgres(lsSQL)

        mHdlADO.Execute(lsSQL)

        ' Only statements that start a CREATE TABLE are matched here. For an ALTER statement InStr
        ' returns 0 and sSetPermiteStrNula is not called.
        If mClasseBD = 0 Then
            lPosIni = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosIni Then
                lPosFim = InStr(lsSQL, "(")
                lsTable = Trim$(Mid$(lsSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsTable)
            End If
        End If

        'Incremento do progresso
        mCont = mCont + 1
        lPosIni = oProg.CR_SetProgresso(lsProcesso, CShort(mCont * mPercent))

        DoEvents6()

        ' Reached with an empty stack only if no step was pushed, and the raised error goes to
        ' verifica_Erro.
        If Tabelas.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case Tabelas.Pop()
            Case 1
                GoTo fSvcPack777C
            Case 2
                GoTo Concluido
        End Select

        Exit Function

Concluido:
        fSvcPack777 = ""
fim:
        oProg.CR_Termina()

        Exit Function

verifica_Erro:
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSQL
        ' Answering Yes resumes after the failing line, so the pending step is still popped and
        ' the next check runs.
        If MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack777 = lsErro
            Resume fim
        End If

    End Function

    ''' <summary>
    ''' Adds three server columns to SIS_CONFIG_B1 and then fills them in every row. The ALTER and
    ''' the UPDATE run as two consecutive steps of the shared execution block.
    ''' </summary>
    Function fSvcPack778() As String
        Dim lsSQL As String
        Dim lPosFim As Short
        Dim lPosIni As Short
        Dim lsErro As String
        Dim lsProcesso As String
        Dim Tabelas As New Stack(Of Integer)

        On Error GoTo verifica_Erro

        lsSQL = ""

        Dim lsTable As String : Dim lsInc As String : Dim lsFP As String : Dim lsAP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 778"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim mPercent As Double = 100 / 2
        Dim mCont As Short = 0

        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()

        If mClasseBD = cBaseOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack778 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsTable, lsInc, lsAP, lsFP)

        '-----------------------------------------------------------------------------------------
        If Not fSeJaExisteColuna("SIS_CONFIG_B1", "SLDServer") Then

            lsProcesso = "Alterando SIS_CONFIG_B1"
            lsSQL = "ALTER TABLE SIS_CONFIG_B1" & lsInc & lsAP

            'Servidor de licenças, porta
            lsSQL = lsSQL & "LicenseServerPort " & fTpDado(cTpTexto, 30, fNuloPerm, 3)

            'Servidor do SLD
            lsSQL = lsSQL & "SLDServer " & fTpDado(cTpTexto, 30, fNuloPerm, 3)

            'Servidor do SLD, porta
            lsSQL = lsSQL & "SLDServerPort " & fTpDado(cTpTexto, 30, fNuloPerm, 4)

            lsSQL = lsSQL & lsFP

            ' Step 1 makes the UPDATE run right after the ALTER, since it writes to the newly
            ' added columns.
            Tabelas.Push(1)

            GoTo fSvcPack778F

        Else
            GoTo Concluido
        End If

fSvcPack778LDSFG:
        ' The UPDATE has no WHERE clause, so every row copies Port into LicenseServerPort and gets
        ' empty SLD fields. lsProcesso is not changed, so progress and error messages still show
        ' "Alterando SIS_CONFIG_B1".
        lsSQL = "UPDATE SIS_CONFIG_B1 SET LicenseServerPort = Port, SLDServer = '', SLDServerPort = ''"

        ' Falls straight into fSvcPack778F, and popping step 2 then leads to Concluido.
        Tabelas.Push(2)

        '-----------------------------------------------------------------------------------------
fSvcPack778F:

        AtualizaPostgres(lsSQL)

        mHdlADO.Execute(lsSQL)

        If mClasseBD = 0 Then
            lPosIni = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPosIni Then
                lPosFim = InStr(lsSQL, "(")
                lsTable = Trim$(Mid$(lsSQL, lPosIni + Len("CREATE " & mTableComplemento & " TABLE"), lPosFim - lPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsTable)
            End If
        End If

        'Incremento do progresso
        mCont = mCont + 1
        ' The first statement, the ALTER, sets 50, and the UPDATE sets 100.
        lPosIni = oProg.CR_SetProgresso(lsProcesso, CShort(mCont * mPercent))

        DoEvents6()

        If Tabelas.Count = 0 Then
            Err.Raise(3)
        End If

        ' Step 1 leads to the UPDATE and step 2 ends the run, so the two statements always run in
        ' that order.
        Select Case Tabelas.Pop()
            Case 1
                GoTo fSvcPack778LDSFG
            Case 2
                GoTo Concluido
        End Select

        Exit Function

Concluido:
        fSvcPack778 = ""
fim:
        oProg.CR_Termina()

        Exit Function

verifica_Erro:
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lsProcesso & vbNewLine & lsSQL
        ' Answering Yes after a failed ALTER still moves on to the UPDATE, because the step number
        ' is popped on the resumed path.
        If MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack778 = lsErro
            Resume fim
        End If

    End Function
End Module
