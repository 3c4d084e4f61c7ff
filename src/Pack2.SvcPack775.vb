' Applies a batch of schema changes after first running update 766. The changes add missing
' columns, create missing tables and indexes, and drop and rebuild ESO_AFAST_TEMPORARIO;
' afterwards updates 743, 760 and 773 and fAtualizaTipoDependESoclialV23 run. Each step checks the
' catalog, builds its DDL in sSql, pushes a numeric tag on PilhaRetorno and jumps to ExecutaSql.
' ExecutaSql runs the statement, advances the progress window in oProg and pops the tag to jump
' back to the matching LabResume label. Runtime errors go to Trata_Erro, and the exit paths pass
' through Finaliza, which closes the progress window.
Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Returns an empty string when everything succeeds. Any other value is an error message,
    ''' either passed up from a chained update or built by Trata_Erro.
    ''' </summary>
    Function fSvcPack775() As String

        ' Holds the tag of the step waiting for ExecutaSql. Each step pushes one tag and
        ' ExecutaSql pops it straight away, so in this flow the stack holds at most one entry.
        Dim PilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)

        ' From here on any runtime error jumps to Trata_Erro, including a DDL statement rejected
        ' by the database.
        On Error GoTo Trata_Erro

        Dim sSql As String = ""
        ' iRet is reused: it receives the progress call's return value and also the InStr position
        ' found in ExecutaSql. vPos holds the position of the first "(" in the statement there.
        Dim iRet As Short
        Dim vPos As Short

        ' vProcesso names the current step. It is shown in the progress window and copied into the
        ' error message built by Trata_Erro.
        Dim vProcesso As String = ""
        Dim vObjeto As String = ""
        Dim vMsg As String = ""

        ' iPasso counts only statements that actually reached ExecutaSql, so skipped steps leave
        ' gaps. For example, if 9 of the 18 run, progress ends at CShort(9 * 5.56) = 50.
        Dim iPasso As Short
        Dim dPasso As Double

        ' Filled by InicializaVariaveis. sInc, sAP and sFP wrap the column list of each ALTER
        ' TABLE, which lets a single statement add several columns.
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            ' Interruption is turned off for the whole run, so mid-run the only way to stop is
            ' answering No at the error prompt.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 775"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement adds dPasso (100 / 18) to the progress value, so all 18
        ' statements give 100.
        dPasso = 100 / 18
        iPasso = 0
        ' The first value shown is CShort(5.56 * 1) = 6, before any statement has run. Later
        ' values are recomputed from iPasso, starting again from 0.
        oProg.CR_SetProgresso("Verificação", CShort(dPasso * 1))
        ' Lets the progress window repaint before the catalog checks start.
        VB6Methods.DoEvents6()

        ' When mClasseBD is 1, the CREATE statements below need gsTSDADOS and gsTSINDEX. If either
        ' is blank, the modal SPTablespace form asks for them. gfTSStatus False after it closes
        ' ends the update with a message before anything has been changed.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack775 = "Tablespaces não informadas!"
                GoTo Finaliza
            End If
        End If

        ' Prepares the ALTER TABLE fragments used by every column-adding step below.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Update 766 runs first as a prerequisite. A non-empty result is its error and stops this
        ' update before any of its own statements run.
        fSvcPack775 = fSvcPack766()
        If fSvcPack775 <> "" Then GoTo Finaliza

        ' Each step checks the catalog before changing it, so running the update again skips work
        ' already done. This check assumes ESO_CAD_TRABALHADOR exists, unlike the later steps that
        ' test for the table first.
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "cadIni") = False Then
            vProcesso = "Alterando ESO_CAD_TRABALHADOR"
            sSql = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
            sSql = sSql & "cadIni " & fTpDado(10, 1, False, 2)
            sSql = sSql & sFP
            ' Tag 1 tells ExecutaSql to return to LabResume1. Every pushed tag must have a
            ' matching Case in the Select at the end of ExecutaSql.
            PilhaRetorno.Push(1) : GoTo ExecutaSql
        End If
