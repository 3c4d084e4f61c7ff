' Applies database update #18: it creates missing tables, adds missing columns, fills some new
' columns from existing rows, rewrites selected GRL_INFALVO_CLAUSULA rows, records service runs in
' SIS_CONTROLE_SERVICO and finally writes the 7770SP18 marker into DB_VERSAO. fSvcPack18 is one
' long chain of labels. Each step builds its SQL in sExecuta, pushes a resume code onto
' exit_select and jumps to Cmd_Executa. Cmd_Executa_Fim runs the statement and advances the
' progress window, then PulaComando pops the code and jumps to the label after that step. Steps
' whose existence check finds the object already present fall through or jump ahead without
' executing anything, so a rerun skips them. The result is an empty string on success and an error
' or cancellation message otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2

    Function fSvcPack18() As String

        On Error GoTo Erro_Versao
        ' Shared SQL buffer for every step. It is also copied into the error message, so after a
        ' failure it still holds the statement that failed.
        Dim sExecuta As String = ""
        Dim bRetorno As Boolean
        Dim sNomeTabela As String = ""
        ' Holds the resume code of the step just sent to Cmd_Executa. Each step pushes exactly one
        ' code before jumping and PulaComando pops it right after execution, so in the shown flow
        ' the stack never holds more than one entry.
        Dim exit_select As System.Collections.Generic.Stack(Of Integer) = New Stack(Of Integer)

        Dim sExecutaTMP As String = ""

        ' Set when either BNF column is added in this run; it decides whether service 617 is
        ' recorded. It starts as False.
        Dim bAtualizaProgresso As Boolean

        ' InicializaVariaveis fills these fragments. ALTER statements are built as the table name,
        ' then sInc and sAP before the first column, then sFP after the last.
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Character positions used to cut the table name out of a CREATE statement. They are
        ' Short, so positions must stay below 32768.
        Dim nPosTMP As Short
        Dim nTamTMP As Short

        Dim sTableName As String = ""
        Dim rs As ADODB.Recordset

        Dim sInfAlvo As String = ""
        Dim sTipoBanco As String = ""
        Dim sCodigo As String = ""
        Dim sClausula As String = ""
        Dim sSegmento As String = ""

        ' Progress added per executed command. After ten executed commands the bar sits at 10 * 2
        ' = 20.
        Dim lProgresso As Double
        ' Count of commands actually executed. Skipped steps do not advance it, but each per-row
        ' UPDATE and each clause rewrite does.
        Dim nProgresso As Short
        Dim nValor As Short

        '-----------------------------------------
        'VERIFICA VARIÁVEIS ESPECÍFICAS DA VERSÃO
        '-----------------------------------------
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #18"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        lProgresso = 2
        nProgresso = 0
        ' Puts the bar at 2 before any work so the window shows activity while the existence
        ' checks run.
        bRetorno = oProg.CR_SetProgresso("Verificação", lProgresso * 1)
        ' Lets the progress window repaint before the first, possibly slow, database check.
        VB6Methods.DoEvents6()

        ' Only mClasseBD 1 appends tablespace clauses to CREATE statements, so both names must be
        ' known before any table is built. The dialog is asked for only when one of them is blank.
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then

            sNomeTabela = "Solicitação Tablespaces"
            ' The dialog is modal, so gfTSStatus is read only after it closes.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' A non-empty return tells the caller the update stopped. The success path at
                ' Case_40 returns an empty string.
                fSvcPack18 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        ' Must run before the first ALTER below, which concatenates sInc, sAP and sFP.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Existence checks make each step skip itself on a rerun. When the column is missing, code
        ' 1 resumes at Case_01 after execution; when it exists, control simply falls into Case_01.
        If fSeJaExisteColuna("PESSOA_FISICA", "pfiEstabilidadePCD") = False Then
            sNomeTabela = "Alterando PESSOA_FISICA"
            sExecuta = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            ' Besides type and size, single-column ALTERs pass a fourth argument. In multi-column
            ' ALTERs every column except the last passes 3 and the last passes 4.
            sExecuta = sExecuta & "pfiEstabilidadePCD " & fTpDado(8, 0, , 2)
            sExecuta = sExecuta & sFP
            exit_select.Push(1)
            GoTo Cmd_Executa
        End If

