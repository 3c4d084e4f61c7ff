' Upgrades the database for service pack 821 in one long function that runs schema and data steps
' in a fixed order and reports progress on the shared oProg dialog. It first runs packs 743 and
' 781, then creates any of six ADC_RESUMO_* tables that are missing. Only when
' SIS_CONTROLE_SERVICO has no row for version '7770' and service 821, it rekeys type-2
' ADC_FICHA_TAB and ADC_PARAM_DET rows by dropping one '0' from ChvIdentificacao, and then purges
' rows whose competence item no longer exists. It then rebuilds WEB_AVALDESEMP_PARAMETRO when
' needed, runs packs 867 and 873, and rewrites the marker row. Each DDL and marker statement runs
' through the Vai block, which returns to the caller by popping a step number; an empty result
' means success and any other text is an error message.
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports ADODB
Imports Microsoft.Win32
Imports VBLibrary.VB6Methods

Partial Module Pack2

    ''' <summary>
    ''' Returns "" when every step finished, or the first non-empty message from a called pack, the
    ''' tablespace prompt or the error handler. The value is set by assigning to the function name,
    ''' so a message from a sub-pack stays the result when the code jumps straight to
    ''' EndFunctionFim.
    ''' </summary>
    Function fSvcPack821() As String
        ' Serves as the return address for the shared Vai block. In the normal path each Push is
        ' followed at once by GoTo Vai, whose Pop takes the number back off, so the stack holds at
        ' most one value and the number alone picks the label to resume at.
        Dim oStack As New Generic.Stack(Of Integer)

        ' Every runtime error in the function, including those in the data loops and in Vai, lands
        ' in Erro_Framework, where the user chooses to continue or stop.
        On Error GoTo Erro_Framework

        Dim sSQL As String = ""
        Dim nPosic As Short
        Dim nPosicFim As Short
        Dim sNomeTable As String = ""
        Dim sProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim nCtdLoopQueue As Integer
        Dim nPercent As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim xRsBd As ADODB.Recordset
        Dim sChvID As String
        Dim xRsBd2 As ADODB.Recordset
        Dim nLenEdic As Short
        Dim sSQLComp As String

        ' variaveis padrao
        Dim nTotReg As Integer

        ' Global activation and interruption are both turned off, so the dialog only shows titles
        ' and a percentage until CR_Termina closes it.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 821"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Vai reports nCtdLoopQueue * nPercent. Before the migration nPercent is 100 / 10, one
        ' share for each of the ten statements Vai can run. After the loops, both variables keep
        ' the values the last loop left.
        nPercent = 100 / 10
        nCtdLoopQueue = 0
        ' Shows the first tenth of the bar before any work starts, since nPercent * 1 is 10.
        oProg.CR_SetProgresso("Verificação", nPercent * 1)
        DoEvents6()

        ' When mClasseBD is 1 every CREATE below appends tablespace clauses, so both tablespace
        ' names must be known first; the modal form is expected to fill them and set gfTSStatus,
        ' and a false status ends the run before any change is made.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '============================================================================
        ' Correção pacotes anteriores
        '============================================================================
        fSvcPack821 = fSvcPack743()
        ' A non-empty message from the earlier pack skips everything else; EndFunctionFim still
        ' closes the dialog and the message becomes this function's result.
        If fSvcPack821 <> "" Then GoTo EndFunctionFim
        ' The earlier packs run first; a message one of them returns ends this step.
        fSvcPack821 = fSvcPack781()
        If fSvcPack821 <> "" Then GoTo EndFunctionFim

        ' Garantir as propriedades 
        oProg.CR_iTituloJanela = "Atualização 821"

        ' Each creation step follows the same pattern: skip when the table exists, otherwise build
        ' the CREATE text, push this step's number and jump to Vai, which comes back to the next
        ' Etapa label. A run on a partly upgraded database therefore creates only the missing
        ' tables.
        If Not fSeJaExisteTabela("ADC_RESUMO_HEADER") Then

            sProcesso = "Criando ADC_RESUMO_HEADER"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_HEADER ("
            ' The column texts are joined with no commas of their own, so each fTpDado result must
            ' carry its separator, including the one before CONSTRAINT. In every table here the
            ' columns passed True as third argument are exactly the columns of the primary key.
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Abrangencia " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "QtdTipoFichas " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "NomeEdicao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "PesoEdicao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "TendenciaFinal " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "StatusAvaliacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Finalizada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_ADC_RESUMO_HEADER"
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa)"
            ' Only when mClasseBD is 1 are the primary key index and the table placed in the
            ' tablespaces from gsTSINDEX and gsTSDADOS; any other class gets a plain closing
            ' parenthesis.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Step 1 done; Vai pops 1 and resumes at Etapa2.
            oStack.Push(1)
            GoTo Vai
        End If

