Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Removes every event whose TPAMB is not 1 from the listed reporting tables, together with its
    ''' event control rows, protocol rows and child rows. It then records service 900 in
    ''' SIS_CONTROLE_SERVICO. It returns an empty string on success. It returns the error text if
    ''' the user stops after an error, or a tablespace message if Oracle tablespaces are not
    ''' supplied. Each statement runs on its own, with no transaction in this function.
    ''' </summary>
    Public Function fSvcPack900() As String

        ' oPilha is created here and is not read or written anywhere else in this function's shown
        ' body.
        Dim oPilha As Stack(Of Integer) = New Stack(Of Integer)
        ' Every runtime error below goes to vbErro, where the user chooses whether to go on.
        On Error GoTo vbErro

        ' sSQL always holds the text of the statement built most recently. The error handler
        ' appends it to the message, which makes it the main clue to which step failed.
        Dim sSQL As String = ""
        ' sFP is one of four strings that are passed to InicializaVariaveis once the tablespace
        ' check is done. This function declares them but does not set them itself.
        Dim sFP As String = ""

        ' sNomeProcesso names the current step for error messages. It is set before the tablespace
        ' dialog and again at the start of each table pass, so a failure during a pass is reported
        ' under that pass's parent table.
        Dim sNomeProcesso As String = ""
        ' sMensagem is only filled in the error handler. It becomes the return value when the user
        ' answers No there.
        Dim sMensagem As String = ""

        ' i and iPercent are handed to every Executa call in the same order, together with the
        ' constant 100. Apart from their first assignments below, this function never changes them
        ' in its own code.
        Dim i As Int32
        Dim iPercent As Double
        Dim sAP As String = ""
        ' The same sMensErro variable goes to every Executa call in the function. The function
        ' itself never reads it, and errors reach the caller through vbErro instead.
        Dim sMensErro As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        ' sTabelaPai is joined directly into the text of every statement in a pass. It can only
        ' take one of the fixed names assigned inside the loop, so no outside input reaches the
        ' SQL through it.
        Dim sTabelaPai As String = ""

        ' The progress object configured here is the same one that gets its final update before
        ' the version record and is closed in SaidaDaFuncao. Both flags are set to False, and the
        ' titles are set, before any progress call.
        With CRRotinas.oProg
            ' CR_iAtivaGlobal is switched off before the first CR_SetProgresso call, so the
            ' setting is in place for the whole run.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            ' These titles name this update as 900. That matches the service number written to
            ' SIS_CONTROLE_SERVICO at the end.
            .CR_iTituloJanela = "Atualização 900"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' iPercent starts at 1, so the first progress call below receives 1 * 1 = 1. The final
        ' call, just before the function returns, passes 100 directly.
        iPercent = 1
        ' i starts at zero and is passed to every Executa call in the function.
        i = 0
        ' The "Verificação" step is shown before the tablespace check, so the window already shows
        ' a step if the dialog opens.
        CRRotinas.oProg.CR_SetProgresso("Verificação", iPercent * 1)
        ' DoEvents6 runs once here, after the first progress update and before the possibly modal
        ' tablespace dialog. It is not called again inside the long delete loop.
        VB6Methods.DoEvents6()

        ' Only Oracle needs both tablespace names. The check runs before any delete, so declining
        ' the dialog returns a message and leaves the data untouched.
        If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            ' The step name is set before the dialog is shown. If showing it raises an error, the
            ' message then names this step instead of an empty one.
            sNomeProcesso = "Solicitação Tablespaces"
            ' The dialog is only reached for the Oracle class when at least one of gsTSDADOS and
            ' gsTSINDEX is empty. All other database classes go straight to InicializaVariaveis.
            SPTablespace.Show(1, Nothing)

            ' gfTSStatus is read once the dialog is done. False ends the update with this message.
            If Not CRRotinas.gfTSStatus Then
                ' This non-empty return value tells the caller that nothing was changed. No delete
                ' has run at this point.
                fSvcPack900 = "Tablespaces não informadas!"
                ' The jump skips the whole loop and the version record but still passes through
                ' CR_Termina, so the progress window is closed.
                GoTo SaidaDaFuncao
            End If
        End If

        ' This call comes after the tablespace check. A declined dialog therefore returns before
        ' it runs, and every delete below runs after it.
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' iTabela is the only loop counter. It goes up by one at the end of each pass, whether or
        ' not the parent table exists, so the loop makes exactly 44 passes.
        Dim iTabela As Integer = 1

        ' Numbers run from 1 through 44. A table given a number of 45 or more is never reached
        ' unless this bound is raised.
        Do While iTabela < 45

            ' Reset on every pass so that a number with no table name does not repeat the previous
            ' table's deletes.
            sTabelaPai = ""

            ' Each number names at most one parent table. A parent with child tables also needs an
            ' ElseIf branch below with the same number. Without one, only its event control,
            ' protocol and parent rows are removed.
            If iTabela = 1 Then sTabelaPai = "ESO_ACID_TRABALHO"
            ' Only 29 of the 44 numbers are assigned a table name in this list. Each assignment is
            ' a separate If, so two lines with the same number would leave the later name in
            ' place.
            If iTabela = 2 Then sTabelaPai = "ESO_CAD_TRABALHADOR"
            If iTabela = 3 Then sTabelaPai = "ESO_AFAST_TEMPORARIO"

            ' Number 5 is one of the parents with child tables in the ElseIf chain below. Its four
            ' condition tables are cleared before the parent rows.
            If iTabela = 5 Then sTabelaPai = "ESO_COND_AMB_TRAB"
            If iTabela = 7 Then sTabelaPai = "ESO_EXCLUSAO_EVENTOS"

            If iTabela = 8 Then sTabelaPai = "ESO_MONIT_SAU_TRAB"
            If iTabela = 9 Then sTabelaPai = "ESO_REINTEGRACAO"

            ' Number 10 has a matching ElseIf branch below that holds no statements. It therefore
            ' gets only the shared event control, protocol, temporary table and parent deletes.
            If iTabela = 10 Then sTabelaPai = "ESO_S1000_TAB_EMPREGADOR"
            If iTabela = 11 Then sTabelaPai = "ESO_S1005_TAB_ESTABELECIMENTO"
            If iTabela = 12 Then sTabelaPai = "ESO_S1010_TAB_RUBRICA"
            If iTabela = 13 Then sTabelaPai = "ESO_S1020_TAB_LOTACAO"
            If iTabela = 19 Then sTabelaPai = "ESO_S1070_TAB_PROCESSO"

            ' Numbers 21, 35 and 36 are the three parents whose passes also clear
            ' ESO_S5001_BASETRAB and ESO_S5003_FGTS_TRAB by receipt number.
            If iTabela = 21 Then sTabelaPai = "ESO_S1200_REMUN"
            If iTabela = 22 Then sTabelaPai = "ESO_S1202_RMRPPS"
            If iTabela = 23 Then sTabelaPai = "ESO_S1207_BEN_PREV"
            If iTabela = 24 Then sTabelaPai = "ESO_S1210_PAGTO_REND_TRAB"

            If iTabela = 26 Then sTabelaPai = "ESO_S1260_MENSAL_COM_PRODUCAO"
            If iTabela = 27 Then sTabelaPai = "ESO_S1270_CAD_TRAB_AVUL_NP"
            If iTabela = 28 Then sTabelaPai = "ESO_S1280_INFO_COMPL_PERIODIC"
            If iTabela = 29 Then sTabelaPai = "ESO_S1298_REABERTURA_EVENTO"
            ' Number 30 has only receipt-linked children: ESO_S5011_CSCC and ESO_S5013_FGTS_CONTR.
            ' It has no children linked by generation keys.
            If iTabela = 30 Then sTabelaPai = "ESO_S1299_FECHAMENTO_EVENTO"

            If iTabela = 32 Then sTabelaPai = "ESO_AFAST_CESSAO"

            If iTabela = 35 Then sTabelaPai = "ESO_S2299_REMUN"
            If iTabela = 36 Then sTabelaPai = "ESO_S2399_REMUN"

            If iTabela = 39 Then sTabelaPai = "ESO_CAD_BENEFICIARIO"
            If iTabela = 40 Then sTabelaPai = "ESO_S2410_BENEF_PREVID"
            If iTabela = 41 Then sTabelaPai = "ESO_S2416_BENEF_PREVID"
            If iTabela = 42 Then sTabelaPai = "ESO_S2420_BENEF_PREVID"
            ' Number 44 is the highest number in use, and it is the last value the loop bound
            ' still admits.
            If iTabela = 44 Then sTabelaPai = "ESO_S2418_BENEF_PREVID"


            ' Set before the existence check so that an error message names the table being
            ' processed.
            sNomeProcesso = "Removendo registros de " & sTabelaPai

            ' A parent table that does not exist in this database is skipped whole, children
            ' included. This lets the update run on databases that hold only some of these tables.
            If CRRotinas.fSeJaExisteTabela(sTabelaPai) Then

                ' Every statement in a pass is built into sSQL from an empty string. If one
                ' statement fails, the error message shows only that statement, not text left over
                ' from an earlier one.
                sSQL = ""
                ' Event control rows are matched by IDCHAVE to the parent's IDEVENTO. For
                ' ESO_S1200_REMUN the statement reads "... IDCHAVE IN ( SELECT TabPai.IDEVENTO
                ' FROM ESO_S1200_REMUN TabPai WHERE TabPai.TPAMB <> 1)".
                sSQL = sSQL & "DELETE FROM ESO_EVENTO_CONTROLE WHERE IDCHAVE IN ( "
                ' When the parent has no row with TPAMB other than 1, the subquery returns no
                ' IDEVENTO and the delete removes nothing. The same holds for every later
                ' statement in the pass.
                sSQL = sSQL & "SELECT TabPai.IDEVENTO FROM " & sTabelaPai & " TabPai " & "WHERE TabPai.TPAMB <> 1)"
                ' This is the first statement run in each pass. It reads the parent rows that are
                ' removed at the end of the pass.
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)


                sSQL = ""
                ' A protocol goes as a whole as soon as any one of its linked events in this
                ' parent has TPAMB other than 1. This holds even when the same protocol also
                ' covers production events.
                sSQL = sSQL & "DELETE FROM ESO_PROT_CONT WHERE CodProtControle IN ( "
                ' The protocol codes come from links between ESO_PROT_CONT_EVT and this parent's
                ' non-production events. For example, if event 7 has TPAMB 2 and is linked to
                ' protocol P, then P is removed here, whatever else P covers.
                sSQL = sSQL & "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
                sSQL = sSQL & "INNER JOIN " & sTabelaPai & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
                sSQL = sSQL & "WHERE TabPai.TPAMB <> 1)"
                ' The control row of a protocol goes before its occurrence rows and before its
                ' event links. Only the link delete has to come later, because all of these
                ' statements look up their codes through the links.
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                sSQL = ""
                ' The three occurrence tables use the same protocol-code subquery as
                ' ESO_PROT_CONT. While ESO_PROT_CONT_EVT is left alone, each of them sees the same
                ' set of codes.
                sSQL = sSQL & "DELETE FROM ESO_PROT_CONT_OCR_ENVIO  WHERE CodProtControle IN ("
                sSQL = sSQL & "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
                sSQL = sSQL & "INNER JOIN " & sTabelaPai & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
                sSQL = sSQL & "WHERE TabPai.TPAMB <> 1)"
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                sSQL = ""
                sSQL = sSQL & "DELETE FROM ESO_PROT_CONT_OCR_EVT  WHERE CodProtControle IN ("
                sSQL = sSQL & "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
                sSQL = sSQL & "INNER JOIN " & sTabelaPai & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
                sSQL = sSQL & "WHERE TabPai.TPAMB <> 1)"
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                sSQL = ""
                sSQL = sSQL & "DELETE FROM ESO_PROT_CONT_OCR_PROC WHERE CodProtControle IN ("
                sSQL = sSQL & "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
                sSQL = sSQL & "INNER JOIN " & sTabelaPai & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
                sSQL = sSQL & "WHERE TabPai.TPAMB <> 1)"
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                sSQL = ""
                ' This must stay the last of the protocol deletes. The deletes above find their
                ' protocol codes through ESO_PROT_CONT_EVT, so running this one earlier would
                ' leave them matching nothing. It removes every event link of an affected
                ' protocol, including links to events that are not in this parent table.
                sSQL = sSQL & "DELETE FROM ESO_PROT_CONT_EVT WHERE CodProtControle IN ("
                ' The subquery reads the very table this statement deletes from. The set of codes
                ' is therefore fixed by the link rows as they stand before this delete.
                sSQL = sSQL & "SELECT CodProtControle FROM ESO_PROT_CONT_EVT "
                sSQL = sSQL & "INNER JOIN " & sTabelaPai & " TabPai ON ESO_PROT_CONT_EVT.IDEVENTO = TabPai.IDEVENTO "
                sSQL = sSQL & "WHERE TabPai.TPAMB <> 1)"
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                sSQL = ""
                ' There is no WHERE here, so the whole table is emptied whatever TPAMB holds. It
                ' is emptied again on every pass for each parent table found.
                sSQL = sSQL & "DELETE FROM ESO_TEMP_GRUPO1"
                ' ESO_TEMP_GRUPO1 is cleared before the child deletes of every pass whose parent
                ' table exists. It does not depend on sTabelaPai.
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                'Segue-se abaixo, removendo registros Filhos das repectivas Tabelas Pai, Origem dos eventos---

                If iTabela = 1 Then
                    ' Number 1 clears two child tables. Order among the child deletes does not
                    ' change which rows match, since each one looks only at the parent rows. What
                    ' matters is that all of them run before the parent delete.
                    sSQL = ""
                    ' Child rows are matched to a non-production parent by DataGeracao,
                    ' HoraGeracao and CodEmpresa together. Dropping any of the three from the
                    ' correlation would widen the delete to children of other parents.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_ACID_TRAB_PART_ATINGIDA TabFilho WHERE exists ( "
                    ' EXISTS only checks whether a matching row is there, so the column named
                    ' after SELECT has no effect. For example, a parent row with DataGeracao D,
                    ' HoraGeracao H, CodEmpresa 5 and TPAMB 2 removes a child with D, H and 5, but
                    ' not one with D, H and 6.
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    ' DELETE alias FROM is the T-SQL form. For Oracle, PostgreSQL and Sybase only
                    ' that prefix is rewritten, and the alias still follows the table name, so
                    ' TabFilho stays bound inside the EXISTS subquery. Example: "DELETE FROM
                    ' ESO_ACID_TRAB_PART_ATINGIDA TabFilho WHERE exists ( ...". Any other database
                    ' class receives the statement unchanged.
                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        ' Replace compares the exact text, case included. If the leading "DELETE
                        ' TabFilho FROM" of a statement is ever written differently, nothing is
                        ' replaced and the T-SQL form reaches these engines.
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    ' On the Oracle, PostgreSQL and MariaDB classes the text sent here starts with
                    ' "DELETE FROM" and still carries the TabFilho alias after the table name. On
                    ' every other class it starts with "DELETE TabFilho FROM".
                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' This statement is built to the same pattern as the one before it. Only the
                    ' child table name differs, so the correlation and the rewrite work the same
                    ' way.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_ACID_TRAB_AG_CAUSADOR TabFilho WHERE exists ("
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 2 Then
                    sSQL = ""
                    ' Number 2 has a single child table, the worker's dependants. It is matched on
                    ' the same three generation columns.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_CAD_TRABALHADOR_DEP TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 5 Then

                    sSQL = ""
                    ' Number 5 clears four child tables. Each one is correlated independently with
                    ' the non-production rows of ESO_COND_AMB_TRAB.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_COND_AMB_TRAB_ATIV TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' The extra space before the alias only changes whitespace. The rewrite still
                    ' matches, because it looks only at the leading "DELETE TabFilho FROM".
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_COND_AMB_TRAB_EPI  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_COND_AMB_TRAB_RESP  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_COND_AMB_TRAB_RISCO  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 8 Then

                    sSQL = ""
                    ' Number 8 has one child table, holding exam rows. It is matched on the three
                    ' generation columns.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_MONIT_SAU_TRAB_EXAMES TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 10 Then

                ElseIf iTabela = 21 Then

                    sSQL = ""
                    ' Number 21 clears eight child tables. Six are matched by generation keys,
                    ' then ESO_S5001_BASETRAB and ESO_S5003_FGTS_TRAB are matched by receipt, all
                    ' while the S1200 parent rows are still present.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_OUTR_REM_MV TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_PROC_JUDICIAL TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_REC TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' The item tables are matched to the S1200 parent directly by generation keys,
                    ' not through their receipt rows. They can therefore be cleared before or
                    ' after ESO_S1200_REMUN_REC with the same result.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_REC_ITENS TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_REC_ITENS_PA TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1200_REMUN_REC_PA TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' The S5001 and S5003 rows are tied to the parent by receipt, not by
                    ' generation keys: nrRecArqBase against the parent's nrReciboRetorno. A parent
                    ' whose nrReciboRetorno is NULL matches nothing here.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5001_BASETRAB  TabFilho WHERE exists ( "
                    ' Example: a parent row with TPAMB 2 and nrReciboRetorno R1 removes every
                    ' ESO_S5001_BASETRAB row whose nrRecArqBase is R1. A parent row with TPAMB 1
                    ' and the same receipt removes nothing.
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    ' The rewrite only replaces the exact leading text "DELETE TabFilho FROM". The
                    ' lower-case tabFilho in this correlation is not part of that text and is left
                    ' as it is.
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' ESO_S5003_FGTS_TRAB uses the same receipt correlation as ESO_S5001_BASETRAB.
                    ' Every row whose nrRecArqBase equals a receipt of a non-production S1200
                    ' parent is removed.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5003_FGTS_TRAB  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 22 Then

                    sSQL = ""
                    ' Number 22 clears four child tables of ESO_S1202_RMRPPS. All four are matched
                    ' by generation keys, and none is matched by receipt.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If
                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_ITENS TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_ITENS_PA TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1202_RMRPPS_REC_PA TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 23 Then

                    sSQL = ""
                    ' Number 23 clears four child tables of ESO_S1207_BEN_PREV, all matched by
                    ' generation keys. The last of them ends in _ITENS_P, and the name must be
                    ' kept exactly as written here.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If
                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_ITENS TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_PA TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1207_BEN_PREV_REC_ITENS_P TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 24 Then

                    sSQL = ""
                    ' Number 24 first clears the payment rows by generation keys. It then clears
                    ' ESO_S5002_IRRF by receipt number.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S1210_PAGTO_REND_TRAB_PAG TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    ' ESO_S5002_IRRF is cleared by receipt number, so it has to run while the
                    ' S1210 parent rows are still present.
                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5002_IRRF TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 30 Then

                    ' Under the closing table, S5011 and S5013 are cleared by the parent's receipt
                    ' number. Like every child delete, this depends on the parent rows not yet
                    ' being deleted.
                    sSQL = ""
                    ' The closing event has no children linked by generation keys. This pass
                    ' therefore runs only these two receipt deletes before its parent delete.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5011_CSCC  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5013_FGTS_CONTR  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 35 Then

                    sSQL = ""
                    ' Number 35 has the same six generation-key children as number 21, with the
                    ' S2299 table names. It then has the same two receipt deletes.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_OUTR_REM_MV  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_PROC_JUDICIAL  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_REC  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_REC_ITENS  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_REC_ITENS_PA  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2299_REMUN_REC_PA  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    ' S5001 and S5003 are also cleared under the other remuneration parents. Each
                    ' pass removes only the rows whose nrRecArqBase matches a receipt of its own
                    ' parent table.
                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5001_BASETRAB  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5003_FGTS_TRAB  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 36 Then

                    sSQL = ""
                    ' Number 36 clears four generation-key children, then S5001 and S5003 by
                    ' receipt. Unlike numbers 21 and 35, it has no _REC_ITENS_PA or _REC_PA
                    ' delete.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2399_REMUN_OUTR_REM_MV  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2399_REMUN_PROC_JUDICIAL  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2399_REMUN_REC  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S2399_REMUN_REC_ITENS  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    ' This pass removes only the ESO_S5001_BASETRAB rows whose nrRecArqBase
                    ' matches a receipt of a non-production ESO_S2399_REMUN row. Rows tied to
                    ' other parents are left for their own passes.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5001_BASETRAB TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                    sSQL = ""
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_S5003_FGTS_TRAB  TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT nrReciboRetorno FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND tabFilho.nrRecArqBase = TabPai.nrReciboRetorno)"

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                ElseIf iTabela = 39 Then

                    sSQL = ""
                    ' Number 39 clears the beneficiary's dependants by generation keys. Numbers
                    ' 40, 41, 42 and 44 have no branch here.
                    sSQL = sSQL & "DELETE TabFilho FROM ESO_CAD_BENEFICIARIO_DEP TabFilho WHERE exists ( "
                    sSQL = sSQL & "SELECT DataGeracao FROM " & sTabelaPai & " TabPai WHERE TabPai.TPAMB <> 1 "
                    sSQL = sSQL & "AND TabFilho.DataGeracao = TabPai.DataGeracao "
                    sSQL = sSQL & "AND TabFilho.HoraGeracao = TabPai.HoraGeracao "
                    sSQL = sSQL & "AND TabFilho.CodEmpresa = TabPai.CodEmpresa) "

                    If CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRORACLE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRPOSTGRE Or _
                        CRRotinas.mClasseBD = CRFrameWork.CRTipos.CRModeloBD.CRMARIADB Then
                        sSQL = Replace(sSQL, "DELETE TabFilho FROM", "DELETE FROM")
                    End If

                    Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

                End If

                ' The parent rows go last in each pass. Every event control, protocol and child
                ' delete above finds its rows through these parent rows, by IDEVENTO, by the
                ' generation keys or by receipt number. Deleting the parent first would leave all
                ' of those rows behind.
                sSQL = ""
                ' The parent delete uses its own TPAMB filter and does not rely on the child
                ' statements. It removes the same set of rows that all the subqueries of this pass
                ' read.
                sSQL = sSQL & "DELETE FROM " & sTabelaPai & " "
                ' Rows with TPAMB equal to 1 are kept. A NULL TPAMB is neither equal nor unequal
                ' to 1 in SQL, so such rows survive this filter and every other TPAMB <> 1 filter
                ' in this function.
                sSQL = sSQL & "WHERE TPAMB <> 1"
                ' This is the last statement of a pass. If it fails and the user answers Yes, the
                ' loop still moves on to the next number.
                Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)
            End If

            ' The increment sits outside the existence check. A missing table still advances to
            ' the next number, which keeps the loop from repeating a pass.
            iTabela = iTabela + 1
        Loop

        ' Deleting before inserting keeps a single row for this version and service number, so a
        ' repeated run does not add a second one.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 900"
        ' This delete runs once, after all 44 passes. If the user answers Yes to an earlier error,
        ' this delete and the insert below still run.
        Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)

        'Inserindo novo registro Controle Serviço...
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        ' '7770' and 900 must stay the same as in the delete above. Otherwise the delete no longer
        ' removes the row this insert adds.
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",900"
        ' Today's date is written day first and then passed, together with the database class, to
        ' CR_fFormatDataEdit to build the date value for this insert.
        sSQL = sSQL & "," & CRRotinas.oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today(), "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        ' The closing parenthesis ends the value list after the date. No other column is supplied.
        sSQL = sSQL & ")"
        ' A failure here also goes to vbErro. Answering Yes there still runs the final progress
        ' update and returns an empty string.
        Executa(sSQL, sMensErro, i, sNomeProcesso, iPercent, 100)


        ' This is reached only after the version record insert has been executed.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result tells the caller the update completed. The GoTo keeps the normal path
        ' out of the error handler.
        fSvcPack900 = ""
        GoTo SaidaDaFuncao

' Answering Yes resumes at the statement after the one that failed. The remaining deletes for the
' same parent, the parent delete itself and the version record all still run. Answering No returns
' the message and jumps to the exit. This function opens no transaction, so rows already deleted
' stay deleted, and the version record is not written unless its insert had already run.
vbErro:
        ' The message holds the error number and text, the step name and the last SQL text built.
        ' That SQL may belong to a statement that already ran if the error came from a call that
        ' builds no SQL.
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sNomeProcesso & vbCrLf & sSQL

        ' The prompt follows the message text directly, so the user sees the SQL text and then
        ' "!Continua atualização?". Only a Yes answer resumes. Any other return value is treated
        ' as No.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' The error stays unreported to the caller. The function then ends through the normal
            ' path with an empty result.
            Resume Next
        Else
            ' The caller can tell this case apart from success because the string is not empty.
            ' The text also holds the error number, the step name and the SQL.
            fSvcPack900 = sMensagem
            ' Resume, rather than GoTo, ends the handler before the exit code runs.
            Resume SaidaDaFuncao
        End If
' Both the normal path and the No answer end here, so the progress window is closed in either
' case.
SaidaDaFuncao:

        ' CR_Termina is reached on all three exits: the declined tablespace dialog, normal
        ' completion, and a No answer after an error.
        CRRotinas.oProg.CR_Termina()

    End Function
End Module