Case_01:
        If fSeJaExisteTabela("BANCO_HORAS_WD") = False Then
            sNomeTabela = "Criando BANCO_HORAS_WD"
            ' mTableComplemento sits between CREATE and TABLE. Cmd_Executa_Fim searches for the
            ' same phrase to find the table name, so both must be built the same way.
            sExecuta = "CREATE " & mTableComplemento & " TABLE BANCO_HORAS_WD "
            sExecuta = sExecuta & "("
            ' Nothing is added between column definitions here, so any separator has to come from
            ' fTpDado's result. Every primary-key column passes True as the third argument.
            sExecuta = sExecuta & "crbOrigem " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "crbNroEstacao " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "crbCodEmpresa " & fTpDado(10, 3, True)
            sExecuta = sExecuta & "crbDataCompet " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "crbCodPessoa " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "crbNroFilial " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "crbCodLotacao " & fTpDado(10, 17, True)
            sExecuta = sExecuta & "crbCodCargo " & fTpDado(10, 8, True)

            sExecuta = sExecuta & "crbTipoPessoa " & fTpDado(10, 2)
            sExecuta = sExecuta & "crbNroMatrExterno " & fTpDado(4, 0)
            sExecuta = sExecuta & "crbTotalSub1 " & fTpDado(7, 0, False)
            sExecuta = sExecuta & "crbTotalSub2 " & fTpDado(7, 0, False)
            sExecuta = sExecuta & "crbTotalSub3 " & fTpDado(7, 0, False)
            sExecuta = sExecuta & "crbTotalSub4 " & fTpDado(7, 0, False)

            sExecuta = sExecuta & "CONSTRAINT PK_BANCO_HORAS_WD "
            ' The eight-column key allows one row per origin, station, company, competence date,
            ' person, branch, lotation and cargo combination.
            sExecuta = sExecuta & "PRIMARY KEY(crbOrigem, crbNroEstacao, crbCodEmpresa, crbDataCompet, crbCodPessoa, crbNroFilial, crbCodLotacao, crbCodCargo) "

            ' With mClasseBD 1 the key index goes to gsTSINDEX and the table to gsTSDADOS. Both
            ' branches supply the closing parenthesis, so neither may be dropped.
            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            ' Code 2 resumes at Case_02, which is where control would have fallen through had the
            ' table existed.
            exit_select.Push(2)
            GoTo Cmd_Executa
        End If

Case_02:
        If fSeJaExisteTabela("REM_SOLICITACAO_RESCISAO") = False Then
            sNomeTabela = "Criando REM_SOLICITACAO_RESCISAO"
            ' Same create pattern as above. The key is company plus request number.
            sExecuta = "CREATE " & mTableComplemento & " TABLE REM_SOLICITACAO_RESCISAO ("

            sExecuta = sExecuta & "CodEmpresa " & fTpDado(10, 3, True)
            sExecuta = sExecuta & "NroSolicitacao " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "DataInclusao " & fTpDado(8, 0)
            sExecuta = sExecuta & "CodPessoaRescisao " & fTpDado(4, 0)
            sExecuta = sExecuta & "Justificativa1 " & fTpDado(10, 250)
            sExecuta = sExecuta & "Justificativa2 " & fTpDado(10, 250)
            sExecuta = sExecuta & "Justificativa3 " & fTpDado(10, 250)
            sExecuta = sExecuta & "Justificativa4 " & fTpDado(10, 250)
            sExecuta = sExecuta & "OrigemSolicitacao " & fTpDado(3, 0)
            sExecuta = sExecuta & "CodSolicitante " & fTpDado(4, 0)
            sExecuta = sExecuta & "ObservacaoSolic1 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoSolic2 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoSolic3 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoSolic4 " & fTpDado(10, 250)

            sExecuta = sExecuta & "CodAprovador " & fTpDado(4, 0)
            sExecuta = sExecuta & "DataAprovacao " & fTpDado(8, 0)
            sExecuta = sExecuta & "ObservacaoAprov1 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoAprov2 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoAprov3 " & fTpDado(10, 250)
            sExecuta = sExecuta & "ObservacaoAprov4 " & fTpDado(10, 250)

            sExecuta = sExecuta & "Situacao " & fTpDado(3, 0)
            sExecuta = sExecuta & "TipoAvisoPrevio " & fTpDado(3, 0)

            sExecuta = sExecuta & "CodCausaRescisao " & fTpDado(10, 2)
            sExecuta = sExecuta & "CodMotivoSaida " & fTpDado(10, 3)
            sExecuta = sExecuta & "DataRescisao " & fTpDado(8, 0)
            sExecuta = sExecuta & "DataPagamento " & fTpDado(8, 0)
            sExecuta = sExecuta & "DataInicioAviso " & fTpDado(8, 0)

            sExecuta = sExecuta & "Constraint PK_SOLICRESCISAO "
            sExecuta = sExecuta & "Primary Key(CodEmpresa, NroSolicitacao)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(3)
            GoTo Cmd_Executa
        End If

Case_03:
        If fSeJaExisteTabela("WEB_SSO") = False Then
            sNomeTabela = "Criando WEB_SSO"
            ' The key pairs a person with a MacAddress text of up to 30 characters, so one person
            ' can hold several rows.
            sExecuta = "CREATE " & mTableComplemento & " TABLE WEB_SSO ("
            sExecuta = sExecuta & "CodPessoa " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "MacAddress " & fTpDado(10, 30, True)
            sExecuta = sExecuta & "NomeItem " & fTpDado(10, 70, False)
            sExecuta = sExecuta & "Constraint PK_WEB_SSO "
            sExecuta = sExecuta & "Primary Key(CodPessoa, MacAddress)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(4)
            GoTo Cmd_Executa
        End If

