Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Applies update #19. Each step checks whether its table or column exists and, if not, builds
    ''' one statement in DefTable. It then pushes its own resume number and jumps to ExecutaComando,
    ''' which runs the statement and jumps back to the matching AssertResume label. The function
    ''' returns "" once every step has run. It returns a message when tablespaces are still missing
    ''' or when the user stops after a failure. A new step needs an unused number, a Push before its
    ''' GoTo, its label, and a Case in RetornaGoSub. A pushed number with no matching Case ends the
    ''' function at End Select, and the remaining steps do not run.
    ''' </summary>
    Function fSvcPack19() As String

        ' stk plays the role of a GoSub return stack. Every jump to ExecutaComando pushes exactly
        ' one number and RetornaGoSub pops exactly one, so the stack is empty between steps.
        Dim stk As New Stack(Of Integer)
        ' Any runtime error in this function, including one inside ExecutaComando, lands in
        ' TratarErro.
        On Error GoTo TratarErro

        ' Holds only the recordset returned by the PARAMCALC probe at step 4. Only its EOF
        ' property is read, and no other step touches it.
        Dim FldAdo As Recordset
        ' This is the single statement buffer that every step shares. Each step rebuilds it from
        ' scratch before jumping, ExecutaComando runs whatever it holds at that moment, and
        ' TratarErro prints it, so it must hold the statement being run when the jump happens.
        Dim DefTable As String = ""
        ' Declared Boolean, so with Option Strict Off whatever CR_SetProgresso returns is
        ' converted to True or False when stored here. The final CR_SetProgresso call also assigns
        ' to it, but only after the last place where it is read.
        Dim recreate As Boolean
        ' Label shown for the current step in progress and error messages. It is set only inside a
        ' step's If body and in the DB_VERSAO section, so a step whose object already exists
        ' leaves the previous label in place.
        Dim sTabela As String = ""
        ' Counts the commands that have actually reached ExecutaComando. Multiplied by dVlIncr, it
        ' places the progress bar. As a Short it easily holds the 42 commands this function can
        ' send.
        Dim iTotalProc As Short
        ' Progress added per executed command, used both for the first "Verificação" value and
        ' inside ExecutaComando.
        Dim dVlIncr As Double
        ' Table name cut out of a CREATE TABLE statement in ExecutaComando. It is filled only when
        ' mClasseBD = 0 and the statement is a CREATE.
        Dim sTab As String = ""
        ' Reused for two unrelated values: the position of the CREATE prefix found in
        ' ExecutaComando, and afterwards the return value of CR_SetProgresso, which nothing reads.
        Dim iPos As Short
        ' Position of the first "(" in the statement, used in ExecutaComando as the end point of
        ' the table name.
        Dim iPosP As Short
        ' Built only in TratarErro. The same text is shown to the user and, if the user stops,
        ' returned to the caller.
        Dim sMsgErro As String = ""
        ' sInc, sAlt, sAP and sFP are filled by InicializaVariaveis and only read afterwards.
        ' Every ALTER is built as table name, then sInc or sAlt, then sAP, the column list and
        ' finally sFP. Only the PARAMCALC step uses sAlt.
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' The window settings are applied before the first CR_SetProgresso call, so the progress
        ' window already carries this title and process text when the first value is set.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #19"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each executed command moves progress by this amount; for example, after the 12th command
        ' the value is 24. At most 42 commands run, so the value peaks at 84 before the final 100.
        ' More than 50 commands would push it past 100.
        dVlIncr = 2

        ' Starting at 0 means the first executed command reports 1 × 2 = 2, the same value the
        ' "Verificação" call below sets. The bar therefore first moves visibly on the second
        ' command, to 4.
        iTotalProc = 0

        ' The return value is kept in recreate. It decides near the end whether the
        ' SIS_CONTROLE_SERVICO row is rewritten.
        recreate = oProg.CR_SetProgresso("Verificação", dVlIncr * 1)

        ' Processes pending window messages so the progress window can repaint before the first
        ' statement runs.
        VB6Methods.DoEvents6()


        ' With mClasseBD = 1, every CREATE and the index below embed gsTSDADOS and gsTSINDEX. Both
        ' must therefore be filled before any step runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Set before the form opens, so an error raised while the form is shown is reported
            ' under this label in TratarErro.
            sTabela = "Solicitação Tablespaces"
            ' The 1 opens the form modally, so gfTSStatus is read only after the form closes.
            SPTablespace.Show(1, Nothing)
            ' Only a True gfTSStatus after the form closes lets the update go on. Otherwise the
            ' function stops before any statement has been built or run.
            If Not gfTSStatus Then
                ' Returns before any statement has run.
                fSvcPack19 = "Tablespaces não informadas!"
                ' This early exit does not pass through AssertFim, so the progress window is
                ' closed directly here.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills sAlt, sInc, sAP and sFP, which every ALTER below wraps around its
        ' column list. It must run before the first step.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only the first new column of the group is checked, and the group is added or skipped as
        ' a whole. A later column for this table therefore gets its own step, as
        ' pffCAGEDSegDesemprego does further down.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffEStrabNaoResidente") Then

            ' Set before DefTable is built, so that ExecutaComando's progress call and any error
            ' message in TratarErro name this step.
            sTabela = "Alterando PESSOA_FIS_FUNC"

            ' The prefix ends with sInc and sAP. The column definitions are appended directly
            ' after sAP, and sFP closes the list once all columns are in.
            DefTable = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP

            ' No separator is added between column definitions, so each fTpDado result has to end
            ' its own definition. In these multi-column ALTER lists, the last argument is 3 for
            ' every column but the last and 4 for the last one. Single-column ALTERs pass 2 or 4.
            DefTable = DefTable & "pffEStrabNaoResidente " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pffESindNIF " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pffESnifBeneficiario " & fTpDado(10, 20, False, 3)
            DefTable = DefTable & "pffESrelFontePagadora " & fTpDado(4, 0, False, 3)
            DefTable = DefTable & "pffESindSuspExigibilidade " & fTpDado(3, 0, False, 3)
            ' The last column of the list passes 4 instead of 3. Moving a different column into
            ' last place means swapping these two arguments as well.
            DefTable = DefTable & "pffESdtLaudoMolestia " & fTpDado(8, 0, False, 4)

            ' sFP is appended exactly once, after the final column. Without it, the ALTER would
            ' reach the database with its column list left open.
            DefTable = DefTable & sFP

            ' The Push must come before the GoTo, because ExecutaComando ends by popping a number
            ' in RetornaGoSub. Pushing 1 sends control back to AssertResume1, right below.
            stk.Push(1)
            GoTo ExecutaComando
        End If

' Both paths meet here. A skipped step falls through from its End If, and an executed step arrives
' from RetornaGoSub through Case 1.
AssertResume1:

        ' Checks the one column this ALTER adds. A table that already has it skips the step, no
        ' statement is sent and progress does not advance.
        If Not fSeJaExisteColuna("CES_QL_VAGA", "CodRequisitante") Then

            sTabela = "Alterando CES_QL_VAGA"

            DefTable = "ALTER TABLE CES_QL_VAGA" & sInc & sAP

            ' A single-column ALTER, so the last argument is 2 rather than the 3 and 4 pair used
            ' in multi-column lists.
            DefTable = DefTable & "CodRequisitante " & fTpDado(4, 0, False, 2)

            DefTable = DefTable & sFP

            stk.Push(2)
            GoTo ExecutaComando
        End If

AssertResume2:

        ' Unlike the AVD_ tables further down, this table is detected by its name through
        ' fSeJaExisteTabela.
        If Not fSeJaExisteTabela("PES_SOLICITACAO_MOVIMENTO") Then

            sTabela = "Criando PES_SOLICITACAO_MOVIMENTO"

            ' The text "CREATE " & mTableComplemento & " TABLE" must match, character for
            ' character, the prefix ExecutaComando searches for. Changing the spacing here would
            ' stop that search from finding this statement when mClasseBD = 0.
            DefTable = "CREATE " & mTableComplemento & " TABLE PES_SOLICITACAO_MOVIMENTO "
            ' This "(" must be the first one in the statement, because ExecutaComando takes the
            ' table name as everything between the CREATE prefix and the first "(".
            DefTable = DefTable & "("

            ' In every CREATE here, the third fTpDado argument is True exactly for the primary key
            ' columns, and the last argument is 0. Keep both when a key changes. The CONSTRAINT
            ' text follows the last column directly.
            DefTable = DefTable & "CodSolicitante " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "CodPessoaMov " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "NroSolicitacao " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "DataInclusao " & fTpDado(8, 0, False, 0)
            DefTable = DefTable & "Justificativa1 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "Justificativa2 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "Justificativa3 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "Justificativa4 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "OrigemSolicitacao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "ObservacaoSolic1 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoSolic2 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoSolic3 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoSolic4 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "CodAprovador " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "DataAprovacao " & fTpDado(8, 0, False, 0)
            DefTable = DefTable & "ObservacaoAprov1 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoAprov2 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoAprov3 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "ObservacaoAprov4 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "Situacao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "CodEmpresaDestino " & fTpDado(10, 3, False, 0)
            DefTable = DefTable & "NroFilialDestino " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "CodLotacDestino " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "CodHorarioDestino " & fTpDado(10, 8, False, 0)
            DefTable = DefTable & "CodGPRSDestino " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "CONSTRAINT PK_SOLICMOV "
            ' The key names exactly the three columns flagged True above, in the same order. The
            ' closing parenthesis of the table is left out here because where it goes depends on
            ' mClasseBD below.
            DefTable = DefTable & "PRIMARY KEY(CodSolicitante, CodPessoaMov, NroSolicitacao)"
            ' With mClasseBD = 1, the index tablespace goes inside the parentheses after the key,
            ' and the table tablespace goes after the closing parenthesis. Otherwise only the
            ' parenthesis is closed.
            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                ' Without tablespaces, the statement ends with the key's own ")" followed directly
                ' by this one, which closes the column list opened after the table name.
                DefTable = DefTable & ")"
            End If

            ' Pushing 3 returns control to AssertResume3, after which the PARAMCALC probe runs
            ' whether or not this table was created.
            stk.Push(3)
            GoTo ExecutaComando
        End If
AssertResume3:

        ' Unlike the other steps, this one probes the column with a query instead of
        ' fSeJaExisteColuna.
        DefTable = "SELECT * FROM PARAMCALC"
        DefTable = DefTable & " WHERE pclESDtAcordo Is Not Null"

        ' The probe is run directly through mHdlADO rather than through ExecutaComando. It is
        ' therefore not passed to AtualizaPostgres and does not count toward progress.
        FldAdo = mHdlADO.Execute(DefTable, , 0)

        ' EOF means no row has a non-null pclESDtAcordo, and an empty PARAMCALC also gives EOF. In
        ' both cases the ALTER is built. DefTable now holds the SELECT, so an error in the query
        ' shows that text in TratarErro.
        If FldAdo.EOF Then

            sTabela = "Alterando PARAMCALC"

            ' The only ALTER in this function that places sAlt between the table name and sAP,
            ' where every other ALTER uses sInc.
            DefTable = "ALTER TABLE PARAMCALC" & sAlt & sAP

            ' Single column with last argument 2, closed by sFP in the next statement.
            DefTable = DefTable & "pclESDtAcordo " & fTpDado(8, 0, False, 2)

            DefTable = DefTable & sFP

            stk.Push(4)
            GoTo ExecutaComando
        End If

AssertResume4:

        ' Detected by table name, like PES_SOLICITACAO_MOVIMENTO.
        If Not fSeJaExisteTabela("SINDICATO_DIAS_EXCL_FCOLET") Then

            sTabela = "Criando SINDICATO_DIAS_EXCL_FCOLET"

            DefTable = "CREATE " & mTableComplemento & " TABLE SINDICATO_DIAS_EXCL_FCOLET "
            DefTable = DefTable & "("

            ' Both columns of this table are key columns, so both pass True and both appear in the
            ' key below.
            DefTable = DefTable & "sdeCodSindicato " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "sdeDiaExcluido " & fTpDado(8, 0, True, 0)

            DefTable = DefTable & "CONSTRAINT PK_SINDDEXCLFCO "
            ' The trailing space before the tablespace clause or the closing ")" is only extra
            ' whitespace.
            DefTable = DefTable & "PRIMARY KEY(sdeCodSindicato, sdeDiaExcluido) "
            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(5)
            GoTo ExecutaComando
        End If

AssertResume5:

        If Not fSeJaExisteTabela("LCTO_CONTABIL_PROJ_ATIV") Then

            sTabela = "Criando LCTO_CONTABIL_PROJ_ATIV"

            ' Here the "(" sits on the same line as the table name. It is still the first "(" in
            ' the statement, which ExecutaComando's name extraction relies on.
            DefTable = "CREATE " & mTableComplemento & " TABLE LCTO_CONTABIL_PROJ_ATIV ("

            DefTable = DefTable & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "lctDataCompet " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
            DefTable = DefTable & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "lctNatureza " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "lctCodContabDebito " & fTpDado(10, 17, False, 0)
            ' The key columns are not contiguous. Besides the first five, lctCentroCustoDebito,
            ' lctCentroCustoCredito and lctChvIdentificacao also pass True, which gives eight True
            ' flags for the eight names in the key below.
            DefTable = DefTable & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "lctCodContabCredito " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "lctValorLancamento " & fTpDado(7, 0, False, 0)
            DefTable = DefTable & "lctDescrHistorico " & fTpDado(10, 130, False, 0)
            DefTable = DefTable & "lctDescrComplHist " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & "lctChvIdentificacao " & fTpDado(10, 250, True, 0)
            DefTable = DefTable & "lctNroFilial " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "lctCodMaoObra " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & "lctClasseFinanceira " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctTime " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctCode_E " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctCode_F " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctProjeto " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctPatrimonioAfetacao " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctCode_I " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctCode_J " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "lctAtividadeProjeto " & fTpDado(10, 17, False, 0)

            DefTable = DefTable & "Constraint PK_LCCTBPRJATV "
            ' The names in this list must match the columns flagged True. Adding a key column
            ' means changing both its flag and this list.
            DefTable = DefTable & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito,lctChvIdentificacao)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(6)
            GoTo ExecutaComando
        End If
AssertResume6:

        If Not fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV") Then

            sTabela = "Criando CONTABIL_TRAB_PROJ_ATIV"

            DefTable = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV ("

            ' The ten columns flagged True come first, and they match the ten names in the key
            ' below in the same order.
            DefTable = DefTable & "cttCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "cttNroFilial " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "cttCodCentroCusto " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "cttCodLotacao " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "cttCodProjeto " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "cttCodAtividade " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "cttCodPessoa " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "cttCodGrupo " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "cttCodSubGrupo " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "cttCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "cttValor " & fTpDado(7, 0, False, 0)
            DefTable = DefTable & "cttTipoSalar " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "cttCodReceb " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "cttTipoPessoa " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & "cttCodMaoObra " & fTpDado(10, 2, False, 0)

            ' The only column in this function whose first argument 7 comes with a nonzero second
            ' argument. lctValorLancamento, cttValor and etiPercentual pass 7 with 0.
            DefTable = DefTable & "cttRefer " & fTpDado(7, 7, False, 0)
            DefTable = DefTable & "cttCodTime " & fTpDado(10, 17, False, 0)

            DefTable = DefTable & "Constraint PK_CTBTRPRATV "
            DefTable = DefTable & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodGrupo,cttCodSubGrupo,cttCodContaEstrutMestra)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(7)
            GoTo ExecutaComando
        End If
AssertResume7:

        ' Single-column ALTER on CES_QL_VAGA_OCUPACAO. Unlike step 2, it passes 4 as the last
        ' argument; both forms appear among the single-column ALTERs.
        If Not fSeJaExisteColuna("CES_QL_VAGA_OCUPACAO", "NroRequisicao") Then

            sTabela = "Alterando CES_QL_VAGA_OCUPACAO"

            DefTable = "ALTER TABLE CES_QL_VAGA_OCUPACAO" & sInc & sAP

            DefTable = DefTable & "NroRequisicao " & fTpDado(4, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(8)
            GoTo ExecutaComando
        End If
' From here to step 17, the AVD_ tables are detected by their first key column rather than by
' fSeJaExisteTabela. A table of the same name that lacks that column would still get a CREATE.
AssertResume8:

        ' Avaliação de Clima
        If Not fSeJaExisteColuna("AVD_AVALCLIMA_FICHADET", "efdCodFicha") Then

            sTabela = "Criando AVD_AVALCLIMA_FICHADET"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_FICHADET ("

            ' efdCodFicha is the column the check above looks for, so renaming it here would make
            ' every later run try this CREATE again.
            DefTable = DefTable & "efdCodFicha " & fTpDado(10, 8, True, 0)
            DefTable = DefTable & "efdCodQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMFD "
            DefTable = DefTable & "Primary Key(efdCodFicha,efdCodQuestao)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(9)
            GoTo ExecutaComando
        End If
AssertResume9:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_FICHAHDR", "efhCodFicha") Then

            sTabela = "Criando AVD_AVALCLIMA_FICHAHDR"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_FICHAHDR ("

            ' efhCodFicha is both the detection column and the only key column of this table.
            DefTable = DefTable & "efhCodFicha " & fTpDado(10, 8, True, 0)
            DefTable = DefTable & "efhDenominacao " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & "efhHabilitado " & fTpDado(3, 0, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMFH "
            DefTable = DefTable & "Primary Key(efhCodFicha)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(10)
            GoTo ExecutaComando
        End If
AssertResume10:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_INDIV", "einCodEmpresa") Then

            sTabela = "Criando AVD_AVALCLIMA_INDIV"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_INDIV ("

            ' einCodEmpresa is the detection column. The key spans the first six columns, all
            ' flagged True, and the remaining eleven pass False.
            DefTable = DefTable & "einCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "einPesquisa " & fTpDado(10, 50, True, 0)
            DefTable = DefTable & "einCodAvalClima " & fTpDado(10, 10, True, 0)
            DefTable = DefTable & "einCodFicha " & fTpDado(10, 8, True, 0)
            DefTable = DefTable & "einNroFicha " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "einCodQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "einColunaResposta " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "einNroFilial " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "einCodLotacao " & fTpDado(10, 17, False, 0)
            DefTable = DefTable & "einCodCargo " & fTpDado(10, 8, False, 0)
            DefTable = DefTable & "einTipoPessoa " & fTpDado(10, 2, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMINDI "
            DefTable = DefTable & "Primary Key(einCodEmpresa,einPesquisa,einCodAvalClima,einCodFicha,einNroFicha,einCodQuestao)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(11)
            GoTo ExecutaComando
        End If
AssertResume11:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_QUESTAO", "eqsCodQuestao") Then

            sTabela = "Criando AVD_AVALCLIMA_QUESTAO"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_QUESTAO ("

            ' eqsCodQuestao is both the marker column and the only key.
            DefTable = DefTable & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "eqsTexto " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
            DefTable = DefTable & "eqsTexto1 " & fTpDado(10, 250, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMQST "
            DefTable = DefTable & "Primary Key(eqsCodQuestao)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(12)
            GoTo ExecutaComando
        End If
AssertResume12:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_TABIMP", "etiNroEstacao") Then

            sTabela = "Criando AVD_AVALCLIMA_TABIMP"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_TABIMP ("

            ' etiNroEstacao is the detection column and the first of ten key columns.
            DefTable = DefTable & "etiNroEstacao " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
            ' Non-key columns sit between key columns here. etiTipoQuebraRelatorio and
            ' etiTipoQuebraLotacao pass False, and the ten True flags still match the ten names in
            ' the key below.
            DefTable = DefTable & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etiNroFilial " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etiCodLotacao " & fTpDado(10, 17, True, 0)
            DefTable = DefTable & "etiPesquisa " & fTpDado(10, 50, True, 0)
            DefTable = DefTable & "etiCompetencia " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "etiTipo " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etiNroQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etiCodQuestao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etiTituloColuna " & fTpDado(10, 80, False, 0)
            DefTable = DefTable & "etiFreqResposta " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etiPercentual " & fTpDado(7, 0, False, 0)
            DefTable = DefTable & "etiTotalRespostas " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
            DefTable = DefTable & "etiNroOrdem " & fTpDado(3, 0, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMIMPR "
            DefTable = DefTable & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiPesquisa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(13)
            GoTo ExecutaComando
        End If
AssertResume13:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_TPQUESTAO", "etqTipoQuestao") Then

            sTabela = "Criando AVD_AVALCLIMA_TPQUESTAO"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_TPQUESTAO ("

            ' etqTipoQuestao serves as both the marker and the only key column.
            DefTable = DefTable & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etqDenominacao " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & "etqTipoResposta " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "etqNroColunas " & fTpDado(3, 0, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMTPQS "
            DefTable = DefTable & "Primary Key(etqTipoQuestao)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(14)
            GoTo ExecutaComando
        End If
AssertResume14:

        If Not fSeJaExisteColuna("AVD_QUESTAOAVAL_GRUPO", "egrCodGrupo") Then

            sTabela = "Criando AVD_QUESTAOAVAL_GRUPO"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_QUESTAOAVAL_GRUPO ("

            ' Two columns with a one-column key. egrCodGrupo is also the detection column.
            DefTable = DefTable & "egrCodGrupo " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "egrDenominacao " & fTpDado(10, 70, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMQGR "
            DefTable = DefTable & "Primary Key(egrCodGrupo)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(15)
            GoTo ExecutaComando
        End If
AssertResume15:

        If Not fSeJaExisteColuna("AVD_TPQUESTAOAVAL_TITCOL", "etcTipoQuestao") Then

            sTabela = "Criando AVD_TPQUESTAOAVAL_TITCOL"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_TPQUESTAOAVAL_TITCOL ("

            ' A two-column key on etcTipoQuestao and etcNroOrdem. The first of the two is the
            ' detection column.
            DefTable = DefTable & "etcTipoQuestao " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etcNroOrdem " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "etcTituloColuna " & fTpDado(10, 80, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMTPQT "
            DefTable = DefTable & "Primary Key(etcTipoQuestao,etcNroOrdem)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(16)
            GoTo ExecutaComando
        End If
AssertResume16:

        If Not fSeJaExisteColuna("AVD_AVALCLIMA_CONTROLE", "CodEmpresa") Then

            sTabela = "Criando AVD_AVALCLIMA_CONTROLE"

            DefTable = "CREATE " & mTableComplemento & " TABLE AVD_AVALCLIMA_CONTROLE ("

            ' DenPesquisa sits between the key columns CodPesquisa and CodFicha and passes False,
            ' and the key below leaves it out.
            DefTable = DefTable & "CodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "CodPesquisa " & fTpDado(10, 10, True, 0)
            DefTable = DefTable & "DenPesquisa " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & "CodFicha " & fTpDado(10, 8, True, 0)
            DefTable = DefTable & "Situacao " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "Habilitado " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "DataRegistro " & fTpDado(8, 0, False, 0)

            DefTable = DefTable & "Constraint PK_AVALCLIMCT "
            DefTable = DefTable & "Primary Key(CodEmpresa,CodPesquisa,CodFicha)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(17)
            GoTo ExecutaComando
        End If
AssertResume17:

        ' recreate holds what CR_SetProgresso returned at the start. Only when it is True does
        ' this run delete and rewrite the SIS_CONTROLE_SERVICO row. When it is False, the jump
        ' below skips both the DELETE and the INSERT.
        If recreate Then
            ' Deleting first keeps a single row for this Versao and NroServico when the update is
            ' run again. sTabela is not changed for this step or the INSERT, so progress and error
            ' messages still show the label of the last table step.
            DefTable = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 632"
            ' Step 18 is pushed only on the recreate path, so Case 18 in RetornaGoSub is reached
            ' only when recreate is True.
            stk.Push(18)
            GoTo ExecutaComando
        Else
            GoTo AssertResume19
        End If
' Reached only from RetornaGoSub after the DELETE. The Else branch above jumps past this label and
' past the INSERT.
AssertResume18:

        ' With no column list, the values fill the table's columns in order. The first two match
        ' the Versao and NroServico used by the DELETE above.
        DefTable = "INSERT INTO SIS_CONTROLE_SERVICO"
        DefTable = DefTable & " VALUES "
        DefTable = DefTable & "("
        DefTable = DefTable & "'7770'"
        ' The number is concatenated without quotes, so it is sent as a numeric literal, while the
        ' first value is quoted text.
        DefTable = DefTable & "," & 632
        ' Today is formatted in day/month/year order before CR_fFormatDataEdit receives it along
        ' with mClasseBD. The DB_VERSAO insert builds its date the same way.
        DefTable = DefTable & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        DefTable = DefTable & ")"

        ' Like step 18, step 19 is pushed only on the recreate path, because this INSERT lies
        ' between AssertResume18 and AssertResume19.
        stk.Push(19)
        GoTo ExecutaComando
' Both the recreate path, after the INSERT returns, and the Else branch above arrive here, so the
' remaining steps run either way.
AssertResume19:

        ' TIPOSERV is detected through its key column cadCodDetAssunto rather than by
        ' fSeJaExisteTabela.
        If Not fSeJaExisteColuna("TIPOSERV", "cadCodDetAssunto") Then

            sTabela = "Criando TIPOSERV"

            DefTable = "CREATE " & mTableComplemento & " TABLE TIPOSERV ("

            DefTable = DefTable & "cadCodDetAssunto " & fTpDado(10, 2, True, 0)
            DefTable = DefTable & "cadDenominacao " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & "Constraint PK_TIPOSERV "
            DefTable = DefTable & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(20)
            GoTo ExecutaComando
        End If
AssertResume20:

        ' The six pca columns are added as one ALTER, and only pcaPossuiCarro is checked. With
        ' that column present, the other five are never added by this step.
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaPossuiCarro") Then

            sTabela = "Alterando PESSOA_CANDIDATO"

            DefTable = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP

            ' Five columns pass 3 and the last one, pcaHabRegulMoto, passes 4, following the
            ' multi-column rule.
            DefTable = DefTable & "pcaPossuiCarro " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pcaPossuiMoto " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pcaExerceAtivCarro " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pcaExerceAtivMoto " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pcaHabRegulCarro " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pcaHabRegulMoto " & fTpDado(3, 0, False, 4)


            DefTable = DefTable & sFP

            stk.Push(21)
            GoTo ExecutaComando
        End If
AssertResume21:

        ' EXAME_MEDICO, SAU_LOT_CARGO_EXAME and SAU_EXAME_INDIV each get three columns with the
        ' same argument pattern. Each is a separate step, so any one table can already have them
        ' while the others do not.
        If Not fSeJaExisteColuna("EXAME_MEDICO", "exmExmMedCplMenor18") Then

            sTabela = "Alterando EXAME_MEDICO"

            DefTable = "ALTER TABLE EXAME_MEDICO" & sInc & sAP

            DefTable = DefTable & "exmExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "exmExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "exmExmMedCplMaior45 " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(22)
            GoTo ExecutaComando
        End If
AssertResume22:

        ' Same three-column pattern as EXAME_MEDICO, detected by its own first column.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_EXAME", "sleExmMedCplMenor18") Then

            sTabela = "Alterando SAU_LOT_CARGO_EXAME"

            DefTable = "ALTER TABLE SAU_LOT_CARGO_EXAME" & sInc & sAP

            DefTable = DefTable & "sleExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "sleExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "sleExmMedCplMaior45 " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(23)
            GoTo ExecutaComando
        End If
AssertResume23:

        ' Third table of the group. It is checked independently of the previous two.
        If Not fSeJaExisteColuna("SAU_EXAME_INDIV", "seiExmMedCplMenor18") Then

            sTabela = "Alterando SAU_EXAME_INDIV"

            DefTable = "ALTER TABLE SAU_EXAME_INDIV" & sInc & sAP

            DefTable = DefTable & "seiExmMedCplMenor18 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "seiExmMedCpl18a45 " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "seiExmMedCplMaior45 " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(24)
            GoTo ExecutaComando
        End If
AssertResume24:

        ' Detected by table name. The key is the single column Codigo.
        If Not fSeJaExisteTabela("SIS_CONFIG_B1") Then

            sTabela = "Criando SIS_CONFIG_B1"

            DefTable = "CREATE " & mTableComplemento & " TABLE SIS_CONFIG_B1 ("

            ' The leading spaces on some column names here are only extra whitespace between
            ' definitions and do not change the statement.
            DefTable = DefTable & " Codigo " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & " Server " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " UserName " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " Password " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " CompanyDB " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " DbServerType " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & " DbUserName " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " DbPassword " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " LicenseServer " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " Port " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & "LicenseServerPort " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & "SLDServer " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & "SLDServerPort " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " CONSTRAINT PK_SIS_B1 "
            DefTable = DefTable & " PRIMARY KEY(Codigo) "


            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(25)
            GoTo ExecutaComando
        End If
AssertResume25:

        ' Two columns are added together, and only UsuarioAprovador01 is checked.
        If Not fSeJaExisteColuna("RGL_LOG_APROVACAO", "UsuarioAprovador01") Then

            sTabela = "Alterando RGL_LOG_APROVACAO"

            DefTable = "ALTER TABLE RGL_LOG_APROVACAO" & sInc & sAP

            DefTable = DefTable & "UsuarioAprovador01 " & fTpDado(10, 15, False, 3)
            DefTable = DefTable & "UsuarioAprovador02 " & fTpDado(10, 15, False, 4)

            DefTable = DefTable & sFP

            stk.Push(26)
            GoTo ExecutaComando
        End If
AssertResume26:


        ' Detected by table name. Its key mixes text and numeric columns.
        If Not fSeJaExisteTabela("REMAG_TRAB_RATEIO") Then

            sTabela = "Criando REMAG_TRAB_RATEIO"

            DefTable = "CREATE " & mTableComplemento & " TABLE REMAG_TRAB_RATEIO "
            DefTable = DefTable & "("

            DefTable = DefTable & "rmtCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "rmtCodPessoa " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "rmtTpInscrEmpr " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "rmtNroFilial " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & "rmtInscrEmpr " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & "rmtTpInscrTom " & fTpDado(3, 0, False, 0)
            ' rmtInscrTom is the fourth key column. It is flagged True although it comes after
            ' non-key columns, and the key below names it last.
            DefTable = DefTable & "rmtInscrTom " & fTpDado(10, 20, True, 0)
            DefTable = DefTable & "rmtInscrColab " & fTpDado(10, 15, False, 0)
            DefTable = DefTable & "rmtDtAdmissao " & fTpDado(8, 0, False, 0)

            DefTable = DefTable & "rmtCodGrps " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & "rmtReserva " & fTpDado(10, 30, False, 0)

            DefTable = DefTable & "CONSTRAINT PK_REMTRBRAT "
            DefTable = DefTable & "PRIMARY KEY(rmtCodEmpresa, rmtCodPessoa, rmtNroFilial, rmtInscrTom) "


            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(27)
            GoTo ExecutaComando
        End If
AssertResume27:


        If Not fSeJaExisteTabela("REMAG_TRAB_LOTAC") Then

            sTabela = "Criando REMAG_TRAB_LOTAC"

            DefTable = "CREATE " & mTableComplemento & " TABLE REMAG_TRAB_LOTAC "
            DefTable = DefTable & "("

            DefTable = DefTable & "rtlCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & "rtlCodPessoa " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "rtlNroFilial " & fTpDado(3, 0, True, 0)

            DefTable = DefTable & "rtlCodLotacao " & fTpDado(10, 20, True, 0)
            ' In this table rtlInscrTom is not a key column and passes False, while rtlCodLotacao
            ' fills the fourth key position.
            DefTable = DefTable & "rtlInscrTom " & fTpDado(10, 20, False, 0)


            DefTable = DefTable & "CONSTRAINT PK_REMTRBLOT "
            DefTable = DefTable & "PRIMARY KEY(rtlCodEmpresa, rtlCodPessoa, rtlNroFilial, rtlCodLotacao) "


            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(28)
            GoTo ExecutaComando
        End If
AssertResume28:

        ' CAD_END_BAIRRO, CAD_END_LOCALIDADE and CAD_END_LOGRADOURO are separate steps, each with
        ' a one-column numeric key.
        If Not fSeJaExisteTabela("CAD_END_BAIRRO") Then

            sTabela = "Criando CAD_END_BAIRRO"

            DefTable = "CREATE " & mTableComplemento & " TABLE CAD_END_BAIRRO "
            DefTable = DefTable & "("

            DefTable = DefTable & "BAI_NU " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "UFE_SG " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & "LOC_NU " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "BAI_NO " & fTpDado(10, 100, False, 0)
            DefTable = DefTable & "BAI_NO_ABREV " & fTpDado(10, 100, False, 0)

            DefTable = DefTable & "CONSTRAINT PK_CADBAIRRO "
            DefTable = DefTable & "PRIMARY KEY(BAI_NU) "

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(29)
            GoTo ExecutaComando
        End If
AssertResume29:

        ' Detected by table name, with LOC_NU as the only key.
        If Not fSeJaExisteTabela("CAD_END_LOCALIDADE") Then

            sTabela = "Criando CAD_END_LOCALIDADE"

            DefTable = "CREATE " & mTableComplemento & " TABLE CAD_END_LOCALIDADE "
            DefTable = DefTable & "("

            DefTable = DefTable & "LOC_NU " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "UFE_SG " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & "LOC_NO " & fTpDado(10, 100, False, 0)
            DefTable = DefTable & "CEP " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & "LOC_IN_SIT " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "LOC_IN_TIPO_LOC " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "LOC_NU_SUB " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "LOC_NO_ABREV " & fTpDado(10, 100, False, 0)
            DefTable = DefTable & "MUN_NU " & fTpDado(10, 20, False, 0)

            DefTable = DefTable & "CONSTRAINT PK_CADLOCALIDADE "
            DefTable = DefTable & "PRIMARY KEY(LOC_NU) "

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(30)
            GoTo ExecutaComando
        End If
AssertResume30:

        If Not fSeJaExisteTabela("CAD_END_LOGRADOURO") Then

            sTabela = "Criando CAD_END_LOGRADOURO"

            DefTable = "CREATE " & mTableComplemento & " TABLE CAD_END_LOGRADOURO "
            DefTable = DefTable & "("

            DefTable = DefTable & "LOG_NU " & fTpDado(4, 0, True, 0)
            DefTable = DefTable & "UFE_SG " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & "LOC_NU " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "BAI_NU_INI " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "BAI_NU_FIM " & fTpDado(4, 0, False, 0)
            DefTable = DefTable & "LOG_NO " & fTpDado(10, 100, False, 0)
            DefTable = DefTable & "LOG_COMPLEMENTO " & fTpDado(10, 100, False, 0)
            ' This CEP column is the one the PK_CEP index at step 32 is built on, so it has to
            ' stay in this CREATE.
            DefTable = DefTable & "CEP " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & "TLO_TX " & fTpDado(10, 100, False, 0)
            DefTable = DefTable & "LOG_STA_TLO " & fTpDado(10, 1, False, 0)
            DefTable = DefTable & "LOG_NO_ABREV " & fTpDado(10, 100, False, 0)

            DefTable = DefTable & "CONSTRAINT PK_LOGRADOURO "
            DefTable = DefTable & "PRIMARY KEY(LOG_NU) "

            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            ' Pushing 31 returns control to AssertResume31, which is followed directly by the
            ' index statement.
            stk.Push(31)
            GoTo ExecutaComando
        Else
            ' When CAD_END_LOGRADOURO already exists, this jump also skips the index. PK_CEP is
            ' therefore created only in the same run that creates the table.
            GoTo AssertResume32
        End If
AssertResume31:

        ' Runs right after the CREATE returns, because the index needs the table and its CEP
        ' column. sTabela still holds the CAD_END_LOGRADOURO label for this step.
        DefTable = "CREATE INDEX "
        ' Although named PK_CEP, this is a plain CREATE INDEX on CEP, separate from the
        ' PK_LOGRADOURO key.
        DefTable = DefTable & "PK_CEP"
        DefTable = DefTable & " ON CAD_END_LOGRADOURO(CEP)"

        If mClasseBD = 1 Then
            ' With mClasseBD = 1 the index is placed in gsTSINDEX. Otherwise no tablespace clause
            ' is added.
            DefTable = DefTable & " TABLESPACE " & gsTSINDEX
        End If

        ' Step 32 is reached only through the CREATE path. Its Case returns to AssertResume32, the
        ' same label the Else branch jumps to.
        stk.Push(32)
        GoTo ExecutaComando
AssertResume32:


        ' Single column with last argument 4, detected by the same column it adds.
        If Not fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "TempoIndeterminado") Then

            sTabela = "Alterando WEB_AVALDESEMP_PARAMETRO"

            DefTable = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP

            DefTable = DefTable & "TempoIndeterminado " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(33)
            GoTo ExecutaComando
        End If
AssertResume33:

        ' Two columns are checked through pffCAGEDSegDesemprego only. sTabela repeats the label of
        ' step 1, so progress and error messages show the same text for both PESSOA_FIS_FUNC
        ' steps.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffCAGEDSegDesemprego") Then

            sTabela = "Alterando PESSOA_FIS_FUNC"

            DefTable = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP

            DefTable = DefTable & "pffCAGEDSegDesemprego " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pffCAGEDDtRegistro " & fTpDado(8, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(34)
            GoTo ExecutaComando
        End If
AssertResume34:


        ' Three columns are added together. Only pfiMobilityId is checked, and the two date
        ' columns follow it with 3 and then 4.
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiMobilityId") Then

            sTabela = "Alterando PESSOA_FISICA"

            DefTable = "ALTER TABLE PESSOA_FISICA" & sInc & sAP

            DefTable = DefTable & "pfiMobilityId " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pfiMobilityInicio " & fTpDado(8, 0, False, 3)
            DefTable = DefTable & "pfiMobilityFinal " & fTpDado(8, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(35)
            GoTo ExecutaComando
        End If
AssertResume35:


        ' PESSOA_FUNC gets columns from steps 36, 39 and 40. This step adds four columns, detected
        ' by pfuExpCodBancoPgto, and all three steps use the same sTabela label.
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuExpCodBancoPgto") Then

            sTabela = "Alterando PESSOA_FUNC"

            DefTable = "ALTER TABLE PESSOA_FUNC" & sInc & sAP

            DefTable = DefTable & "pfuExpCodBancoPgto " & fTpDado(10, 8, False, 3)
            DefTable = DefTable & "pfuExpNroDigCCorrente " & fTpDado(10, 20, False, 3)
            DefTable = DefTable & "pfuMandTimeRep " & fTpDado(3, 0, False, 3)
            DefTable = DefTable & "pfuBranch " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(36)
            GoTo ExecutaComando
        End If
AssertResume36:

        ' Detected by table name. The key pairs brhCodEmpresa with brhCodBranch.
        If Not fSeJaExisteTabela("CAD_BRANCH") Then

            sTabela = "Criando CAD_BRANCH"

            DefTable = "CREATE " & mTableComplemento & " TABLE CAD_BRANCH ("

            DefTable = DefTable & " brhCodEmpresa " & fTpDado(10, 3, True, 0)
            DefTable = DefTable & " brhCodBranch " & fTpDado(3, 0, True, 0)
            DefTable = DefTable & " brhDescricao " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & " brhEndRua " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & " brhEndNumero " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & " brhEndComplem " & fTpDado(10, 30, False, 0)
            DefTable = DefTable & " brhEndBairro " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & " brhEndCidade " & fTpDado(10, 70, False, 0)
            DefTable = DefTable & " brhEndEstado " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & " brhEndCEP " & fTpDado(10, 8, False, 0)
            DefTable = DefTable & " brhTelefone " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & " brhRamal " & fTpDado(10, 10, False, 0)
            DefTable = DefTable & " brhFax " & fTpDado(10, 20, False, 0)
            DefTable = DefTable & " brhHabilitado " & fTpDado(3, 0, False, 0)
            DefTable = DefTable & " brhCodTipoLogradouro " & fTpDado(10, 2, False, 0)
            DefTable = DefTable & " brhTipoLogradouro " & fTpDado(10, 20, False, 0)

            DefTable = DefTable & " CONSTRAINT PK_CADBRANCH "
            DefTable = DefTable & " PRIMARY KEY(brhCodEmpresa, brhCodBranch) "


            If mClasseBD = 1 Then
                DefTable = DefTable & " USING INDEX TABLESPACE " & gsTSINDEX
                DefTable = DefTable & ") TABLESPACE " & gsTSDADOS
            Else
                DefTable = DefTable & ")"
            End If

            stk.Push(37)
            GoTo ExecutaComando
        End If
AssertResume37:

        ' Single column, last argument 4, detected by the column it adds.
        If Not fSeJaExisteColuna("CES_CARGO", "IdSecretaria") Then

            sTabela = "Alterando CES_CARGO"

            DefTable = "ALTER TABLE CES_CARGO" & sInc & sAP
            DefTable = DefTable & "IdSecretaria " & fTpDado(3, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(38)
            GoTo ExecutaComando
        End If
AssertResume38:

        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria1") Then

            sTabela = "Alterando PESSOA_FUNC"

            DefTable = "ALTER TABLE PESSOA_FUNC" & sInc & sAP

            ' One column per step, so the pfuCodSecretaria1 step uses the single-column form with
            ' 4.
            DefTable = DefTable & "pfuCodSecretaria1 " & fTpDado(4, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(39)
            GoTo ExecutaComando
        End If
' pfuCodSecretaria1 and pfuCodSecretaria2 are checked separately, so either one can be added
' without the other.
AssertResume39:

        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodSecretaria2") Then

            sTabela = "Alterando PESSOA_FUNC"

            DefTable = "ALTER TABLE PESSOA_FUNC" & sInc & sAP

            ' Same single-column form as step 39, for the second column.
            DefTable = DefTable & "pfuCodSecretaria2 " & fTpDado(4, 0, False, 4)

            DefTable = DefTable & sFP

            stk.Push(40)
            GoTo ExecutaComando
        End If
AssertResume40:


        ' Setting sTabela here labels both DB_VERSAO statements in progress and error messages.
        sTabela = "Alterando DB_VERSAO"
        ' Deleting before inserting leaves one '7770SP19' row however many times the update runs.
        DefTable = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP19'"

        ' The DB_VERSAO DELETE and INSERT run on every pass, unlike the SIS_CONTROLE_SERVICO pair,
        ' which depends on recreate.
        stk.Push(41)
        GoTo ExecutaComando
AssertResume41:

        ' No column list is given, so the two values fill DB_VERSAO's columns in table order.
        DefTable = "INSERT INTO DB_VERSAO VALUES("

        ' The version literal here must stay identical to the one in the DELETE's WHERE clause, or
        ' a rerun would add a second row instead of replacing the first.
        DefTable = DefTable & "'7770SP19'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"


        stk.Push(42)
        GoTo ExecutaComando
' After step 42 returns, control falls through into the end block. No jump leads back into the
' step list.
AssertResume42:

        ' Sets the bar to 100 whatever iTotalProc reached. With only 3 commands run, it jumps from
        ' 6 straight to 100.
        recreate = oProg.CR_SetProgresso("Setando Versão", 100)
        ' Set only on this path, after the last INSERT. The error path stores sMsgErro instead
        ' before reaching AssertFim.
        fSvcPack19 = ""

' The normal end and a declined error both pass here, so CR_Termina runs in either case.
AssertFim:
        ' Called on both ending paths. The early tablespace exit calls it on its own, since it
        ' never reaches this label.
        oProg.CR_Termina()
        ' Exit Function stops control from falling into TratarErro and ExecutaComando below, which
        ' would otherwise run DefTable again with nothing pushed.
        Exit Function
' Answering Yes resumes at the statement after the one that failed. When mHdlADO.Execute fails,
' that is the next line in ExecutaComando, so the failed step is still counted for progress and
' control reaches the next step through RetornaGoSub. Answering No returns the message and goes to
' AssertFim, and the remaining steps do not run.
TratarErro:

        ' The message reads "(number)-description", followed by the step label from sTabela and
        ' the full statement that failed.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description
        ' When a check such as fSeJaExisteColuna raises before a step body runs, both sTabela and
        ' DefTable still hold the previous step's values, and those are the values shown here.
        sMsgErro = sMsgErro & vbNewLine & "Processo: " & sTabela & vbNewLine & DefTable
        ' A Yes answer continues the update. Any other answer falls to the lines below and stops
        ' it.
        If VB6Methods.MsgBox6(sMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        ' A non-empty return value tells the caller the update stopped. The success path sets "".
        fSvcPack19 = sMsgErro

        ' Resume, unlike GoTo, leaves error-handling mode and clears Err, so the On Error handler
        ' is armed again while AssertFim runs.
        Resume AssertFim

' Reached only by a GoTo that follows a Push. Entering without a pushed number would make
' RetornaGoSub raise error 3.
ExecutaComando:

        ' Receives every statement before mHdlADO runs it, including the DELETEs and INSERTs on
        ' the control tables.
        AtualizaPostgres(DefTable)

        ' An error here goes to TratarErro. A Yes answer resumes at the mClasseBD check below, so
        ' the rest of ExecutaComando still runs for the failed statement.
        mHdlADO.Execute(DefTable)

        ' Only CREATE TABLE statements match this search. The ALTERs, the index, and the DELETEs
        ' and INSERTs on the control tables pass by without it.
        If mClasseBD = 0 Then
            ' InStr returns 0 for the ALTER, index, DELETE and INSERT texts, and If iPos treats 0
            ' as False.
            iPos = InStr(DefTable, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                ' For example, with the prefix starting at position 1, 14 characters long, and the
                ' first "(" at 28, the Mid below starts at 15 and takes 28 − 1 − 14 = 13
                ' characters, which Trim then reduces to the bare name.
                iPosP = InStr(DefTable, "(")
                ' The name is cut from the end of the CREATE prefix up to the first "(" and then
                ' trimmed. This depends on "(" coming right after the table name.
                sTab = Trim(Mid(DefTable, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosP - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Also called after a CREATE that failed when the user chose to continue, because
                ' Resume Next lands back inside this block.
                sSetPermiteStrNula(sTab)
            End If
        End If

        ' Counts every command that reaches this point, including failed ones the user chose to
        ' continue past. Steps skipped because their object already exists are not counted.
        iTotalProc = iTotalProc + 1

        ' The progress value is iTotalProc × dVlIncr. After the 30th command, for example, the
        ' window shows sTabela at 60.
        iPos = oProg.CR_SetProgresso(sTabela, iTotalProc * dVlIncr)

        ' Processes pending window messages between statements so the progress window keeps
        ' updating.
        VB6Methods.DoEvents6()

' Pops the number pushed by the step that jumped here and returns to that step's label. Raising
' error 3 on an empty stack sends control to TratarErro rather than to any label.
RetornaGoSub:
        If stk.Count = 0 Then Err.Raise(3)
        ' Pop removes the number that the current step pushed, so the stack holds nothing between
        ' steps. Each Case sends control to the label with the same number, which sits right after
        ' that step's End If.
        Select Case stk.Pop()
            Case 1
                GoTo AssertResume1
            Case 2
                GoTo AssertResume2
            Case 3
                GoTo AssertResume3
            Case 4
                GoTo AssertResume4
            Case 5
                GoTo AssertResume5
            Case 6
                GoTo AssertResume6
            Case 7
                GoTo AssertResume7
            Case 8
                GoTo AssertResume8
            Case 9
                GoTo AssertResume9
            Case 10
                GoTo AssertResume10
            Case 11
                GoTo AssertResume11
            Case 12
                GoTo AssertResume12
            Case 13
                GoTo AssertResume13
            Case 14
                GoTo AssertResume14
            Case 15
                GoTo AssertResume15
            Case 16
                GoTo AssertResume16
            Case 17
                GoTo AssertResume17
            ' Pushed only on the recreate path, so this Case is unused when recreate is False.
            Case 18
                GoTo AssertResume18
            ' Also pushed only on the recreate path, after the SIS_CONTROLE_SERVICO INSERT.
            Case 19
                GoTo AssertResume19
            Case 20
                GoTo AssertResume20
            Case 21
                GoTo AssertResume21
            Case 22
                GoTo AssertResume22
            Case 23
                GoTo AssertResume23
            Case 24
                GoTo AssertResume24
            Case 25
                GoTo AssertResume25
            Case 26
                GoTo AssertResume26
            Case 27
                GoTo AssertResume27
            Case 28
                GoTo AssertResume28
            Case 29
                GoTo AssertResume29
            Case 30
                GoTo AssertResume30
            ' Pushed only when CAD_END_LOGRADOURO is created, and it leads straight into the index
            ' statement.
            Case 31
                GoTo AssertResume31
            ' Pushed only by the index statement, which itself runs only after the
            ' CAD_END_LOGRADOURO CREATE.
            Case 32
                GoTo AssertResume32
            Case 33
                GoTo AssertResume33
            Case 34
                GoTo AssertResume34
            Case 35
                GoTo AssertResume35
            Case 36
                GoTo AssertResume36
            Case 37
                GoTo AssertResume37
            Case 38
                GoTo AssertResume38
            Case 39
                GoTo AssertResume39
            Case 40
                GoTo AssertResume40
            Case 41
                GoTo AssertResume41
            ' The last number pushed. Its label leads to the final progress call and the normal
            ' end.
            Case 42
                GoTo AssertResume42
        End Select

    End Function

End Module