Etapa2:
        ' Same key as ADC_RESUMO_HEADER plus TipoFicha, one row per sheet type under a header row.
        If Not fSeJaExisteTabela("ADC_RESUMO_SUBHEADER") Then

            sProcesso = "Criando ADC_RESUMO_SUBHEADER"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_SUBHEADER ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NroEixo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PesoFicha " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "NotaFinal " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "TendenciaFinal " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RecomendacaoFinal06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "StatusFicha " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataInicioTabulacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataFimTabulacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_ADC_RESUMO_SUBHEADER"
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            oStack.Push(2)
            GoTo Vai
        End If
Etapa3:

        ' Extends the ADC_RESUMO_SUBHEADER key with TipoComplemento and NroSequencial, so several
        ' numbered complement rows can exist per sheet type.
        If Not fSeJaExisteTabela("ADC_RESUMO_SUBHEADER_COMPLEM") Then

            sProcesso = "Criando ADC_RESUMO_SUBHEADER_COMPLEM"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_SUBHEADER_COMPLEM ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "TipoComplemento " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Conteudo01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Conteudo02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Conteudo03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Conteudo04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "DataInclusao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "PrazoConclusao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataConclusao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & " CONSTRAINT PK_ADC_RESUMO_SUBHEADERC"
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, TipoComplemento, NroSequencial)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            oStack.Push(3)
            GoTo Vai
        End If