Case_04:
        If fSeJaExisteTabela("WEB_CONFIGURACOES") = False Then
            sNomeTabela = "Criando WEB_CONFIGURACOES"
            sExecuta = "CREATE " & mTableComplemento & " TABLE WEB_CONFIGURACOES ("
            sExecuta = sExecuta & "CodEmpresa " & fTpDado(10, 3, True)
            sExecuta = sExecuta & "Cor " & fTpDado(10, 10)
            sExecuta = sExecuta & "Constraint PK_WEB_CONFIGURACOES "
            sExecuta = sExecuta & "Primary Key(CodEmpresa)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(5)
            GoTo Cmd_Executa
        End If

Case_05:
        ' If DataFim already exists, the jump to Case_08 also skips the row fill below, so DataFim
        ' values written by an earlier run are not recalculated.
        If fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "DataFim") = False Then
            sNomeTabela = "Alterando WEB_AVALDESEMP_PARAMETRO"
            sExecuta = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP
            ' Two columns are added in one ALTER: DataFim passes 3 and the final column
            ' DataAntecedencia passes 4.
            sExecuta = sExecuta & "DataFim " & fTpDado(8, 0, , 3)
            sExecuta = sExecuta & "DataAntecedencia " & fTpDado(8, 0, , 4)
            sExecuta = sExecuta & sFP
            ' Code 6 sends control to Case_06, which back-fills the column just added.
            exit_select.Push(6)
            GoTo Cmd_Executa
        Else
            GoTo Case_08
        End If

Case_06:
        ' Reached only right after DataFim was added. The recordset stays open while each row's
        ' UPDATE runs through Cmd_Executa.
        sExecuta = "SELECT Edicao, CodNivel, Periodo, Prazo, DataInicio FROM WEB_AVALDESEMP_PARAMETRO"
        rs = mHdlADO.Execute(sExecuta, , 0)

        ' Enters the loop at its EOF test, so an empty table goes straight to rs.Close without
        ' running any UPDATE.
        GoTo Case_08_antes

Case_07:
        ' A null Prazo counts as 0 days, so DataFim equals DataInicio. Prazo is stored in a Short,
        ' so values above 32767 raise an error and land in Erro_Versao.
        nValor = If(VB6VariantMethods.IsNull6(rs.Fields("Prazo").Value), 0, rs.Fields("Prazo").Value)
        sExecuta = "UPDATE WEB_AVALDESEMP_PARAMETRO SET "
        ' DataFim is DataInicio plus Prazo days; for Prazo 30 it is the day 30 days after
        ' DataInicio. The formatter receives mClasseBD to shape the date literal for the active
        ' backend.
        sExecuta = sExecuta & "DataFim = " & oLib.CR_fFormatDataEdit(VB6VariantMethods.DateAdd6("d", nValor, rs.Fields("DataInicio").Value), mClasseBD)
        sExecuta = sExecuta & " WHERE "
        ' Edicao is quoted with embedded apostrophes doubled. CodNivel and Periodo are inserted
        ' unquoted as numbers. Together the three fields pick the row.
        sExecuta = sExecuta & "Edicao = '" & Replace("" & rs.Fields("Edicao").Value, "'", "''") & "'"
        sExecuta = sExecuta & " AND "
        sExecuta = sExecuta & "CodNivel = " & rs.Fields("CodNivel").Value
        sExecuta = sExecuta & " AND "
        sExecuta = sExecuta & "Periodo = " & rs.Fields("Periodo").Value

        ' Code 7 returns to Case_07_proximo, which advances the cursor. Each row therefore costs
        ' one progress step.
        exit_select.Push(7)
        GoTo Cmd_Executa

Case_07_proximo:
        rs.MoveNext()

Case_08_antes:
        ' Loop test for the per-row UPDATE: a row left means another UPDATE; at EOF the recordset
        ' is closed and the next step runs.
        If rs.EOF = False Then
            GoTo Case_07
        End If
        rs.Close()

Case_08:
        ' Reached either after the back-fill loop or directly from Case_05 when DataFim already
        ' existed.
        If fSeJaExisteTabela("CPA_PARAMETRO") = False Then
            sNomeTabela = "Criando CPA_PARAMETRO"
            sExecuta = "CREATE " & mTableComplemento & " TABLE CPA_PARAMETRO ("
            sExecuta = sExecuta & "CodEmpresa " & fTpDado(10, 3, True)
            sExecuta = sExecuta & "Codigo " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "Descricao " & fTpDado(10, 70)
            sExecuta = sExecuta & "Valor " & fTpDado(10, 50)
            sExecuta = sExecuta & "Constraint PK_CPA_PARAMETRO "
            sExecuta = sExecuta & "Primary Key(CodEmpresa, Codigo)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(8)
            GoTo Cmd_Executa
        End If