LabResume1:
        ' The table and its IdEvento index are created together, and only when the table is
        ' missing. If the table already exists, neither LabResume2 nor the index statement is
        ' reached.
        If fSeJaExisteTabela("ESO_S1295_SOL_TOT_PAG") = False Then
            vProcesso = "Criando ESO_S1295_SOL_TOT_PAG"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1295_SOL_TOT_PAG ("
            ' Key columns pass True as the third fTpDado argument and all others pass False. The
            ' five True columns here are exactly the Primary Key list further down; the other
            ' CREATE steps follow the same pattern.
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 50, False, 0)
            sSql = sSql & "indApuracao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 7, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nmResp " & fTpDado(10, 70, False, 0)
            sSql = sSql & "cpfResp " & fTpDado(10, 11, False, 0)
            sSql = sSql & "telefone " & fTpDado(10, 13, False, 0)
            sSql = sSql & "email " & fTpDado(10, 60, False, 0)
            sSql = sSql & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            sSql = sSql & "Constraint PK_ESO_S1295 "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial)"
            ' With mClasseBD = 1, the key index goes into gsTSINDEX and the table into gsTSDADOS.
            ' The closing parenthesis sits between the two clauses, so the index clause stays
            ' inside the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            PilhaRetorno.Push(2) : GoTo ExecutaSql
' Reached only by returning from tag 2, right after the table was created, so the index is always
' built on the new empty table.
LabResume2:
            vProcesso = "Criando Indice ID de ESO_S1295_SOL_TOT_PAG"
            sSql = "CREATE INDEX IDX_S1295 ON ESO_S1295_SOL_TOT_PAG(IdEvento)"
            If mClasseBD = 1 Then
                sSql = sSql & " TABLESPACE " & gsTSINDEX
            End If
            PilhaRetorno.Push(3) : GoTo ExecutaSql
        End If
LabResume3:
        ' Temporary grouping table keyed by NroEstacao, CodEmpresa and idEvento. It is created
        ' only when missing and gets no extra index.
        If fSeJaExisteTabela("ESO_TEMP_GRUPO1") = False Then
            vProcesso = "Criando ESO_TEMP_GRUPO1"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_TEMP_GRUPO1 ("
            sSql = sSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 50, True, 0)
            sSql = sSql & "Operacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Constraint PK_ESO_TEMP "
            sSql = sSql & "Primary Key(NroEstacao, CodEmpresa, idEvento)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            PilhaRetorno.Push(4) : GoTo ExecutaSql
        End If
