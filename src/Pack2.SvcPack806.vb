Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' fTpDado type codes.
    Private Const Talfa As Short = 10
    ''' <summary>
    ''' Only Talfa, Tdata, Tinteger and Tnumerico have names here. The CodPessoa columns pass the
    ''' literal 4 to fTpDado directly, so that code has no constant declared alongside these.
    ''' </summary>
    Private Const Tdata As Short = 8
    Private Const Tinteger As Short = 3
    Private Const Tnumerico As Short = 7

    ''' <summary>
    ''' Applies update 806 as a fixed chain of steps. Each step checks the schema, builds one
    ''' statement in sSql, pushes its return number and jumps to TerminaTransacao, which executes it
    ''' and jumps back. Returns "" on success, or the tablespace or error message for the caller to
    ''' show. Steps guarded by existence checks are skipped on a re-run.
    ''' </summary>
    Function fSvcPack806() As String
        'INCLUIDO NA VERSAO 7770 - 29/06/2022
        On Error GoTo Trata_Erro

        ' Holds one statement at a time. Every step starts it with a plain assignment, so nothing
        ' from the previous step carries over. TerminaTransacao executes it and Trata_Erro prints
        ' it, so after a failure it still shows the statement that failed.
        Dim sSql As String = ""
        ' Step label. TerminaTransacao passes it to CR_SetProgresso and Trata_Erro copies it into
        ' the error message. A step that does not assign it keeps whatever the last assignment
        ' left.
        Dim esComentario As String = ""
        ' Receives the table name cut out of a CREATE TABLE statement in TerminaTransacao, only
        ' when mClasseBD = 0, and is then passed to sSetPermiteStrNula.
        Dim sTabelaSIS As String = ""
        ' Error text built in Trata_Erro. It is the prompt text and, when the user declines, also
        ' the function's return value.
        Dim sResp As String = ""
        ' Position of the CREATE TABLE search text in sSql, where 0 means not found.
        Dim iPos As Short
        ' Position of the first "(" in sSql, taken as the end of the table name in a CREATE TABLE
        ' statement.
        Dim iPos2 As Short
        ' Holds the return number of the step whose statement is running. Each step pushes exactly
        ' one number before jumping to TerminaTransacao, which pops it, so the stack never holds
        ' more than one entry.
        Dim Comando As New Stack(Of Integer)
        Dim sAlt As String = ""
        ' sInc and sAP go between the table name and the first column, and sFP closes the column
        ' list, so each ALTER reads "ALTER TABLE " & name & sInc & sAP & columns & sFP.
        Dim sAP As String = ""
        Dim sInc As String = ""
        Dim sFP As String = ""

        ' Configures the progress object before the first CR_SetProgresso call below reports
        ' anything.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #806"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Size of one statement's share of the bar. A step that finds the schema already up to
        ' date runs nothing and does not advance the bar, so on a re-run the bar can stop short of
        ' 100 until Retorno31 sets it.
        Dim sParcial As Double
        ' Counts statements that reached TerminaTransacao, starting at 0. A statement that failed
        ' and was resumed still counts, because the increment comes after the Execute call.
        Dim iComando As Short
        ' 31 is the number of distinct return numbers pushed below, one per statement, so running
        ' every statement gives 31 × (100 / 31) = 100. After 10 statements the bar shows about
        ' 32.3.
        sParcial = 100 / 31

        ' Shows one share, about 3.2, under the verification label before any statement runs.
        oProg.CR_SetProgresso("Verificação", sParcial * 1)
        ' Lets the progress window repaint before the blocking checks and statements that follow.
        DoEvents6()

        ' mClasseBD = 1 is the branch that writes TABLESPACE clauses into every CREATE below, so
        ' both tablespace names must be known before any statement runs. Show(1, ...) opens the
        ' dialog modally. If gfTSStatus stays False, the function returns without touching the
        ' schema.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Set before the dialog opens, so an error raised while the dialog is shown is
            ' reported under this label.
            esComentario = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' This early return does not pass through Finaliza, so the progress window is
                ' closed here instead.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Fills the four ALTER fragments for the current database. They must be set before the
        ' first ALTER step builds its statement.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Dropped whenever present; no column layout is tested.
        If fSeJaExisteTabela("GPS_PROGPLNDOC") Then
            ' Later drops set no esComentario of their own, so their progress and error text show
            ' the previous step's label.
            esComentario = "Removendo GPS_PROGPLNDOC"
            ' Return number 1 brings control back to Retorno1 after the DROP runs. When the table
            ' is absent, control reaches Retorno1 by falling through, with nothing run.
            sSql = "DROP TABLE GPS_PROGPLNDOC"
            Comando.Push(1)
            GoTo TerminaTransacao
        End If