Case_09:

        sNomeTabela = "Atualizando Características..."

        ' The header row is deleted and then re-inserted without any existence check. This leaves
        ' exactly one CLASSCAR header whether or not an earlier run already inserted it.
        sExecuta = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CLASSCAR'"
        exit_select.Push(9)
        GoTo Cmd_Executa

Case_10:

        ' The positional VALUES list depends on CARACTERISTICA_HEADER's column order.
        sExecuta = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CLASSCAR','Classificação de Cargos',1,NULL)"
        exit_select.Push(10)
        GoTo Cmd_Executa

Case_11:
        ' CLASSCAR is checked separately from its header row above, so a rerun refreshes the
        ' header even when the table already exists.
        If fSeJaExisteTabela("CLASSCAR") = False Then
            sNomeTabela = "Criando CLASSCAR"
            sExecuta = "CREATE " & mTableComplemento & " TABLE CLASSCAR ("
            sExecuta = sExecuta & "cadCodDetAssunto " & fTpDado(10, 10, True)
            sExecuta = sExecuta & "cadDenominacao " & fTpDado(10, 50, True)
            sExecuta = sExecuta & "cadReserva " & fTpDado(10, 20)
            sExecuta = sExecuta & "Constraint PK_CLASSCAR "
            sExecuta = sExecuta & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(11)
            GoTo Cmd_Executa
        End If

Case_12:
        If fSeJaExisteTabela("NVLIDIOM") = False Then
            sNomeTabela = "Criando NVLIDIOM"
            sExecuta = "CREATE " & mTableComplemento & " TABLE NVLIDIOM ("
            sExecuta = sExecuta & "cadCodDetAssunto " & fTpDado(10, 10, True)
            ' Unlike CLASSCAR, cadDenominacao here is created without the True flag.
            sExecuta = sExecuta & "cadDenominacao " & fTpDado(10, 50)
            sExecuta = sExecuta & "cadReserva " & fTpDado(10, 20)
            sExecuta = sExecuta & "Constraint PK_NVLIDIOM "
            sExecuta = sExecuta & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(12)
            GoTo Cmd_Executa
        End If

Case_13:

        sNomeTabela = "Atualizando Características..."

        ' Same delete-then-insert refresh as CLASSCAR, for the NVLIDIOM header.
        sExecuta = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='NVLIDIOM'"
        exit_select.Push(13)
        GoTo Cmd_Executa

Case_14:

        sExecuta = "INSERT INTO CARACTERISTICA_HEADER VALUES ('NVLIDIOM','Nível do Idioma',1,NULL)"
        exit_select.Push(14)
        GoTo Cmd_Executa

Case_15:
        ' When the columns already exist, the jump to Case_17 skips the null cleanup in Case_16.
        If fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finCodigoIdentificacao") = False Then
            sNomeTabela = "Alterando FICHAFINANC_DETALHE_BENEF"
            sExecuta = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & sInc & sAP
            sExecuta = sExecuta & "finCodigoIdentificacao " & fTpDado(10, 10, , 3)
            sExecuta = sExecuta & "finCodigoIdentificacaoTipo " & fTpDado(3, 0, , 4)
            sExecuta = sExecuta & sFP
            exit_select.Push(15)
            GoTo Cmd_Executa
        Else
            GoTo Case_17
        End If

Case_16:
        sExecuta = "UPDATE FICHAFINANC_DETALHE_BENEF SET "
        ' Runs only right after the columns were added, turning every null
        ' finCodigoIdentificacaoTipo into 0.
        sExecuta = sExecuta & "finCodigoIdentificacaoTipo = 0"
        sExecuta = sExecuta & " WHERE "
        sExecuta = sExecuta & "finCodigoIdentificacaoTipo IS NULL"

        exit_select.Push(16)
        GoTo Cmd_Executa
Case_17:
        ' Later steps write run records into this table, so it is created before the first of
        ' them.
        If fSeJaExisteTabela("SIS_CONTROLE_SERVICO") = False Then
            sNomeTabela = "Criando SIS_CONTROLE_SERVICO"
            sExecuta = "CREATE " & mTableComplemento & " TABLE SIS_CONTROLE_SERVICO "
            sExecuta = sExecuta & "("
            sExecuta = sExecuta & "Versao " & fTpDado(10, 4, True)
            sExecuta = sExecuta & "NroServico " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "DataExecucao " & fTpDado(8, 0, False)
            sExecuta = sExecuta & "CONSTRAINT PK_CTL_SERVICO "
            sExecuta = sExecuta & "PRIMARY KEY(Versao, NroServico)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(17)
            GoTo Cmd_Executa
        End If