Etapa4:
        ' Extends the ADC_RESUMO_SUBHEADER key with CodCompetencia, one row per competence on each
        ' sheet type. The leading spaces before column names only change spacing in the SQL text.
        If Not fSeJaExisteTabela("ADC_RESUMO_DETALHE") Then

            sProcesso = "Criando ADC_RESUMO_DETALHE"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_DETALHE ("
            sSQL = sSQL & " NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & " Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & " ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & " CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & " TipoFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & " CodCompetencia " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & " DenominacaoCompetencia " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & " Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " PesoCompetencia " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & " NotaFinalCompet " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & " NotaPercentFinalCompet " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & " CONSTRAINT PK_ADC_RESUMO_DET"
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            oStack.Push(4)
            GoTo Vai
        End If

Etapa5:
        ' Adds CodItemCompet to the ADC_RESUMO_DETALHE key, giving one row per competence item.
        If Not fSeJaExisteTabela("ADC_RESUMO_DETALHE_ITEM") Then

            sProcesso = "Criando ADC_RESUMO_DETALHE_ITEM"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_DETALHE_ITEM ("
            sSQL = sSQL & " NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & " Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & " ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & " CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & " TipoFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & " CodCompetencia " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & " CodItemCompet " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & " DenominacaoItemCompet " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & " Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & " PesoItem " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & " NotaFinalItem " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & " NotaPercentFinalItem " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & " CONSTRAINT PK_ADC_RES_DET_ITEM "
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia, CodItemCompet)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            oStack.Push(5)
            GoTo Vai
        End If

Etapa6:
        ' Adds CodAvaliador to the ADC_RESUMO_DETALHE_ITEM key, giving one row per evaluator of
        ' each item; TipoAvaliador is stored but is not part of the key.
        If Not fSeJaExisteTabela("ADC_RESUMO_DETALHE_ITEM_AVAL") Then

            sProcesso = "Criando ADC_RESUMO_DETALHE_ITEM_AVAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE ADC_RESUMO_DETALHE_ITEM_AVAL ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "ChvAgrup " & fTpDado(10, 200, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodCompetencia " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodItemCompet " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodAvaliador " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoAvaliador " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Resposta " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "RespostaCons " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "NotaAvaliador " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "NotaAvaliadorCons " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "NotaPercentAvaliador " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "NotaPercentAvaliadorCons " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Evidencia01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Evidencia02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Evidencia03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Evidencia04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Comentario01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Comentario02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Comentario03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Comentario04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "PlanoAcao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "PlanoAcao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "PlanoAcao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "PlanoAcao04 " & fTpDado(10, 250, False, 0)

            sSQL = sSQL & " CONSTRAINT PK_ADC_RES_DET_ITEM_AVAL"
            sSQL = sSQL & " PRIMARY KEY (NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia, CodItemCompet, CodAvaliador)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            oStack.Push(6)
            GoTo Vai
        End If

Etapa7:
        '============================================================================
        'RETIRANDO REGISTROS DA ADC_FICHA_TAB DE ESPELHOS DE AVALIADO EM APR
        '============================================================================
        sChvID = ""
        sSQLComp = ""
        ' The marker row is written at the end of this function by FimPatch and Patch, so its
        ' presence means the data migration below already ran and the whole block is skipped on
        ' later runs.
        sSQL = "SELECT * FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 821"
        xRsBd = mHdlADO.Execute(sSQL, , 0)
        If xRsBd.EOF = True Then

            ' First pass: type-2 ADC_FICHA_TAB rows with no result at all, where concepts and
            ' grades are -1 and both percentages are zero or less.
            sSQLComp = " FROM ADC_FICHA_TAB AFT"
            sSQLComp = sSQLComp & " INNER JOIN ADC_PARAM_DET APD ON ("
            sSQLComp = sSQLComp & " AFT.ChvIdentificacao = APD.ChvIdentificacao "
            sSQLComp = sSQLComp & " AND AFT.CodCompetencia = APD.CodCompetencia "
            sSQLComp = sSQLComp & " AND AFT.CodItemCompet = APD.CodItemCompet "
            sSQLComp = sSQLComp & " AND AFT.CodAvaliado = APD.CodPessoaAvaliado) "
            sSQLComp = sSQLComp & " WHERE "
            sSQLComp = sSQLComp & " AFT.CodConceitoSel = -1 And AFT.CodConceitoSelConsensual = -1"
            sSQLComp = sSQLComp & " and AFT.Nota = -1 and AFT.NotaConsensual = -1"
            sSQLComp = sSQLComp & " and AFT.PercentAting <= 0 and AFT.PercentAtingConsensual <= 0"
            sSQLComp = sSQLComp & " AND APD.TipoAvaliacao = 2 "

            sSQL = "SELECT Count(*) as TotReg "
            sSQL = sSQL & sSQLComp
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            ' The count is read before the row query so each pass can spread the bar over its own
            ' rows. Example: 400 rows give nPercent 0.25, and the bar reaches 100 on the last row.
            nTotReg = xRsBd.Fields("TotReg").Value

            sSQL = "SELECT * "
            sSQL = sSQL & sSQLComp
            sSQL = sSQL & " ORDER BY AFT.ChvIdentificacao ASC"
            xRsBd = mHdlADO.Execute(sSQL, , 0)

            If nTotReg > 0 Then
                nPercent = 100 / nTotReg
                nCtdLoopQueue = 0
            End If

            Do While Not xRsBd.EOF

                ' Only rows whose key has "0" at position Len(Edicao) + 6 are rekeyed. Example:
                ' Edicao "E01" (length 3) and key "E01ABCDE0XYZ" have "0" at position 9, so the
                ' row qualifies; other rows are only counted for progress.
                If Right(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 6), 1) = "0" Then
                    ' The new key keeps characters 1 to Len(Edicao) + 5 and everything from
                    ' Len(Edicao) + 7 onward, dropping the "0". Continuing the example: Left gives
                    ' "E01ABCDE", nLenEdic is 12 - 8 - 1 = 3, Mid starts at 10 and adds "XYZ",
                    ' giving "E01ABCDEXYZ". A key that ends at the "0" gets nLenEdic 0 and keeps
                    ' only the prefix.
                    sChvID = Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 5)
                    nLenEdic = Len6(xRsBd.Fields("ChvIdentificacao").Value) - Len6(sChvID) - 1
                    sChvID = sChvID & Mid(xRsBd.Fields("ChvIdentificacao").Value, Len6(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 7)), nLenEdic)

                    ' Looks for the row that already uses the new key for the same competence,
                    ' item, evaluated person and evaluator.
                    sSQL = "SELECT * FROM ADC_FICHA_TAB WHERE ChvIdentificacao = '" & sChvID & "'"
                    sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                    sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                    sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                    sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value
                    xRsBd2 = mHdlADO.Execute(sSQL, , 0)

                    If Not xRsBd2.EOF Then
                        ' An empty row is removed only when its counterpart under the new key
                        ' exists; empty rows without one are left for the third pass, which moves
                        ' them.
                        sSQL = "DELETE FROM ADC_FICHA_TAB WHERE ChvIdentificacao = '" & xRsBd.Fields("ChvIdentificacao").Value & "'"
                        sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                        sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                        sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                        sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value
                        mHdlADO.Execute(sSQL, , -1)
                    End If
                    ' Closes the inner lookup on every qualifying row, whether or not anything was
                    ' deleted.
                    sFechaRecordset769(xRsBd2)
                End If

                nCtdLoopQueue = nCtdLoopQueue + 1
                ' Counts every row, qualifying or not, so the bar follows the row count taken
                ' above.
                oProg.CR_SetProgresso("Fix - Etapa 1/4", nPercent * nCtdLoopQueue)
                xRsBd.MoveNext()

            Loop

            '============================================================================
            'a partir de 8.0.8.21 os dados do espelho de aval de AD são todos gravados
            'na ficha de apuracao e repassados pela edicao da ficha no resumo.
            'isso permite o tratamento automatico de todas as declaracoes da ficha e
            'dos resumos, com o uso da politica padrao de permissoes.
            '============================================================================
            'nos registros com resultados preenchidos em AFT, leva os resultados para 
            'o espelho de consenso e exclui o registro
            '============================================================================
            sSQLComp = " FROM ADC_FICHA_TAB AFT"
            sSQLComp = sSQLComp & " INNER JOIN ADC_PARAM_DET APD ON ("
            sSQLComp = sSQLComp & " AFT.ChvIdentificacao = APD.ChvIdentificacao "
            sSQLComp = sSQLComp & " AND AFT.CodCompetencia = APD.CodCompetencia "
            sSQLComp = sSQLComp & " AND AFT.CodItemCompet = APD.CodItemCompet "
            sSQLComp = sSQLComp & " AND AFT.CodAvaliado = APD.CodPessoaAvaliado)"
            sSQLComp = sSQLComp & " WHERE "
            ' Second pass: rows where at least one result field is filled, the complement of the
            ' first pass filter.
            sSQLComp = sSQLComp & " (AFT.CodConceitoSel > -1 OR AFT.CodConceitoSelConsensual > -1"
            sSQLComp = sSQLComp & " OR AFT.Nota > -1 OR AFT.NotaConsensual > -1"
            sSQLComp = sSQLComp & " OR AFT.PercentAting > 0 OR AFT.PercentAtingConsensual > 0)"
            sSQLComp = sSQLComp & " AND APD.TipoAvaliacao = 2 "

            sSQL = "SELECT Count(*) as TotReg "
            sSQL = sSQL & sSQLComp
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            nTotReg = xRsBd.Fields("TotReg").Value

            sSQL = "SELECT * "
            sSQL = sSQL & sSQLComp
            sSQL = sSQL & " ORDER BY AFT.ChvIdentificacao ASC"
            If nTotReg > 0 Then
                nPercent = 100 / nTotReg
                nCtdLoopQueue = 0
            End If
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            Do While Not xRsBd.EOF

                If Right(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 6), 1) = "0" Then
                    sChvID = Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 5)
                    nLenEdic = Len6(xRsBd.Fields("ChvIdentificacao").Value) - Len6(sChvID) - 1
                    sChvID = sChvID & Mid(xRsBd.Fields("ChvIdentificacao").Value, Len6(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 7)), nLenEdic)

                    sSQL = "SELECT * FROM ADC_FICHA_TAB AFT WHERE ChvIdentificacao = '" & sChvID & "'"
                    sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                    sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                    sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                    sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value
                    xRsBd2 = mHdlADO.Execute(sSQL, , 0)

                    ' Without a counterpart nothing happens here; such rows still match the third
                    ' pass, which inserts them under the new key.
                    If Not xRsBd2.EOF Then
                        sSQL = "UPDATE ADC_FICHA_TAB SET"
                        ' Each field is copied only when the source has a value and the target is
                        ' still empty, so results already on the new-key row are never
                        ' overwritten. Example: source Nota 7 and target Nota -1 adds " Nota =
                        ' 7,".
                        If xRsBd.Fields("CodConceitoSel").Value > -1 And xRsBd2.Fields("CodConceitoSel").Value = -1 Then
                            sSQL = sSQL & " CodConceitoSel = " & xRsBd.Fields("CodConceitoSel").Value & ","
                        End If
                        If xRsBd.Fields("CodConceitoSelConsensual").Value > -1 And xRsBd2.Fields("CodConceitoSelConsensual").Value = -1 Then
                            sSQL = sSQL & " CodConceitoSelConsensual = " & xRsBd.Fields("CodConceitoSelConsensual").Value & ","
                        End If
                        If xRsBd.Fields("Nota").Value > -1 And xRsBd2.Fields("Nota").Value = -1 Then
                            sSQL = sSQL & " Nota = " & oLib.CR_fDesformatVlr(xRsBd.Fields("Nota").Value) & ","
                        End If
                        If xRsBd.Fields("NotaConsensual").Value > -1 And xRsBd2.Fields("NotaConsensual").Value = -1 Then
                            sSQL = sSQL & " NotaConsensual = " & oLib.CR_fDesformatVlr(xRsBd.Fields("NotaConsensual").Value) & ","
                        End If
                        ' For both percentage fields the target counts as empty at exactly 0,
                        ' unlike the -1 used for concepts and grades.
                        If xRsBd.Fields("PercentAting").Value > 0 And xRsBd2.Fields("PercentAting").Value = 0 Then
                            sSQL = sSQL & " PercentAting = " & oLib.CR_fDesformatVlr(xRsBd.Fields("PercentAting").Value) & ","
                        End If
                        If xRsBd.Fields("PercentAtingConsensual").Value > 0 And xRsBd2.Fields("PercentAtingConsensual").Value = 0 Then
                            sSQL = sSQL & " PercentAtingConsensual = " & oLib.CR_fDesformatVlr(xRsBd.Fields("PercentAtingConsensual").Value) & ","
                        End If


                        ' The SET list ends in a comma only when at least one field was added;
                        ' with none the text still ends in "SET" and no UPDATE runs.
                        If Right(Trim(sSQL), 1) = "," Then
                            sSQL = Left(sSQL, Len6(sSQL) - 1)
                            ' The WHERE uses the counterpart's key, so the update lands on the
                            ' new-key row while the source keeps its own values until the delete
                            ' below.
                            sSQL = sSQL & " WHERE ChvIdentificacao = '" & xRsBd2.Fields("ChvIdentificacao").Value & "'"
                            sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                            sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                            sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                            sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value

                            mHdlADO.Execute(sSQL, , -1)
                        End If

                        ' The source row is deleted whenever a counterpart exists, even when no
                        ' field needed copying, so its results live on only where they were
                        ' merged.
                        sSQL = "DELETE FROM ADC_FICHA_TAB WHERE ChvIdentificacao = '" & xRsBd.Fields("ChvIdentificacao").Value & "'"
                        sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                        sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                        sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                        sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value

                        mHdlADO.Execute(sSQL, , -1)
                    End If
                    sFechaRecordset769(xRsBd2)

                End If

                nCtdLoopQueue = nCtdLoopQueue + 1
                oProg.CR_SetProgresso("Fix - Etapa 2/4", nPercent * nCtdLoopQueue)
                xRsBd.MoveNext()
            Loop

            '============================================================================
            'segunda etapa: 
            '============================================================================
            'e se o espelho estiver com resultado e nao houver fichas, gera resultado na 
            '============================================================================
            sSQLComp = " FROM ADC_FICHA_TAB AFT"
            sSQLComp = sSQLComp & " INNER JOIN ADC_PARAM_DET APD ON ("
            sSQLComp = sSQLComp & " AFT.ChvIdentificacao = APD.ChvIdentificacao "
            sSQLComp = sSQLComp & " AND AFT.CodCompetencia = APD.CodCompetencia "
            sSQLComp = sSQLComp & " AND AFT.CodItemCompet = APD.CodItemCompet "
            sSQLComp = sSQLComp & " AND AFT.CodAvaliado = APD.CodPessoaAvaliado)"
            sSQLComp = sSQLComp & " WHERE "
            ' Third pass: every remaining type-2 row, with or without results, since the first two
            ' passes already handled rows that had a counterpart.
            sSQLComp = sSQLComp & " APD.TipoAvaliacao = 2 "

            sSQL = "SELECT Count(*) as TotReg "
            sSQL = sSQL & sSQLComp
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            nTotReg = xRsBd.Fields("TotReg").Value

            sSQL = "SELECT * "
            sSQL = sSQL & sSQLComp
            sSQL = sSQL & " ORDER BY AFT.ChvIdentificacao ASC"
            If nTotReg > 0 Then
                nPercent = 100 / nTotReg
                nCtdLoopQueue = 0
            End If
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            Do While Not xRsBd.EOF

                If Right(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 6), 1) = "0" Then

                    sChvID = Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 5)
                    nLenEdic = Len6(xRsBd.Fields("ChvIdentificacao").Value) - Len6(sChvID) - 1
                    sChvID = sChvID & Mid(xRsBd.Fields("ChvIdentificacao").Value, Len6(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 7)), nLenEdic)

                    sSQL = "SELECT * FROM ADC_FICHA_TAB WHERE ChvIdentificacao = '" & sChvID & "'"
                    sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                    sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                    sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                    sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value
                    xRsBd2 = mHdlADO.Execute(sSQL, , 0)

                    ' Only rows with no counterpart are copied; every listed column comes from the
                    ' source row except ChvIdentificacao, which takes the new key.
                    If xRsBd2.EOF Then
                        sSQL = "INSERT INTO ADC_FICHA_TAB ("
                        sSQL = sSQL & " Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, CodAvaliado, CodAvaliador, TipoAvaliador, "
                        sSQL = sSQL & " CodConceitoSel, Nota, CodConceitoSelConsensual, NotaConsensual, "
                        sSQL = sSQL & " CodGPConceitoSel, CodGPConceitoSelConsensual, PercentAting, "
                        sSQL = sSQL & " PercentAtingConsensual, Justificativa"
                        sSQL = sSQL & ") Values ("
                        sSQL = sSQL & "'" & xRsBd.Fields("Edicao").Value & "',"
                        sSQL = sSQL & "'" & sChvID & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodCompetencia").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodItemCompet").Value & "',"
                        sSQL = sSQL & xRsBd.Fields("CodAvaliado").Value & ","
                        sSQL = sSQL & xRsBd.Fields("CodAvaliador").Value & ","
                        sSQL = sSQL & xRsBd.Fields("TipoAvaliador").Value & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("CodConceitoSel").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("Nota").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("CodConceitoSelConsensual").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("NotaConsensual").Value) & ","
                        sSQL = sSQL & "'" & xRsBd.Fields("CodGPConceitoSel").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodGPConceitoSelConsensual").Value & "',"
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("PercentAting").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("PercentAtingConsensual").Value) & ","
                        ' Quotes in Justificativa are doubled to keep the SQL literal intact, and
                        ' the & "" turns a Null value into an empty string before Replace.
                        sSQL = sSQL & "'" & Replace(xRsBd.Fields("Justificativa").Value & "", "'", "''") & "'"
                        sSQL = sSQL & ")"

                        mHdlADO.Execute(sSQL, , -1)

                        ' Deletes the original only after its copy was inserted, so the row is
                        ' moved rather than duplicated; when a counterpart exists the original
                        ' stays.
                        sSQL = "DELETE FROM ADC_FICHA_TAB WHERE ChvIdentificacao = '" & xRsBd.Fields("ChvIdentificacao").Value & "'"
                        sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                        sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                        sSQL = sSQL & " AND CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                        sSQL = sSQL & " AND CodAvaliador = " & xRsBd.Fields("CodAvaliador").Value

                        mHdlADO.Execute(sSQL, , -1)
                    End If
                    sFechaRecordset769(xRsBd2)
                End If

                nCtdLoopQueue = nCtdLoopQueue + 1
                oProg.CR_SetProgresso("Fix - Etapa 3/4", nPercent * nCtdLoopQueue)
                xRsBd.MoveNext()
            Loop

            '============================================================================
            '5413 - terceira etapa: insere resultado no espelho do avaliador, de acordo
            '       com parametros
            '============================================================================

            sSQLComp = " FROM ADC_PARAM_DET "
            sSQLComp = sSQLComp & " WHERE "
            sSQLComp = sSQLComp & " TipoAvaliacao = 2 "

            sSQL = "SELECT Count(*) as TotReg "
            sSQL = sSQL & sSQLComp
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            nTotReg = xRsBd.Fields("TotReg").Value

            sSQL = "SELECT * "
            sSQL = sSQL & sSQLComp
            sSQL = sSQL & " ORDER BY ChvIdentificacao ASC"
            If nTotReg > 0 Then
                nPercent = 100 / nTotReg
                nCtdLoopQueue = 0
            End If
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            Do While Not xRsBd.EOF

                If Right(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 6), 1) = "0" Then

                    sChvID = Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 5)
                    nLenEdic = Len6(xRsBd.Fields("ChvIdentificacao").Value) - Len6(sChvID) - 1
                    sChvID = sChvID & Mid(xRsBd.Fields("ChvIdentificacao").Value, Len6(Left(xRsBd.Fields("ChvIdentificacao").Value, Len6(xRsBd.Fields("Edicao").Value) + 7)), nLenEdic)

                    sSQL = "SELECT * FROM ADC_PARAM_DET WHERE ChvIdentificacao = '" & sChvID & "'"
                    sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                    sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                    sSQL = sSQL & " AND TipoAvaliacao = " & xRsBd.Fields("TipoAvaliacao").Value
                    xRsBd2 = mHdlADO.Execute(sSQL, , 0)

                    ' The parameter row is copied under the new key only when no row for that key,
                    ' competence, item and TipoAvaliacao exists yet.
                    If xRsBd2.EOF Then
                        sSQL = "INSERT INTO ADC_PARAM_DET ("
                        sSQL = sSQL & " CodEmpresa, Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, TipoAvaliacao, "
                        sSQL = sSQL & " NroFilial, CodLotacao, CodGrupoCargos, CodCargo, CodPessoaAvaliado, "
                        sSQL = sSQL & " CodPessoaRespons, NroItem, PesoItem, Finalizada "
                        sSQL = sSQL & ") Values ("
                        sSQL = sSQL & "'" & xRsBd.Fields("CodEmpresa").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("Edicao").Value & "',"
                        sSQL = sSQL & "'" & sChvID & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodCompetencia").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodItemCompet").Value & "',"
                        sSQL = sSQL & xRsBd.Fields("TipoAvaliacao").Value & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("NroFilial").Value) & ","
                        sSQL = sSQL & "'" & xRsBd.Fields("CodLotacao").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodGrupoCargos").Value & "',"
                        sSQL = sSQL & "'" & xRsBd.Fields("CodCargo").Value & "',"
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("CodPessoaAvaliado").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("CodPessoaRespons").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("NroItem").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("PesoItem").Value) & ","
                        sSQL = sSQL & oLib.CR_fDesformatVlr(xRsBd.Fields("Finalizada").Value)
                        sSQL = sSQL & ")"

                        mHdlADO.Execute(sSQL, , -1)

                    End If
                    sFechaRecordset769(xRsBd2)

                    ' Unlike the ADC_FICHA_TAB passes, the original is deleted in both cases, so
                    ' an existing new-key row wins and the old one is dropped.
                    sSQL = "DELETE FROM ADC_PARAM_DET WHERE ChvIdentificacao = '" & xRsBd.Fields("ChvIdentificacao").Value & "'"
                    sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("CodCompetencia").Value & "'"
                    sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CodItemCompet").Value & "'"
                    sSQL = sSQL & " AND TipoAvaliacao = " & xRsBd.Fields("TipoAvaliacao").Value

                    mHdlADO.Execute(sSQL, , -1)

                End If

                nCtdLoopQueue = nCtdLoopQueue + 1
                oProg.CR_SetProgresso("Fix - Etapa 4/4", nPercent * nCtdLoopQueue)
                xRsBd.MoveNext()
            Loop

            '============================================================================
            '5316 - retira sujeira de itens que saíram da competencia
            '============================================================================
            sSQL = "select Edicao, ChvIdentificacao, APD.CodCompetencia C1, APD.CodItemCompet CI1, CodPessoaAvaliado, ACI.*"
            sSQL = sSQL & " from ADC_PARAM_DET APD"
            sSQL = sSQL & " left join ADC_COMPETENCIA_ITEM ACI ON ("
            sSQL = sSQL & " APD.CodCompetencia = ACI.CodCompetencia"
            sSQL = sSQL & " AND APD.CodItemCompet = ACI.CodItem"
            sSQL = sSQL & " )"
            sSQL = sSQL & " Where ACI.CodCompetencia Is Null"
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            Do While Not xRsBd.EOF
                ' The delete matches on evaluated person, competence and item only, so one pass
                ' removes the pair for that person under every edition and key; later cursor rows
                ' for the same pair then delete nothing.
                sSQL = "DELETE FROM ADC_PARAM_DET where "
                sSQL = sSQL & "CodPessoaAvaliado = " & xRsBd.Fields("CodPessoaAvaliado").Value
                sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("C1").Value & "'"
                sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CI1").Value & "'"
                mHdlADO.Execute(sSQL, , -1)
                xRsBd.MoveNext()
            Loop

            ' Same cleanup for ADC_FICHA_TAB, again read through the C1 and CI1 aliases.
            sSQL = "select Edicao, ChvIdentificacao, AFT.CodCompetencia C1, AFT.CodItemCompet CI1, CodAvaliado, CodAvaliador, ACI.*"
            sSQL = sSQL & " from ADC_FICHA_TAB AFT"
            sSQL = sSQL & " left join ADC_COMPETENCIA_ITEM ACI ON ("
            sSQL = sSQL & " AFT.CodCompetencia = ACI.CodCompetencia"
            sSQL = sSQL & " AND AFT.CodItemCompet = ACI.CodItem"
            sSQL = sSQL & " )"
            sSQL = sSQL & " Where ACI.CodCompetencia Is Null"
            xRsBd = mHdlADO.Execute(sSQL, , 0)
            Do While Not xRsBd.EOF
                sSQL = "DELETE FROM ADC_FICHA_TAB where "
                ' Matches on CodAvaliado, competence and item, so rows of every evaluator for that
                ' person go in one statement.
                sSQL = sSQL & " CodAvaliado = " & xRsBd.Fields("CodAvaliado").Value
                sSQL = sSQL & " AND CodCompetencia = '" & xRsBd.Fields("C1").Value & "'"
                sSQL = sSQL & " AND CodItemCompet = '" & xRsBd.Fields("CI1").Value & "'"
                mHdlADO.Execute(sSQL, , -1)
                xRsBd.MoveNext()
            Loop

        End If

        ' When the table has the column DataAntecendencia it is dropped and recreated at Etapa9;
        ' the new table names its column DataAntecedencia, which differs from the name checked
        ' here, so a later run does not drop it again.
        If fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "DataAntecendencia") Then
            sProcesso = "Removendo WEB_AVALDESEMP_PARAMETRO"
            sSQL = "DROP TABLE WEB_AVALDESEMP_PARAMETRO "
            oStack.Push(9)
            GoTo Vai
        Else
            ' Etapa9 is reached only through Vai's case 9, so the creation below runs only right
            ' after the drop.
            GoTo Etapa8
        End If