LabResume4:
        ' The outer check skips the change when ESO_S1200_REMUN is absent, instead of letting
        ' ALTER TABLE fail. Four columns are added in one statement but only cnpjEmpregAnt is
        ' checked, so if it exists the other three are taken as present.
        If fSeJaExisteTabela("ESO_S1200_REMUN") Then
            If fSeJaExisteColuna("ESO_S1200_REMUN", "cnpjEmpregAnt") = False Then
                vProcesso = "Alterando ESO_S1200_REMUN"
                sSql = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
                sSql = sSql & "cnpjEmpregAnt " & fTpDado(10, 20, False, 3)
                sSql = sSql & "matricAnt " & fTpDado(10, 50, False, 3)
                sSql = sSql & "dtAdm " & fTpDado(8, 0, False, 3)
                sSql = sSql & "obsInfoCompl " & fTpDado(10, 255, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(5) : GoTo ExecutaSql
            End If
        End If
LabResume5:
        ' The same tpDep column, with the same fTpDado arguments, is added in separate steps to
        ' the S1200, S1202, S2299 and S2399 PLSAUOPDP tables, with tags 6, 7, 15 and 17.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC_PLSAUOPDP", "tpDep") = False Then
                vProcesso = "Alterando ESO_S1200_REMUN_REC_PLSAUOPDP"
                sSql = "ALTER TABLE ESO_S1200_REMUN_REC_PLSAUOPDP" & sInc & sAP
                sSql = sSql & "tpDep " & fTpDado(10, 2, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(6) : GoTo ExecutaSql
            End If
        End If
LabResume6:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then
            If fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PLSAUOPDP", "tpDep") = False Then
                vProcesso = "Alterando ESO_S1202_RMRPPS_REC_PLSAUOPDP"
                sSql = "ALTER TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP" & sInc & sAP
                sSql = sSql & "tpDep " & fTpDado(10, 2, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(7) : GoTo ExecutaSql
            End If
        End If
LabResume7:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            ' Only compAcConv is checked; remunSuc is added in the same statement and assumed
            ' present whenever compAcConv is.
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "compAcConv") = False Then
                vProcesso = "Alterando ESO_S1200_REMUN_REC_PA"
                sSql = "ALTER TABLE ESO_S1200_REMUN_REC_PA" & sInc & sAP
                sSql = sSql & "compAcConv " & fTpDado(10, 7, False, 3)
                sSql = sSql & "remunSuc " & fTpDado(10, 1, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(8) : GoTo ExecutaSql
            End If
        End If
LabResume8:
        ' FICHAFINANC_HEADER and PARAMCALC receive the same pair of columns with fih and pcl
        ' prefixes. Neither table is checked first. Here the remunSuc column uses fTpDado(3, 0,
        ' ...), not the fTpDado(10, 1, ...) used in ESO_S1200_REMUN_REC_PA.
        If fSeJaExisteColuna("FICHAFINANC_HEADER", "fihEScompAcConv") = False Then
            vProcesso = "Alterando FICHAFINANC_HEADER"
            sSql = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            sSql = sSql & "fihEScompAcConv " & fTpDado(10, 7, False, 3)
            sSql = sSql & "fihESremunSuc " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            PilhaRetorno.Push(9) : GoTo ExecutaSql
        End If
LabResume9:
        If fSeJaExisteColuna("PARAMCALC", "pclEScompAcConv") = False Then
            vProcesso = "Alterando PARAMCALC"
            sSql = "ALTER TABLE PARAMCALC" & sInc & sAP
            sSql = sSql & "pclEScompAcConv " & fTpDado(10, 7, False, 3)
            sSql = sSql & "pclESremunSuc " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            PilhaRetorno.Push(10) : GoTo ExecutaSql
        End If
LabResume10:
        ' An existing ESO_AFAST_TEMPORARIO is always dropped, so the next step rebuilds it with
        ' the layout below on every run, and any rows it held are lost.
        If fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            sSql = "DROP TABLE ESO_AFAST_TEMPORARIO" : PilhaRetorno.Push(11) : GoTo ExecutaSql
        End If
LabResume11:
        ' After the drop this check is False again, so the table is recreated. On a first run no
        ' drop happens and the check is False anyway.
        If fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") = False Then
            vProcesso = "Criando ESO_AFAST_TEMPORARIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMPORARIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "CodMotivo " & fTpDado(10, 2, True, 0)
            sSql = sSql & "TpOcrAfast " & fTpDado(3, 0, True, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 50, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSql = sSql & "codCateg " & fTpDado(10, 3, False, 0)
            sSql = sSql & "dtAfastamento " & fTpDado(8, 0, False, 0)
            sSql = sSql & "codMotAfastamento " & fTpDado(10, 2, False, 0)
            sSql = sSql & "infoMesmoMtv " & fTpDado(10, 1, False, 0)
            sSql = sSql & "tpAcidenteTransito " & fTpDado(3, 0, False, 0)
            sSql = sSql & "observacaoAf1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacaoAf2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacaoAf3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacaoAf4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "codCID " & fTpDado(10, 10, False, 0)
            sSql = sSql & "qtdDiasAfastamento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(10, 80, False, 0)
            sSql = sSql & "ideOC " & fTpDado(3, 5, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(10, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(10, 2, False, 0)
            sSql = sSql & "cnpjCessionario " & fTpDado(10, 20, False, 0)
            sSql = sSql & "infoOnus " & fTpDado(3, 0, False, 0)
            sSql = sSql & "cnpjSindicato " & fTpDado(10, 20, False, 0)
            sSql = sSql & "infoOnusRemuneracao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "RetifOrigRetif " & fTpDado(3, 0, False, 0)
            sSql = sSql & "RetifTpProc " & fTpDado(3, 0, False, 0)
            sSql = sSql & "RetifNrProc " & fTpDado(10, 50, False, 0)
            sSql = sSql & "dtRetorno " & fTpDado(8, 0, False, 0)
            sSql = sSql & "codMotAfastamentoRet " & fTpDado(10, 2, False, 0)
            sSql = sSql & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            sSql = sSql & "Constraint PK_ESO_AFATEMP "
            ' The eight key columns are the ones declared with True in the column list,
            ' chvIdentificacao included.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, CodMotivo, TpOcrAfast)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            PilhaRetorno.Push(12) : GoTo ExecutaSql
' Tag 12 returns here only after a fresh CREATE, so IDX_S2230 is rebuilt each time the table is
' rebuilt.
LabResume12:
            vProcesso = "Criando Indice ID de ESO_AFAST_TEMPORARIO"
            sSql = "CREATE INDEX IDX_S2230 ON ESO_AFAST_TEMPORARIO(IdEvento)"
            If mClasseBD = 1 Then
                sSql = sSql & " TABLESPACE " & gsTSINDEX
            End If
            PilhaRetorno.Push(13) : GoTo ExecutaSql
        End If
LabResume13:
        ' Unlike the cadIni step, this one tests for ESO_CAD_TRABALHADOR before checking the
        ' column.
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "clauAsseg") = False Then
                vProcesso = "Alterando ESO_CAD_TRABALHADOR"
                sSql = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
                sSql = sSql & "clauAsseg " & fTpDado(10, 1, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(14) : GoTo ExecutaSql
            End If
        End If
LabResume14:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_PLSAUOPDP") Then
            If fSeJaExisteColuna("ESO_S2299_REMUN_REC_PLSAUOPDP", "tpDep") = False Then
                vProcesso = "Alterando ESO_S2299_REMUN_REC_PLSAUOPDP"
                sSql = "ALTER TABLE ESO_S2299_REMUN_REC_PLSAUOPDP" & sInc & sAP
                sSql = sSql & "tpDep " & fTpDado(10, 2, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(15) : GoTo ExecutaSql
            End If
        End If
LabResume15:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_PA") Then
            ' Here compAcConv passes 4 as the last fTpDado argument, where the S1200 version of
            ' the column passes 3.
            If fSeJaExisteColuna("ESO_S2299_REMUN_REC_PA", "compAcConv") = False Then
                vProcesso = "Alterando ESO_S2299_REMUN_REC_PA"
                sSql = "ALTER TABLE ESO_S2299_REMUN_REC_PA" & sInc & sAP
                sSql = sSql & "compAcConv " & fTpDado(10, 7, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(16) : GoTo ExecutaSql
            End If
        End If
LabResume16:
        If fSeJaExisteTabela("ESO_S2399_REMUN_REC_PLSAUOPDP") Then
            If fSeJaExisteColuna("ESO_S2399_REMUN_REC_PLSAUOPDP", "tpDep") = False Then
                vProcesso = "Alterando ESO_S2399_REMUN_REC_PLSAUOPDP"
                sSql = "ALTER TABLE ESO_S2399_REMUN_REC_PLSAUOPDP" & sInc & sAP
                sSql = sSql & "tpDep " & fTpDado(10, 2, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(17) : GoTo ExecutaSql
            End If
        End If
LabResume17:
        ' Created only when missing, with one row per CodEmpresa, CodHorario and DiaSemana. Its
        ' tag 18 is the last; ExecutaSql sends it to EcranLegenda instead of to a LabResume label.
        If fSeJaExisteTabela("RGL_HORARIO_DIA_VARIAVEL") = False Then
            vProcesso = "Criando RGL_HORARIO_DIA_VARIAVEL"
            sSql = "CREATE " & mTableComplemento & " TABLE RGL_HORARIO_DIA_VARIAVEL ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "CodHorario " & fTpDado(10, 8, True, 0)
            sSql = sSql & "DiaSemana " & fTpDado(4, 0, True, 0)
            sSql = sSql & "HoraInicioTurno1 " & fTpDado(10, 4, False, 0)
            sSql = sSql & "HoraFimTurno1 " & fTpDado(10, 4, False, 0)
            sSql = sSql & "HoraInicioTurno2 " & fTpDado(10, 4, False, 0)
            sSql = sSql & "HoraFimTurno2 " & fTpDado(10, 4, False, 0)
            sSql = sSql & "Descanso " & fTpDado(4, 0, False, 0)
            sSql = sSql & "HorasDia " & fTpDado(7, 0, False, 0)
            sSql = sSql & "ESTpIntervVariavel " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTpIntervFx1Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx1Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx2Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx2Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx3Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx3Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx4Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx4Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx5Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx5Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx6Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx6Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx7Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx7Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx8Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx8Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx9Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx9Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx10Ini " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESTpIntervFx10Fim " & fTpDado(10, 4, False, 0)
            sSql = sSql & "ESdurInterv0 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv1 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv2 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv3 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv4 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv5 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv6 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv7 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv8 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv9 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurInterv10 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESdurJornada " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo0 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo1 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo2 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo3 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo4 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo5 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo6 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo7 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo8 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo9 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "ESTipoIntervalo10 " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Constraint PK_HOR_VAR "
            sSql = sSql & "Primary Key(CodEmpresa, CodHorario, DiaSemana)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            PilhaRetorno.Push(18) : GoTo ExecutaSql
        End If
' Reached either by tag 18 or by falling through when RGL_HORARIO_DIA_VARIAVEL already exists.
EcranLegenda:
        ' Updates 743, 760 and 773 run in that order, each only while the previous one returned an
        ' empty string. The first non-empty result ends the update.
        fSvcPack775 = fSvcPack743()
        If fSvcPack775 = "" Then fSvcPack775 = fSvcPack760()
        If fSvcPack775 = "" Then fSvcPack775 = fSvcPack773()
        If fSvcPack775 <> "" Then GoTo Finaliza

        fSvcPack775 = ""

        vProcesso = "Atualizando Tipo de Dependente eSocial"
        ' Progress here reflects only the statements executed above. For example, 3 executed
        ' statements give CShort(3 * 5.56) = 17.
        iRet = oProg.CR_SetProgresso(vProcesso, CShort(iPasso * dPasso))
        ' Cleared first so that a message left by earlier code is not taken as one from this call.
        mMsgErro = ""
        ' A False result alone is not treated as failure. The update stops only when the call also
        ' leaves text in mMsgErro, which then becomes the return value.
        If Not fAtualizaTipoDependESoclialV23() AndAlso mMsgErro <> "" Then
            fSvcPack775 = mMsgErro
            GoTo Finaliza
        End If

Finaliza:
        ' Reached on success, on a chained failure, on refused tablespaces and via Resume
        ' Finaliza, so each of these paths closes the progress window.
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' The message carries the error number and description, the current vProcesso and the full
        ' statement text, so the user can see which DDL failed.
        vMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
               "Processo: " & vProcesso & vbCrLf & sSql
        ' Yes resumes at the statement after the one that failed. When mHdlADO.Execute is the call
        ' that failed, ExecutaSql still advances progress and pops the tag, so the run moves on to
        ' the next step without that change.
        If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' No makes the message the function result. Resume Finaliza clears the error state before
        ' the progress window is closed.
        fSvcPack775 = vMsg
        Resume Finaliza

' Shared runner for all steps. It expects sSql and vProcesso to be set and exactly one tag on
' PilhaRetorno.
ExecutaSql:
        AtualizaPostgres(sSql)
        ' Execution happens on mHdlADO, after sSql has been passed to AtualizaPostgres.
        mHdlADO.Execute(sSql)
        ' When mClasseBD is 0, each CREATE TABLE is followed by sSetPermiteStrNula on the new
        ' table. ALTER, DROP and CREATE INDEX text lacks the searched prefix and skips this.
        If mClasseBD = 0 Then
            iRet = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iRet <> 0 Then
                vPos = InStr(sSql, "(")
                ' The name is the text between the prefix and the first "(". The start is iRet
                ' plus the prefix length, and the count is vPos minus that start. For CREATE <c>
                ' TABLE ESO_TEMP_GRUPO1 ( the slice is ' ESO_TEMP_GRUPO1 ', and Trim leaves
                ' ESO_TEMP_GRUPO1.
                vObjeto = Trim(Mid(sSql, iRet + Len("CREATE " & mTableComplemento & " TABLE"), (vPos - iRet - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(vObjeto)
            End If
        End If

        ' Counted after execution, or after a failure the user chose to skip, so a skipped failure
        ' still moves the bar.
        iPasso += 1
        iRet = oProg.CR_SetProgresso(vProcesso, CShort(iPasso * dPasso))
        VB6Methods.DoEvents6()

        ' An empty stack means ExecutaSql was entered without a tag, so no return point is known.
        ' Raising error 3 hands control to Trata_Erro instead of continuing blindly.
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Each tag returns to the label right after the step that pushed it. Adding a step needs a
        ' new tag, a matching Case and a new statement count in dPasso, so that progress still
        ' ends at 100.
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo LabResume1
            Case 2 : GoTo LabResume2
            Case 3 : GoTo LabResume3
            Case 4 : GoTo LabResume4
            Case 5 : GoTo LabResume5
            Case 6 : GoTo LabResume6
            Case 7 : GoTo LabResume7
            Case 8 : GoTo LabResume8
            Case 9 : GoTo LabResume9
            Case 10 : GoTo LabResume10
            Case 11 : GoTo LabResume11
            Case 12 : GoTo LabResume12
            Case 13 : GoTo LabResume13
            Case 14 : GoTo LabResume14
            Case 15 : GoTo LabResume15
            Case 16 : GoTo LabResume16
            Case 17 : GoTo LabResume17
            Case 18 : GoTo EcranLegenda
        End Select

    End Function

End Module