Case_18:

        ' Unlike the other checks, this step works only when the table does exist. Otherwise the
        ' jump to Case_23 also skips recording service 609.
        If fSeJaExisteTabela("GRL_INFALVO_CLAUSULA") = True Then
            sNomeTabela = "Atualizando GRL_INFALVO_CLAUSULA"

            sExecuta = "SELECT * FROM GRL_INFALVO_CLAUSULA "
            sExecuta = sExecuta & " WHERE "
            sExecuta = sExecuta & "griTipoBanco = 30"

            ' Only rows with griTipoBanco 30 are read. The recordset stays open while delete and
            ' insert commands run for each row.
            rs = mHdlADO.Execute(sExecuta, , 0)

            ' Enters the loop at its EOF test, so no matching rows means no rewrites.
            GoTo Case_20_antes

        End If

        GoTo Case_23


Case_19:

        ' Fields are read by position, so this depends on the column order of SELECT *. The DELETE
        ' below treats them as InfAlvo, TipoBanco, Clausula, Segmento and Codigo.
        sInfAlvo = "" & rs.Fields(0).Value
        sTipoBanco = "" & rs.Fields(1).Value
        sClausula = "" & rs.Fields(2).Value
        sSegmento = "" & rs.Fields(3).Value
        sCodigo = "" & rs.Fields(4).Value
        ' Val reads the leading number of the text: "40" gives 40, and text with no leading digits
        ' gives 0. Clauses up to 39 are left untouched and the cursor moves on.
        Select Case Val(sClausula)
            Case Is > 39
                ' The row is deleted by its full key and then re-inserted in Case_20, possibly
                ' with a new clause code.
                sExecuta = "DELETE FROM GRL_INFALVO_CLAUSULA "
                sExecuta = sExecuta & " WHERE "
                sExecuta = sExecuta & "griCodInfAlvo = '" & Replace(sInfAlvo, "'", "''") & "'"
                sExecuta = sExecuta & " AND griTipoBanco = " & Val(sTipoBanco)
                sExecuta = sExecuta & " AND griCodClausula = '" & Replace(sClausula, "'", "''") & "'"
                sExecuta = sExecuta & " AND griNroSegmento = " & Val(sSegmento)

                ' Code 18 continues at Case_20, which still holds this row's values in the s
                ' variables.
                exit_select.Push(18)
                GoTo Cmd_Executa
            Case Else
                GoTo PulaSqlC
        End Select


Case_20:
        ' Clause 40 becomes 203 when Val(sCodigo) > 182 and 201 otherwise; for example, Codigo
        ' "190" gives 203 and "100" gives 201. Clause 41 becomes 250. Any other clause above 39 is
        ' re-inserted unchanged.
        Select Case Val(sClausula)
            Case Is = 40
                If Val(sCodigo) > 182 Then
                    sClausula = "203"
                Else
                    sClausula = "201"
                End If
            Case Is = 41
                sClausula = "250"
        End Select

        ' Positional insert matching the table's column order. TipoBanco and Segmento are written
        ' as their raw text without quotes, while the clause and Codigo are quoted.
        sExecuta = "INSERT INTO GRL_INFALVO_CLAUSULA"
        sExecuta = sExecuta & " VALUES "
        sExecuta = sExecuta & "("
        sExecuta = sExecuta & "'" & Replace(sInfAlvo, "'", "''") & "'"
        sExecuta = sExecuta & "," & sTipoBanco
        sExecuta = sExecuta & ",'" & Replace(sClausula, "'", "''") & "'"
        sExecuta = sExecuta & "," & sSegmento
        sExecuta = sExecuta & ",'" & Replace(sCodigo, "'", "''") & "'"
        sExecuta = sExecuta & ")"

        ' Code 19 resumes at PulaSqlC, moving to the next row.
        exit_select.Push(19)
        GoTo Cmd_Executa

' Shared by skipped rows and rewritten rows alike, so every row advances the cursor exactly once.
PulaSqlC:
        rs.MoveNext()

Case_20_antes:
        If rs.EOF = False Then
            GoTo Case_19
        End If
        ' Closes the recordset once the loop reaches EOF.
        sFechaRecordset769(rs)

Case_21:
        ' Reached only after the clause loop has run. The delete before the insert keeps a single
        ' run record for service 609 on reruns.
        sExecuta = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 609"
        exit_select.Push(20)
        GoTo Cmd_Executa

Case_22:
        sExecuta = "INSERT INTO SIS_CONTROLE_SERVICO"
        sExecuta = sExecuta & " VALUES "
        sExecuta = sExecuta & "("
        sExecuta = sExecuta & "'" & "7770" & "'"
        sExecuta = sExecuta & "," & 609

        ' Today's date is formatted as dd/mm/yyyy first, then turned into a backend-specific
        ' literal by CR_fFormatDataEdit.
        sExecuta = sExecuta & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy"), mClasseBD)

        sExecuta = sExecuta & ")"

        exit_select.Push(21)
        GoTo Cmd_Executa