Etapa9:

        ' After the drop this check is expected to be true; the new table is keyed by Edicao,
        ' CodNivel and Periodo.
        If Not fSeJaExisteTabela("WEB_AVALDESEMP_PARAMETRO") Then

            sProcesso = "Criando WEB_AVALDESEMP_PARAMETRO"
            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_AVALDESEMP_PARAMETRO ("
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Prazo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataInicio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataFim " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataAntecedencia " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "TempoIndeterminado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_WAVD_PARAM1 "
            sSQL = sSQL & "Primary Key(Edicao,CodNivel,Periodo)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Case 10 resumes at Etapa8, the same place the no-drop path jumps to.
            oStack.Push(10)
            GoTo Vai
        End If

Etapa8:
        '============================================================================
        ' 6343 - atualiza ED1_Cadastro para ter o mesmo CI na chave primária do passo
        '============================================================================
        fSvcPack821 = fSvcPack867()
        If fSvcPack821 <> "" Then GoTo EndFunctionFim

        '============================================================================
        ' 6538 - muda nome questionário
        '============================================================================
        fSvcPack821 = fSvcPack873()
        If fSvcPack821 <> "" Then GoTo EndFunctionFim

FimPatch:
        ' Deleting before inserting keeps a single marker row even when one is already present.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 821"
        oStack.Push(7)
        GoTo Vai

Patch:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",821"
        ' The marker stores today's date, formatted by CR_fFormatDataEdit for the current
        ' mClasseBD.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        ' Case 8 leads to EndFunction, which clears the result to mark success.
        oStack.Push(8)
        GoTo Vai


EndFunction:

        ' Overwrites any earlier value so a full run returns the empty string.
        fSvcPack821 = ""

EndFunctionFim:

        ' Every exit after the start goes through here, so the progress dialog is closed on
        ' success, on a sub-pack message and on a stop from the error handler.
        oProg.CR_Termina()
        Exit Function

Erro_Framework:

        ' The message carries the error number and text, the last process name and the SQL built
        ' last. sProcesso is not updated inside the data loops, so there sSQL is the clue to the
        ' failing statement.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes at the statement after the failure, so a failed Execute in Vai still reaches
        ' the Pop and the step order is kept; No makes the message the result and closes the
        ' dialog.
        If MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack821 = sMsgErro
            Resume EndFunctionFim
        End If

        Resume

Vai:

        ' AtualizaPostgres receives the statement text before it is executed.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL, , -1)

        ' When mClasseBD is 0, each table created here is passed to sSetPermiteStrNula. The name
        ' is cut from sSQL right after the CREATE prefix, so that prefix must keep the layout
        ' built in the steps above.
        If mClasseBD = 0 Then
            nPosic = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If nPosic <> 0 Then
                nPosicFim = InStr(sSQL, "(")
                ' The name is the text between the end of the CREATE prefix and the first "(",
                ' trimmed. Example: a prefix of length 14 at position 1 and "(" at position 33
                ' give Mid(sSQL, 15, 18). DROP, DELETE and INSERT statements do not contain the
                ' prefix, so only creations get here.
                sNomeTable = Trim(Mid(sSQL, nPosic + Len("CREATE " & mTableComplemento & " TABLE"), nPosicFim - nPosic - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTable)
            End If
        End If

        ' Vai counts with the shared nCtdLoopQueue and nPercent, so the bar position here depends
        ' on whatever values the previous step left.
        nCtdLoopQueue = nCtdLoopQueue + 1

        nPosic = oProg.CR_SetProgresso(sProcesso, nCtdLoopQueue * nPercent)
        DoEvents6()

        ' Reaching Vai with nothing pushed has no step to return to, so an error is raised and
        ' handled like any other.
        If oStack.Count = 0 Then Err.Raise(3)

Proximo:

        ' Maps each pushed number to the label that follows its step: 1 to 6 walk the table steps
        ' and the migration, 9 and 10 cover the WEB_AVALDESEMP_PARAMETRO rebuild, and 7 and 8
        ' finish with the marker row and the success exit.
        Select Case oStack.Pop
            Case 1
                GoTo Etapa2
            Case 2
                GoTo Etapa3
            Case 3
                GoTo Etapa4
            Case 4
                GoTo Etapa5
            Case 5
                GoTo Etapa6
            Case 6
                GoTo Etapa7
            Case 7
                GoTo Patch
            Case 8
                GoTo EndFunction
            Case 9
                GoTo Etapa9
            Case 10
                GoTo Etapa8
        End Select

    End Function

End Module