Retorno1:
        ' Same pattern with no column test. A present table is removed. An absent one costs no
        ' statement and no progress share.
        If fSeJaExisteTabela("ESO_S1005_TAB_ESTAB_PRGSST") Then
            sSql = "DROP TABLE ESO_S1005_TAB_ESTAB_PRGSST"
            Comando.Push(2)
            GoTo TerminaTransacao
        End If

Retorno2:
        ' Only the first of the added columns is tested. If it already exists the whole group is
        ' skipped, so all columns of one ALTER must be added together and the tested column must
        ' stay in the group.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrPrestServTercTpInscr") Then
            esComentario = "Alterando SAU_LOT_CARGO_RISCO"
            ' In every ALTER here the last fTpDado argument is 3 for each column but the final one
            ' and 4 for the final one. A new column keeps that pattern: 4 on the last position, 3
            ' elsewhere.
            sSql = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
            ' Each column name ends with a space, so the text returned by fTpDado is kept apart
            ' from it. The group sits between sInc & sAP and sFP.
            sSql = sSql & "slrPrestServTercTpInscr " & fTpDado(Tinteger, 0, False, 3)
            sSql = sSql & "slrPrestServTercNrInscr " & fTpDado(Talfa, 20, False, 3)
            sSql = sSql & "slrGerLimiteTolerancia " & fTpDado(Tnumerico, 0, False, 4)
            sSql = sSql & sFP
            ' Return number 3 resumes at Retorno3, the check for the next table.
            Comando.Push(3)
            GoTo TerminaTransacao
        End If

Retorno3:
        ' This table and the next one each gain a column with the same name. Each table is tested
        ' on its own, so one can be altered while the other is skipped.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP", "sreESReqEPIUsoIninterrupto") Then
            esComentario = "Alterando SAU_LOT_CARGO_RISCO_EQUIP"
            sSql = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP" & sInc & sAP
            ' A one-column group, so its only column carries the final-position value 4.
            sSql = sSql & "sreESReqEPIUsoIninterrupto " & fTpDado(Tinteger, 0, False, 4)
            sSql = sSql & sFP
            Comando.Push(4)
            GoTo TerminaTransacao
        End If

Retorno4:
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP_PESS", "sreESReqEPIUsoIninterrupto") Then
            esComentario = "Alterando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
            sSql = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS" & sInc & sAP
            sSql = sSql & "sreESReqEPIUsoIninterrupto " & fTpDado(Tinteger, 0, False, 4)
            sSql = sSql & sFP
            Comando.Push(5)
            GoTo TerminaTransacao
        End If

Retorno5:
        ' Adds a single 250-character column to EMPRESA when empChave is missing. An existing
        ' empChave column is left as it is, since only its presence is tested.
        If Not fSeJaExisteColuna("EMPRESA", "empChave") Then
            esComentario = "Alterando EMPRESA"
            sSql = "ALTER TABLE EMPRESA" & sInc & sAP
            sSql = sSql & "empChave " & fTpDado(Talfa, 250, False, 4)
            sSql = sSql & sFP
            Comando.Push(6)
            GoTo TerminaTransacao
        End If

Retorno6:
        ' A table without codLotacaoAmbiente is dropped along with its rows, so the next step
        ' recreates it in the current layout. An up-to-date table is kept.
        If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            ' The column test runs only inside the table check. codLotacaoAmbiente is defined in
            ' the CREATE at Retorno7, so a recreated table passes this test on later runs and is
            ' not dropped again.
            If Not fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "codLotacaoAmbiente") Then
                sSql = "DROP TABLE ESO_S1060_TAB_AMB_TRABALHO"
                ' Return number 7 lands at Retorno7, where the table is now absent and gets
                ' created.
                Comando.Push(7)
                GoTo TerminaTransacao
            End If
        End If