Case_23:
        If fSeJaExisteColuna("SIS_PERFIL", "Desabilitado") = False Then
            sNomeTabela = "Alterando SIS_PERFIL"
            sExecuta = "ALTER TABLE SIS_PERFIL" & sInc & sAP
            ' Ten columns are added in one ALTER: each passes 3 except the last, Descricao9, which
            ' passes 4.
            sExecuta = sExecuta & "Desabilitado " & fTpDado(3, 0, , 3)
            sExecuta = sExecuta & "Descricao " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao1 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao2 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao3 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao4 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao5 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao6 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao7 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao8 " & fTpDado(10, 250, , 3)
            sExecuta = sExecuta & "Descricao9 " & fTpDado(10, 250, , 4)
            sExecuta = sExecuta & sFP
            exit_select.Push(22)
            GoTo Cmd_Executa
        End If

Case_24:
        ' Primary key is station, item type and item description. The 20 numbered code,
        ' description and link column sets are plain columns.
        If fSeJaExisteTabela("SIS_PERFIL_VINCULOS_TMP") = False Then
            sNomeTabela = "Criando SIS_PERFIL_VINCULOS_TMP"
            sExecuta = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_VINCULOS_TMP ("
            sExecuta = sExecuta & "pflNroEstacao " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "pflTipoItem " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "pflDescricaoItem " & fTpDado(10, 70, True)
            sExecuta = sExecuta & "pflNroItem " & fTpDado(3, 0)
            sExecuta = sExecuta & "pflCod_01 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_02 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_03 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_04 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_05 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_06 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_07 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_08 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_09 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_10 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_11 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_12 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_13 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_14 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_15 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_16 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_17 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_18 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_19 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflCod_20 " & fTpDado(10, 8)
            sExecuta = sExecuta & "pflDesc_01 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_02 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_03 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_04 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_05 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_06 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_07 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_08 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_09 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_10 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_11 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_12 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_13 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_14 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_15 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_16 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_17 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_18 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_19 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflDesc_20 " & fTpDado(10, 70)
            sExecuta = sExecuta & "pflVinc_01 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_02 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_03 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_04 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_05 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_06 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_07 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_08 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_09 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_10 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_11 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_12 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_13 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_14 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_15 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_16 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_17 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_18 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_19 " & fTpDado(3, 1)
            sExecuta = sExecuta & "pflVinc_20 " & fTpDado(3, 1)
            sExecuta = sExecuta & "Constraint PK_SVINCPFL "
            sExecuta = sExecuta & "Primary Key(pflNroEstacao, pflTipoItem, pflDescricaoItem)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(23)
            GoTo Cmd_Executa
        End If

Case_25:
        If fSeJaExisteTabela("SIS_PERFIL_INDICE") = False Then
            sNomeTabela = "Criando SIS_PERFIL_INDICE"
            sExecuta = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_INDICE ("
            sExecuta = sExecuta & "pflIndCodigo " & fTpDado(3, 0, True)
            sExecuta = sExecuta & "pflIndDescricao1 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao2 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao3 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao4 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao5 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao6 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao7 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao8 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao9 " & fTpDado(10, 250)
            sExecuta = sExecuta & "pflIndDescricao10 " & fTpDado(10, 250)
            sExecuta = sExecuta & "Constraint PK_SPFLINDI "
            sExecuta = sExecuta & "Primary Key(pflIndCodigo)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(24)
            GoTo Cmd_Executa
        End If

Case_26:
        ' Service 615 is recorded only when the column is added in this run. Otherwise control
        ' jumps straight to Case_29.
        If fSeJaExisteColuna("PROGRAMACAO_FERIAS", "prfDataFimEstabilidade") = False Then
            sNomeTabela = "Alterando PROGRAMACAO_FERIAS"
            sExecuta = "ALTER TABLE PROGRAMACAO_FERIAS" & sInc & sAP
            sExecuta = sExecuta & "prfDataFimEstabilidade " & fTpDado(8, 0, , 4)
            sExecuta = sExecuta & sFP
            exit_select.Push(25)
            GoTo Cmd_Executa
        Else
            GoTo Case_29
        End If

Case_27:
        ' Same delete-then-insert pattern as service 609, here for service 615.
        sExecuta = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 615"
        exit_select.Push(26)
        GoTo Cmd_Executa

Case_28:

        sExecuta = "INSERT INTO SIS_CONTROLE_SERVICO"
        sExecuta = sExecuta & " VALUES "
        sExecuta = sExecuta & "("
        sExecuta = sExecuta & "'" & "7770" & "'"
        sExecuta = sExecuta & "," & 615
        sExecuta = sExecuta & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy"), mClasseBD)
        sExecuta = sExecuta & ")"

        exit_select.Push(27)
        GoTo Cmd_Executa

Case_29:

        ' When the column is added, code 28 resumes at Case_29_depois to set the flag. When it
        ' exists, the flag step is skipped.
        If fSeJaExisteColuna("BNF_OPCAO_PESSOA", "bopDataInclusaoBenef") = False Then
            sNomeTabela = "Alterando BNF_OPCAO_PESSOA"
            sExecuta = "ALTER TABLE BNF_OPCAO_PESSOA" & sInc & sAP
            sExecuta = sExecuta & "bopDataInclusaoBenef " & fTpDado(8, 0, , 4)
            sExecuta = sExecuta & sFP

            exit_select.Push(28)
            GoTo Cmd_Executa

        Else
            GoTo Case_30
        End If

Case_29_depois:
        ' Falls into Case_30, so the second BNF check always runs.
        bAtualizaProgresso = True

Case_30:

        ' Either BNF column being added is enough for service 617 to be recorded below.
        If fSeJaExisteColuna("BNF_HIST_INDIV", "bhiDataInclusaoBenef") = False Then
            sNomeTabela = "Alterando BNF_HIST_INDIV"
            sExecuta = "ALTER TABLE BNF_HIST_INDIV" & sInc & sAP
            sExecuta = sExecuta & "bhiDataInclusaoBenef " & fTpDado(8, 0, , 4)
            sExecuta = sExecuta & sFP

            exit_select.Push(29)
            GoTo Cmd_Executa

        Else
            GoTo Case_31
        End If

Case_30_depois:
        bAtualizaProgresso = True

Case_31:

        ' Records service 617 only if at least one BNF column was added in this run.
        If bAtualizaProgresso = True Then
            sExecuta = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 617"
            exit_select.Push(30)
            GoTo Cmd_Executa
        Else
            GoTo Case_33
        End If

Case_32:
        ' Code 31 continues at Case_33 after the insert.
        sExecuta = "INSERT INTO SIS_CONTROLE_SERVICO"
        sExecuta = sExecuta & " VALUES "
        sExecuta = sExecuta & "("
        sExecuta = sExecuta & "'" & "7770" & "'"
        sExecuta = sExecuta & "," & 617
        sExecuta = sExecuta & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy"), mClasseBD)
        sExecuta = sExecuta & ")"

        exit_select.Push(31)
        GoTo Cmd_Executa

Case_33:
        If fSeJaExisteTabela("HIST_CHEFIAS") = False Then
            sNomeTabela = "Criando HIST_CHEFIAS"
            ' Key is person, supervisor and change date. Supervisor company and branch are plain
            ' columns.
            sExecuta = "CREATE " & mTableComplemento & " TABLE HIST_CHEFIAS ("
            sExecuta = sExecuta & "CodPessoa " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "CodPessoaSuperv " & fTpDado(4, 0, True)
            sExecuta = sExecuta & "DataAlteracao " & fTpDado(8, 0, True)
            sExecuta = sExecuta & "CodEmpresaSuperv " & fTpDado(10, 3)
            sExecuta = sExecuta & "NroFilialSuperv " & fTpDado(4, 0)
            sExecuta = sExecuta & " CONSTRAINT PK_HISTCHF "
            sExecuta = sExecuta & " Primary Key(CodPessoa,CodPessoaSuperv,DataAlteracao)"

            If mClasseBD = 1 Then
                sExecuta = sExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                sExecuta = sExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                sExecuta = sExecuta & ")"
            End If
            exit_select.Push(32)
            GoTo Cmd_Executa
        End If

Case_34:

        ' If the columns already exist, the jump to Case_37 skips recording service 625.
        If fSeJaExisteColuna("RUBRICA_FIXA", "rfxDataDesconto") = False Then
            sNomeTabela = "Alterando RUBRICA_FIXA"
            sExecuta = "ALTER TABLE RUBRICA_FIXA" & sInc & sAP
            sExecuta = sExecuta & "rfxDataDesconto " & fTpDado(8, 0, , 3)
            sExecuta = sExecuta & "rfxDataPagamento " & fTpDado(8, 0, , 4)
            sExecuta = sExecuta & sFP
            exit_select.Push(33)
            GoTo Cmd_Executa
        Else
            GoTo Case_37
        End If

Case_35:
        sExecuta = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 625"
        exit_select.Push(34)
        GoTo Cmd_Executa


Case_36:

        sExecuta = "INSERT INTO SIS_CONTROLE_SERVICO"
        sExecuta = sExecuta & " VALUES "
        sExecuta = sExecuta & "("
        sExecuta = sExecuta & "'" & "7770" & "'"
        sExecuta = sExecuta & "," & 625
        sExecuta = sExecuta & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy"), mClasseBD)
        sExecuta = sExecuta & ")"

        exit_select.Push(35)
        GoTo Cmd_Executa

' fSvcPack593 is called directly, not through Cmd_Executa, so it adds no progress step. A
' message it returns ends this step; otherwise control falls into Case_38.
Case_37:
        'Tabela Sistema
        fSvcPack18 = fSvcPack593()
        If fSvcPack18 <> "" Then GoTo Cmd_Executa_Sai

Case_38:

        'ATUALIZA VERSAO
        '--------------
        sNomeTabela = "Alterando DB_VERSAO"
        ' The version marker is deleted and then re-inserted with today's date, so a rerun leaves
        ' one marker row.
        sExecuta = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP18'"
        exit_select.Push(36)
        GoTo Cmd_Executa

Case_39:
        sExecuta = "INSERT INTO DB_VERSAO VALUES("
        sExecuta = sExecuta & "'7770SP18',"
        sExecuta = sExecuta & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy"), mClasseBD)
        sExecuta = sExecuta & ")"
        ' No jump is written here because Cmd_Executa comes right after. Code 37 then leads to
        ' Case_40.
        exit_select.Push(37)

Cmd_Executa:


        ' Single entry point for execution. The jump passes over the Case_40, exit and
        ' error-handler blocks that sit between here and Cmd_Executa_Fim.
        GoTo Cmd_Executa_Fim

Case_40:

        ' Reached only after the DB_VERSAO insert. It fills the bar and sets the success result.
        bRetorno = oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack18 = ""


Cmd_Executa_Sai:
        ' Every path except the tablespace cancellation closes the progress window here.
        oProg.CR_Termina()
        Exit Function

Erro_Versao:
        ' The message shows the error number and text, the step name and the failing SQL. It
        ' becomes the return value if the user stops.
        sExecutaTMP = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeTabela & vbCrLf & sExecuta
        If VB6Methods.MsgBox6(sExecutaTMP & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement. If mHdlADO.Execute failed,
            ' control goes on through the progress update and PulaComando, so the failed step
            ' counts as done and the update moves on.
            Resume Next
        End If
        fSvcPack18 = sExecutaTMP
        ' Declining returns the message and leaves through Cmd_Executa_Sai, which closes the
        ' progress window.
        Resume Cmd_Executa_Sai

Cmd_Executa_Fim:

        ' The same SQL text is passed to AtualizaPostgres and then executed on mHdlADO.
        Call AtualizaPostgres(sExecuta)
        mHdlADO.Execute(sExecuta)

        'Inserido para Migracao Informix-ADO em 16/02/2004
        If mClasseBD = 0 Then
            ' For mClasseBD 0, every executed CREATE TABLE is followed by sSetPermiteStrNula on
            ' the new table. Other statements do not contain the phrase and are left alone.
            nPosTMP = InStr(sExecuta, "CREATE " & mTableComplemento & " TABLE")
            If nPosTMP Then
                nTamTMP = InStr(sExecuta, "(")
                ' Takes the text between the end of the keyword phrase and the first "(", then
                ' trims it. "CREATE ... TABLE WEB_SSO (" yields "WEB_SSO".
                sTableName = Trim(Mid(sExecuta, nPosTMP + Len("CREATE " & mTableComplemento & " TABLE"), nTamTMP - nPosTMP - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        ' Counts only executed commands. Each one, including every per-row UPDATE and clause
        ' rewrite, adds lProgresso to the bar.
        nProgresso = nProgresso + 1
        bRetorno = oProg.CR_SetProgresso(sNomeTabela, nProgresso * lProgresso)
        VB6Methods.DoEvents6()

        GoTo PulaComando

PulaComando:

        ' An empty stack means control reached here without a queued step. The raised error routes
        ' into Erro_Versao instead of returning silently.
        If exit_select.Count = 0 Then
            Err.Raise(3)
        End If

        ' Each code maps to the label right after the step that pushed it. Some codes go to
        ' _proximo or _depois labels so loops advance or flags are set; for example, code 36 leads
        ' to the version insert in Case_39.
        Select Case exit_select.Pop
            Case 1
                GoTo Case_01
            Case 2
                GoTo Case_02
            Case 3
                GoTo Case_03
            Case 4
                GoTo Case_04
            Case 5
                GoTo Case_05
            Case 6
                GoTo Case_06
            Case 7
                GoTo Case_07_proximo
            Case 8
                GoTo Case_09
            Case 9
                GoTo Case_10
            Case 10
                GoTo Case_11
            Case 11
                GoTo Case_12
            Case 12
                GoTo Case_13
            Case 13
                GoTo Case_14
            Case 14
                GoTo Case_15
            Case 15
                GoTo Case_16
            Case 16
                GoTo Case_17
            Case 17
                GoTo Case_18
            Case 18
                GoTo Case_20
            Case 19
                GoTo PulaSqlC
            Case 20
                GoTo Case_22
            Case 21
                GoTo Case_23
            Case 22
                GoTo Case_24
            Case 23
                GoTo Case_25
            Case 24
                GoTo Case_26
            Case 25
                GoTo Case_27
            Case 26
                GoTo Case_28
            Case 27
                GoTo Case_29
            Case 28
                GoTo Case_29_depois
            Case 29
                GoTo Case_30_depois
            Case 30
                GoTo Case_32
            Case 31
                GoTo Case_33
            Case 32
                GoTo Case_34
            Case 33
                GoTo Case_35
            Case 34
                GoTo Case_36
            Case 35
                GoTo Case_37
            Case 36
                GoTo Case_39
            Case 37
                GoTo Case_40

        End Select

        ' Every code from 1 to 37 has a branch above, so this line is reached only if a code
        ' outside that range is popped.
        Exit Function
    End Function

End Module