Retorno7:
        ' True after the drop above and also on a database that never had the table. A table that
        ' passed the column test at Retorno6 is left alone.
        If Not fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            esComentario = "Criando ESO_S1060_TAB_AMB_TRABALHO"

            ' Every column here passes 0 as the last fTpDado argument. The constraint clause is
            ' appended straight after the last column.
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1060_TAB_AMB_TRABALHO ("
            ' In every CREATE here the third fTpDado argument is True exactly for the primary-key
            ' columns and False for the rest. A new key column should follow the same rule.
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "CodAmbiente " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "IdentAmbiente " & fTpDado(Talfa, 20, True, 0)
            sSql = sSql & "Operacao " & fTpDado(Talfa, 1, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(Talfa, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(Talfa, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(Talfa, 50, False, 0)

            'S-1060
            sSql = sSql & "tpAmb " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "dtIniValidade " & fTpDado(Talfa, 7, False, 0)
            sSql = sSql & "dtFimValidade " & fTpDado(Talfa, 7, False, 0)
            sSql = sSql & "tpInscAmbiente " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscAmbiente " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "codLotacaoAmbiente " & fTpDado(Talfa, 30, False, 0)

            ' Twenty-four description columns, DescrAmbiente0 to DescrAmbiente23, all with the
            ' same type code and width 250.
            sSql = sSql & "DescrAmbiente0 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente3 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente4 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente5 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente6 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente7 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente8 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente9 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente10 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente11 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente12 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente13 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente14 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente15 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente16 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente17 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente18 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente19 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente20 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente21 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente22 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "DescrAmbiente23 " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "localAmbiente " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nroRecibo " & fTpDado(Talfa, 50, False, 0)

            sSql = sSql & "dtIniNovaValidadeAlt " & fTpDado(Talfa, 7, False, 0)
            sSql = sSql & "dtFimNovaValidadeAlt " & fTpDado(Talfa, 7, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 200, False, 0)

            sSql = sSql & "Constraint PK_ESO_S1060 "
            ' The seven key columns are the ones defined with True above. The key list closes with
            ' its own ")" before the column list itself is closed.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodAmbiente, IdentAmbiente,Operacao)"
            ' With tablespaces, the primary-key index goes to gsTSINDEX and the table to
            ' gsTSDADOS. In that branch the closing parenthesis of the column list comes before
            ' TABLESPACE; otherwise it is appended alone.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                ' With mClasseBD = 1 the statement ends "...Operacao) USING INDEX TABLESPACE " &
                ' gsTSINDEX & ") TABLESPACE " & gsTSDADOS. The second ")" closes the column list.
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                ' Here the statement ends "...Operacao))". One parenthesis closes the key and this
                ' one closes the column list.
                sSql = sSql & ")"
            End If
            ' Return number 8 goes to Retorno8, so the index is built only right after this
            ' CREATE.
            Comando.Push(8)
            GoTo TerminaTransacao
        End If
        ' Reached only when the table already existed. IDX_S1060 is therefore created only
        ' together with a new table, and an existing table without the index does not get one
        ' here.
        GoTo Retorno9

' Entered only by popping 8, right after the CREATE TABLE above ran or was skipped at the error
' prompt.
Retorno8:
        ' Sets its own label, so progress and errors for the index are not reported under the
        ' CREATE step.
        esComentario = "Criando Indice ID de ESO_S1060_TAB_AMB_TRABALHO"
        ' Built on IdEvento, with no existence test of its own. The jump to Retorno9 on the
        ' kept-table path is what keeps this step from running against an existing table.
        sSql = "CREATE INDEX IDX_S1060 ON ESO_S1060_TAB_AMB_TRABALHO(IdEvento)"
        If mClasseBD = 1 Then
            ' Only the index tablespace is added. The table was already placed by the CREATE step.
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        ' Return number 9 continues at Retorno9, the same label the kept-table path jumps to.
        Comando.Push(9)
        GoTo TerminaTransacao

Retorno9:
        ' emrcodLotacaoAmbiente gets width 30, the same width as codLotacaoAmbiente in
        ' ESO_S1060_TAB_AMB_TRABALHO.
        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrGerLimiteTolerancia") Then
            esComentario = "Alterando ESO_SAU_LOT_CARGO_RISCO"

            sSql = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSql = sSql & "emrGerLimiteTolerancia " & fTpDado(Tnumerico, 0, False, 3)
            sSql = sSql & "emrcodLotacaoAmbiente " & fTpDado(Talfa, 30, False, 3)
            sSql = sSql & "emrIntConcVlrDbl " & fTpDado(Tnumerico, 0, False, 4)
            sSql = sSql & sFP

            Comando.Push(10)
            GoTo TerminaTransacao
        End If

Retorno10:
        ' A second ALTER on the same table, with its own test column. A table that already had the
        ' Retorno9 group can still get emrEficaciaEpc.
        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrEficaciaEpc") Then
            esComentario = "Alterando ESO_SAU_LOT_CARGO_RISCO"

            sSql = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & sInc & sAP
            ' A single column, so it takes the final-position value 4.
            sSql = sSql & "emrEficaciaEpc " & fTpDado(Talfa, 1, False, 4)
            sSql = sSql & sFP

            Comando.Push(11)
            GoTo TerminaTransacao
        End If

Retorno11:
        ' As at Retorno3 and Retorno4, the EPI table gets this column under its own test.
        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO_EPI", "emeESReqEPIUsoIninterrupto") Then
            esComentario = "Alterando ESO_SAU_LOT_CARGO_RISCO_EPI"

            sSql = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO_EPI" & sInc & sAP
            sSql = sSql & "emeESReqEPIUsoIninterrupto " & fTpDado(Tinteger, 0, False, 4)
            sSql = sSql & sFP
            Comando.Push(12)
            GoTo TerminaTransacao
        End If

Retorno12:
        ' Adds emeESdscEpi1 to emeESdscEpi4 together. The first three pass 3 and the last passes
        ' 4.
        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO_EPI", "emeESdscEpi1") Then

            esComentario = "Alterando ESO_SAU_LOT_CARGO_RISCO_EPI"
            sSql = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO_EPI" & sInc & sAP
            sSql = sSql & "emeESdscEpi1 " & fTpDado(Talfa, 250, False, 3)
            sSql = sSql & "emeESdscEpi2 " & fTpDado(Talfa, 250, False, 3)
            sSql = sSql & "emeESdscEpi3 " & fTpDado(Talfa, 250, False, 3)
            sSql = sSql & "emeESdscEpi4 " & fTpDado(Talfa, 250, False, 4)
            sSql = sSql & sFP

            Comando.Push(13)
            GoTo TerminaTransacao
        End If

Retorno13:
        ' A table without bairroLocal is dropped along with its rows and recreated at Retorno14.
        If fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            If Not fSeJaExisteColuna("ESO_ACID_TRABALHO", "bairroLocal") Then
                sSql = "DROP TABLE ESO_ACID_TRABALHO"
                ' Return number 14 lands at Retorno14, where the table is now absent and is
                ' recreated.
                Comando.Push(14)
                GoTo TerminaTransacao
            End If
        End If

Retorno14:
        If Not fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            esComentario = "Criando ESO_ACID_TRABALHO"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRABALHO ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            ' CodPessoa passes the literal 4 as its type code, and so do the CodPessoa columns of
            ' the later tables.
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(Tdata, 0, False, 0)

            sSql = sSql & "IndExportacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(Talfa, 6, False, 0)
            sSql = sSql & "idEvento " & fTpDado(Talfa, 50, False, 0)

            'S-2210
            sSql = sSql & "indRetificacao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(Talfa, 50, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(Talfa, 20, False, 0)

            sSql = sSql & "nomeTrab " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "codCateg " & fTpDado(Talfa, 3, False, 0)
            sSql = sSql & "dtNascto " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "codCargo " & fTpDado(Talfa, 30, False, 0)

            sSql = sSql & "dtAcidente " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "horaAcidente " & fTpDado(Talfa, 4, False, 0)
            sSql = sSql & "horasTrabAntesAcidente " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "tpAcidente " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "tpCat " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "indCatObito " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "dtObito " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "indComunicPolicia " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "codSitGeradora " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "iniciatCAT " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "observacaoCAT " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacaoCAT1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacaoCAT2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacaoCAT3 " & fTpDado(Talfa, 249, False, 0)
            sSql = sSql & "tpLocal " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "descLocal " & fTpDado(Talfa, 255, False, 0)
            sSql = sSql & "codAmbLocal " & fTpDado(Talfa, 50, False, 0)
            sSql = sSql & "descLogradouro " & fTpDado(Talfa, 100, False, 0)
            sSql = sSql & "nrLogradouroLocal " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "complementoLocal " & fTpDado(Talfa, 30, False, 0)
            ' bairroLocal is the column Retorno13 tests for, so once this table is recreated it
            ' passes that test on later runs.
            sSql = sSql & "bairroLocal " & fTpDado(Talfa, 90, False, 0)
            sSql = sSql & "cepLocal " & fTpDado(Talfa, 8, False, 0)
            sSql = sSql & "codMunicipio " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "uf " & fTpDado(Talfa, 2, False, 0)
            sSql = sSql & "paisLocalAcid " & fTpDado(Talfa, 3, False, 0)
            sSql = sSql & "codPostalLocalAcid " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "tpInscLocal " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscLocal " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "codCNES " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "dtAtendimento " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "hrAtendimento " & fTpDado(Talfa, 4, False, 0)
            sSql = sSql & "indInternacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "durTratamento " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "indAfastamento " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "dscLesao " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "descLesao1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "descLesao2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "descLesao3 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "descLesao4 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "diagProvavel1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "diagProvavel2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "diagProvavel3 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "diagProvavel4 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "codCID " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "observacao1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "ideOC " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(Talfa, 2, False, 0)

            sSql = sSql & "dtCatOrigem " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "nrCatOrigem " & fTpDado(Talfa, 50, False, 0)

            sSql = sSql & "nrReciboRetorno " & fTpDado(Talfa, 50, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ACTRA "
            ' Six key columns, matching the six definitions above that pass True.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Return number 15 continues at Retorno15 for the IDX_S2210 index.
            Comando.Push(15)
            GoTo TerminaTransacao
        End If
        ' Reached only when the table already existed. It skips the index step, as was done for
        ' IDX_S1060.
        GoTo Retorno16

Retorno15:
        esComentario = "Criando Indice ID de ESO_ACID_TRABALHO"
        ' Same shape as the IDX_S1060 step: a fixed name, the IdEvento column, and an index
        ' tablespace only when mClasseBD = 1.
        sSql = "CREATE INDEX IDX_S2210 ON ESO_ACID_TRABALHO(IdEvento)"
        If mClasseBD = 1 Then
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        ' Return number 16 resumes at Retorno16.
        Comando.Push(16)
        GoTo TerminaTransacao

        'S2220

Retorno16:
        ' This test is the opposite of the other drops: this table is dropped when it still has
        ' tpExame.
        If fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
            If fSeJaExisteColuna("ESO_MONIT_SAU_TRAB", "tpExame") Then
                sSql = "DROP TABLE ESO_MONIT_SAU_TRAB"
                ' Return number 17 leads to Retorno17, so the child table is dropped only right
                ' after its parent.
                Comando.Push(17)
                GoTo TerminaTransacao
            End If
        End If
        ' Skips the child drop when the parent was kept.
        GoTo Retorno18

Retorno17:
        ' Reached only after the parent drop. There is no existence check, so a missing child
        ' table ends at the error prompt. Once gone, the child is recreated at Retorno20.
        sSql = "DROP TABLE ESO_MONIT_SAU_TRAB_EXAMES"
        ' Return number 18 continues at Retorno18, the same label the kept-parent path jumps to,
        ' where the parent is recreated.
        Comando.Push(18)
        GoTo TerminaTransacao

Retorno18:
        ' A parent without tpExame was kept at Retorno16 and is not touched here. The layout below
        ' has no tpExame column, so the recreated table is kept on a re-run.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
            esComentario = "Criando ESO_MONIT_SAU_TRAB"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(Tdata, 0, False, 0)

            sSql = sSql & "IndExportacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(Talfa, 6, False, 0)
            sSql = sSql & "idEvento " & fTpDado(Talfa, 50, False, 0)

            'S-2220
            sSql = sSql & "indRetificacao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(Talfa, 50, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(Talfa, 20, False, 0)

            sSql = sSql & "nomeTrab " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "codCateg " & fTpDado(Talfa, 30, False, 0)
            ' dtASO and tpASO are key columns here, so one chvIdentificacao can have several rows
            ' that differ in dtASO or tpASO.
            sSql = sSql & "dtASO " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "resultadoASO " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "cpfMedicoAso " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisMedicoAso " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(Talfa, 2, False, 0)

            sSql = sSql & "nisResponsavelMonit " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "cpfResponsavelMonit " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nomeResponsavelMonit " & fTpDado(Talfa, 70, False, 0)
            sSql = sSql & "nrCRMRespMonit " & fTpDado(Talfa, 10, False, 0)
            sSql = sSql & "ufCRMRespMonit " & fTpDado(Talfa, 2, False, 0)

            sSql = sSql & "nrReciboRetorno " & fTpDado(Talfa, 50, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_MST "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Return number 19 goes to Retorno19 for IDX_S2220.
            Comando.Push(19)
            GoTo TerminaTransacao
        End If
        ' Kept-table path. It skips the index step and goes straight to the child table.
        GoTo Retorno20

Retorno19:
        esComentario = "Criando Indice ID de ESO_MONIT_SAU_TRAB"
        sSql = "CREATE INDEX IDX_S2220 ON ESO_MONIT_SAU_TRAB(IdEvento)"
        If mClasseBD = 1 Then
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        ' Return number 20 resumes at Retorno20.
        Comando.Push(20)
        GoTo TerminaTransacao

Retorno20:
        ' No index step follows this table, so Comando 21 goes straight on to the next table.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then

            ' Runs on a fresh database and after Retorno17 dropped the child. When the parent was
            ' kept and the child exists, the child is kept too.
            esComentario = "Criando ESO_MONIT_SAU_TRAB_EXAMES"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB_EXAMES ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "dtASO " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "codExame " & fTpDado(Talfa, 10, True, 0)
            sSql = sSql & "dtExame " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "descExame " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "procRealizado " & fTpDado(Talfa, 10, False, 0)

            sSql = sSql & "obsProc " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "obsProc1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "obsProc2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "obsProc3 " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "ordemExame " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "indResultado " & fTpDado(Tinteger, 0, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_MSTEXM "
            ' The key is the parent's seven key columns plus codExame, so each parent row can hold
            ' one row per codExame.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtASO, tpASO,codExame)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Return number 21 moves on to Retorno21, the next table.
            Comando.Push(21)
            GoTo TerminaTransacao
        End If

Retorno21:
        ' No drop step comes before this table, so an existing table is kept in whatever layout it
        ' has.
        If Not fSeJaExisteTabela("ESO_EXAME_TOX_TRAB") Then

            esComentario = "Criando ESO_EXAME_TOX_TRAB"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_EXAME_TOX_TRAB ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(Tdata, 0, False, 0)

            sSql = sSql & "IndExportacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(Talfa, 6, False, 0)
            sSql = sSql & "idEvento " & fTpDado(Talfa, 50, False, 0)

            'S-2221
            sSql = sSql & "indRetificacao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(Talfa, 50, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(Talfa, 20, False, 0)

            sSql = sSql & "nomeTrab " & fTpDado(Talfa, 80, False, 0)
            sSql = sSql & "codCateg " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "dtASO " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "dtExameTox " & fTpDado(Tdata, 0, False, 0)
            sSql = sSql & "cnpjLabTox " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "codSeqlExameTox " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nomeMedTox " & fTpDado(Talfa, 70, False, 0)
            sSql = sSql & "nrCRMTox " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "ufCRMTox " & fTpDado(Talfa, 2, False, 0)

            sSql = sSql & "nrReciboRetorno " & fTpDado(Talfa, 50, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_EXTOX "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Return number 22 leads to Retorno22 for IDX_S2221.
            Comando.Push(22)
            GoTo TerminaTransacao
        End If
        ' Kept-table path. It skips the index and goes to Retorno23.
        GoTo Retorno23

Retorno22:
        esComentario = "Criando Indice ID de ESO_EXAME_TOX_TRAB"
        sSql = "CREATE INDEX IDX_S2221 ON ESO_EXAME_TOX_TRAB(IdEvento)"
        If mClasseBD = 1 Then
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        ' Return number 23 resumes at Retorno23.
        Comando.Push(23)
        GoTo TerminaTransacao

Retorno23:
        ' A table without limTolerancia is dropped along with its rows and recreated at Retorno24.
        If fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO") Then
            ' limTolerancia is defined in the CREATE at Retorno24, so a recreated table passes
            ' this test on later runs and is not dropped again.
            If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_RISCO", "limTolerancia") Then
                sSql = "DROP TABLE ESO_COND_AMB_TRAB_RISCO"
                ' Return number 24 lands at Retorno24, where the table is recreated.
                Comando.Push(24)
                GoTo TerminaTransacao
            End If
        End If

Retorno24:
        ' No index step follows this table. Its CREATE pushes 25, which goes straight on to the
        ' next drop check.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO") Then

            esComentario = "Criando ESO_COND_AMB_TRAB_RISCO"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RISCO ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "CodAmbiente " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "CodRisco " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "codAgente " & fTpDado(Talfa, 10, True, 0)

            sSql = sSql & "tpAval " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "intensidConcentracao " & fTpDado(Tnumerico, 0, False, 0)
            sSql = sSql & "limTolerancia " & fTpDado(Tnumerico, 0, False, 0)
            sSql = sSql & "unMed " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "tecMedicao " & fTpDado(Talfa, 100, False, 0)

            sSql = sSql & "insalubridade " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "periculosidade " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "aposentEsp " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "utilizacaoEPC " & fTpDado(Tinteger, 5, False, 0)
            sSql = sSql & "eficaciaEpc " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "utilizacaoEPI " & fTpDado(Tinteger, 5, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESOCNAMRI "
            ' The seven key columns match the seven definitions above that pass True.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Comando.Push(25)
            GoTo TerminaTransacao
        End If

Retorno25:
        ' A table without usoIninterrupto is dropped along with its rows and recreated at
        ' Retorno26.
        If fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then
            ' usoIninterrupto is defined near the end of the CREATE at Retorno26, so the recreated
            ' table passes this test later.
            If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_EPI", "usoIninterrupto") Then
                sSql = "DROP TABLE ESO_COND_AMB_TRAB_EPI"
                Comando.Push(26)
                GoTo TerminaTransacao
            End If
        End If

Retorno26:
        ' Like the risk table before it, this table has no index step. Return number 27 goes on to
        ' the ALTER at Retorno27.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then

            esComentario = "Criando ESO_COND_AMB_TRAB_EPI"

            sSql = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_EPI ("
            sSql = sSql & "DataGeracao " & fTpDado(Tdata, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(Talfa, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(Talfa, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(Tinteger, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(Talfa, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(Talfa, 30, False, 0)
            sSql = sSql & "CodAmbiente " & fTpDado(Talfa, 50, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "CodRisco " & fTpDado(Tinteger, 0, False, 0)
            sSql = sSql & "codAgente " & fTpDado(Talfa, 10, True, 0)
            sSql = sSql & "codEquipamento " & fTpDado(Talfa, 10, True, 0)
            sSql = sSql & "tpEpiEpc " & fTpDado(Tinteger, 5, False, 0)
            sSql = sSql & "dscEpi1 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "dscEpi2 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "dscEpi3 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "dscEpi4 " & fTpDado(Talfa, 250, False, 0)
            sSql = sSql & "caEPI " & fTpDado(Talfa, 50, False, 0)
            sSql = sSql & "eficaciaEpi " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "medProtecao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "condFuncionamento " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "prazoValidade " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "periodicTroca " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "higienizacao " & fTpDado(Talfa, 1, False, 0)
            sSql = sSql & "usoIninterrupto " & fTpDado(Talfa, 1, False, 0)

            sSql = sSql & "ChaveAlteracao " & fTpDado(Talfa, 250, False, 0)

            sSql = sSql & "Constraint PK_ESOCNAMEP "
            ' The key is the risk table's key plus codEquipamento, so each risk row can hold one
            ' row per codEquipamento.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente, codEquipamento)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Comando.Push(27)
            GoTo TerminaTransacao
        End If

Retorno27:
        ' Adds two columns together under the sexoDep test. sexoDep passes 3 and depFinsPrev, the
        ' last, passes 4.
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR_DEP", "sexoDep") Then

            esComentario = "Alterando ESO_CAD_TRABALHADOR_DEP"

            sSql = "ALTER TABLE ESO_CAD_TRABALHADOR_DEP" & sInc & sAP
            sSql = sSql & "sexoDep " & fTpDado(Talfa, 1, False, 3)
            sSql = sSql & "depFinsPrev " & fTpDado(Talfa, 1, False, 4)
            sSql = sSql & sFP
            Comando.Push(28)
            GoTo TerminaTransacao
        End If

Retorno28:
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "dtIngSvPub") Then

            esComentario = "Alterando ESO_CAD_TRABALHADOR"

            sSql = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
            ' Nine columns in one group. The eight before indRemunCargo pass 3 and indRemunCargo
            ' passes 4.
            sSql = sSql & "dtIngSvPub " & fTpDado(Tdata, 0, False, 3)
            sSql = sSql & "indTetoRGPS " & fTpDado(Talfa, 1, False, 3)
            sSql = sSql & "indAbonoPerm " & fTpDado(Talfa, 1, False, 3)
            sSql = sSql & "dtIniAbono " & fTpDado(Tdata, 0, False, 3)
            sSql = sSql & "indParcRemun " & fTpDado(Talfa, 1, False, 3)
            sSql = sSql & "dtIniParc " & fTpDado(Tdata, 0, False, 3)
            sSql = sSql & "dtIngrCargo " & fTpDado(Tdata, 0, False, 3)
            sSql = sSql & "dtIniCessao " & fTpDado(Tdata, 0, False, 3)
            sSql = sSql & "indRemunCargo " & fTpDado(Talfa, 1, False, 4)
            sSql = sSql & sFP
            Comando.Push(29)
            GoTo TerminaTransacao
        End If

Retorno29:
        ' Deleting first keeps a single control row for version 7770, service 806, even when the
        ' update is run again.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 806"
        ' Return number 30 continues at Retorno30. A failed DELETE that is resumed at the prompt
        ' still reaches the INSERT.
        Comando.Push(30)
        GoTo TerminaTransacao

Retorno30:
        ' VALUES has no column list, so the three values must match the column order of
        ' SIS_CONTROLE_SERVICO.
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        ' '7770' is quoted and 806 is not, the same forms the DELETE above matches on.
        sSql = sSql & "'7770'"
        sSql = sSql & ",806"
        ' Today's date goes through CR_fFormatDataEdit with mClasseBD, so the literal is built for
        ' the current database.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        ' Return number 31 ends the chain at Retorno31.
        Comando.Push(31)
        GoTo TerminaTransacao

Retorno31:
        ' Progress reaches 100 only after the control row has been written.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string tells the caller the update finished.
        fSvcPack806 = ""

Finaliza:
        ' Reached on success by falling through, and after a declined error prompt through Resume
        ' Finaliza, so the progress window is closed on both paths.
        oProg.CR_Termina()
        ' Stops control from running on into Trata_Erro and TerminaTransacao below.
        Exit Function

Trata_Erro:
        ' The message names the step label and the statement that failed, so the user can judge
        ' whether to go on.
        sResp = "(" & Err.Number & ")-" & Err.Description & vbNewLine &
        "Processo: " & esComentario & vbNewLine &
        sSql
        ' The question is appended straight after the statement text. Yes resumes the update, and
        ' any other answer ends it.
        If MsgBox6(sResp & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues at the statement after the one that failed. When that was
            ' mHdlADO.Execute, TerminaTransacao still counts the step and pops its return number,
            ' so the chain moves on with that statement skipped.
            Resume Next
        End If
        ' Declining returns the error text and still closes the progress window through Finaliza.
        fSvcPack806 = sResp
        ' Resume Finaliza clears the error state before jumping to the cleanup.
        Resume Finaliza

' Shared executor for every step. It runs the statement, then pops the return number. The pop
' comes after the run so that a failure resumed at the error prompt still finds its way back to
' the right step.
TerminaTransacao:
        ' Called with every statement, before it runs against mHdlADO.
        AtualizaPostgres(sSql)
        ' A failure here goes to Trata_Erro with sSql and esComentario still holding this step's
        ' values, and those are what the prompt shows.
        mHdlADO.Execute(sSql)

        ' Applies only when mClasseBD = 0 and only to CREATE TABLE statements; ALTER, DROP, INDEX,
        ' DELETE and INSERT do not match. The search text repeats mTableComplemento, so it must
        ' stay in step with how the CREATE statements are built.
        If mClasseBD = 0 Then
            ' InStr returns 0 when the text is absent. Option Strict Off lets If iPos treat any
            ' nonzero position as True.
            iPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                ' The table name ends at this position, so the name is read only up to the first
                ' "(" found in the statement.
                iPos2 = InStr(sSql, "(")
                ' iPos is 1 for a statement that starts with CREATE. The name is taken from just
                ' after the search text up to the first "(". Trim removes the
                ' surrounding spaces.
                sTabelaSIS = Trim(Mid(sSql, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Called with the bare name once for each CREATE TABLE that ran or was resumed
                ' past at the prompt.
                sSetPermiteStrNula(sTabelaSIS)
            End If
        End If

        ' Example: after the seventh statement is handled, the bar shows 7 × 3.2258, about 22.6.
        iComando = iComando + 1
        iPos = oProg.CR_SetProgresso(esComentario, iComando * sParcial)
        DoEvents6()
        ' Every step pushes before jumping here. An empty stack means a jump without a push, and
        ' error 3 sends that case to Trata_Erro.
        If Comando.Count = 0 Then Err.Raise(3)
        ' Each Case number must match the Push in the step that comes before its label. A new step
        ' needs a new number, its own Push, and a Case here.
        Select Case Comando.Pop()
            ' Each Case n returns to label Retorno n. Pushed numbers and label numbers are the
            ' same values throughout the chain.
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case 6
                GoTo Retorno6
            Case 7
                GoTo Retorno7
            Case 8
                GoTo Retorno8
            Case 9
                GoTo Retorno9
            Case 10
                GoTo Retorno10
            Case 11
                GoTo Retorno11
            Case 12
                GoTo Retorno12
            Case 13
                GoTo Retorno13
            Case 14
                GoTo Retorno14
            Case 15
                GoTo Retorno15
            Case 16
                GoTo Retorno16
            Case 17
                GoTo Retorno17
            Case 18
                GoTo Retorno18
            Case 19
                GoTo Retorno19
            Case 20
                GoTo Retorno20
            Case 21
                GoTo Retorno21
            Case 22
                GoTo Retorno22
            Case 23
                GoTo Retorno23
            Case 24
                GoTo Retorno24
            Case 25
                GoTo Retorno25
            Case 26
                GoTo Retorno26
            Case 27
                GoTo Retorno27
            Case 28
                GoTo Retorno28
            Case 29
                GoTo Retorno29
            Case 30
                GoTo Retorno30
            Case 31
                GoTo Retorno31
        End Select
    End Function

End Module
