' Applies a fixed sequence of database schema changes for update 774 while showing a progress
' window, and returns an empty string on success or an error text when the user aborts or no
' tablespaces are given. Most steps check the catalog with fSeJaExisteTabela or fSeJaExisteColuna,
' build one statement in sSQL, push the number of the label to return to, and jump to a single
' EXECUTA block. That block runs the statement, advances the progress bar, pops the number and
' jumps back, so the steps work like subroutine calls sharing sSQL, sProcesso and the counter
' Indice. The closing UPDATE always runs, and the value 14 it pushes leads to the normal exit.
Partial Module Pack2

    Function fSvcPack774() As String

        ' Return-point stack. Each step pushes the number of its FIM_n label before jumping to
        ' COMANDO, and EXECUTA pops it to jump back. Every push is followed at once by an
        ' execution and a pop, so it never holds more than one entry.
        Dim stack As New Stack(Of Integer)()
        ' Any runtime error, including a failed statement, goes to TrataErro, which lets the user
        ' skip it or abort.
        On Error GoTo TrataErro

        Dim iPosFim As Short
        Dim sSQL As String = ""
        Dim iPosIni As Short
        Dim sNomeTabela As String = ""
        Dim sProcesso As String = ""
        Dim sMsg As String = ""
        ' Counts the statements actually executed and drives the progress value; skipped steps do
        ' not advance it.
        Dim Indice As Short
        Dim Vl_Perc As Double
        '--------------------------------------
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 774"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' The first progress call sends one share (100 / 14). Each executed statement then sends
        ' Indice * Vl_Perc, for example about 21 after the third.
        Vl_Perc = 100 / 14
        Indice = 0
        ' The first share is shown before any check runs; CShort turns about 7.14 into 7.
        CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(Vl_Perc * 1))
        VBLibrary.VB6Methods.DoEvents6()

        'Criação de tablespaces (tabelas e indices)
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            ' Shown modally (style 1), so gfTSStatus is checked only after the dialog closes.
            SPTablespace.Show(1, Nothing)
            ' Anything other than True aborts before any statement runs. The progress window is
            ' closed here because this exit bypasses FIM.
            If gfTSStatus <> True Then
                fSvcPack774 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills sAlt, sInc, sAP and sFP, which are spliced into every ALTER: sAlt or sInc after
        ' the table name, sAP before the column list and sFP after it.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only codConv0 is tested. If it exists, the whole group codConv0 to codConv9 is treated
        ' as present and the step is skipped; if the table is missing, nothing is added.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC") Then
            If fSeJaExisteColuna("ESO_S1200_REMUN_REC", "codConv0") = False Then
                sProcesso = "Alterando ESO_S1200_REMUN_REC"
                sSQL = "ALTER TABLE ESO_S1200_REMUN_REC" & sInc & sAP
                ' Entries are joined with no separator of their own, so any delimiter between
                ' columns comes from what fTpDado returns. In the multi-column ALTER steps its
                ' last argument is 3 for each column but the final one, which gets 4.
                sSQL = sSQL & "codConv0 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv1 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv2 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv3 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv4 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv5 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv6 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv7 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv8 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv9 " & fTpDado(10, 30, False, 4)
                sSQL = sSQL & sFP
                ' Push the return point, then run the statement; EXECUTA pops 1 and resumes at
                ' FIM_1.
                stack.Push(1)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_1:
        '-----------------------------------------------------------------------
        'Criação de Tabela RGL_HIST_CONV_INTERM
        If Not fSeJaExisteTabela("RGL_HIST_CONV_INTERM") Then
            sProcesso = "Criando RGL_HIST_CONV_INTERM"
            ' CREATE statements pass 0 as fTpDado's last argument, and the third argument is True
            ' exactly for the columns later named in the primary key.
            sSQL = "CREATE " & mTableComplemento & " TABLE RGL_HIST_CONV_INTERM ("
            sSQL = sSQL & "hciCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "hciCodConv " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "hciDataInicio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "hciDataFinal " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "hciCodHorContrat " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "hciDscJornada1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "hciDscJornada2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "hciDscJornada3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "hciDscJornada4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "hciLocTrabIndLocal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "hciLocTrabTpLogradouro " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "hciLocTrabDescLogradouro " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "hciLocTrabNrLogradouro " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "hciLocTrabComplemento " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "hciLocTrabBairro " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "hciLocTrabCep " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "hciLocTrabCodMunicipio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "hciLocTrabMunicipio " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "hciLocTrabUF " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "hciCodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "hciNroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "hciNroMatrExterno " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "hciNroRegistro " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "hciHabilitado " & fTpDado(3, 0, False, 0)
            ' The constraint follows directly after the last column entry, again with no separator
            ' added here.
            sSQL = sSQL & "Constraint PK_RGHSCONV "
            sSQL = sSQL & "Primary Key(hciCodPessoa,hciCodConv)"
            ' For mClasseBD 1 the primary key index goes to gsTSINDEX and the table to gsTSDADOS,
            ' the names collected at the start. Other classes just close the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            stack.Push(2)
            GoTo COMANDO
        End If
        '-----------------------------------------------------------------------
FIM_2:
        '-----------------------------------------------------------------------
        'Criação de Tabela ESO_S2260_CONVTRABINTERM
        If Not fSeJaExisteTabela("ESO_S2260_CONVTRABINTERM") Then
            sProcesso = "Criando ESO_S2260_CONVTRABINTERM"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2260_CONVTRABINTERM ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "codConv " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "dtInicio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtFim " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "codHorContrat " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dscJornada1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "dscJornada2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "dscJornada3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "dscJornada4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "LocalTrabindLocal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "LocalTrabtpLograd " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "LocalTrabdscLograd " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "LocalTrabnrLograd " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "LocalTrabcomplem " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "LocalTrabbairro " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "LocalTrabcep " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "LocalTrabcodMunic " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "LocalTrabuf " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S2260 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, codConv)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            stack.Push(3)
            GoTo COMANDO
        Else
            ' When the table already exists, the index step at FIM_3 is skipped too, so IDX_S2260
            ' is only built right after this step creates the table.
            GoTo FIM_4
        End If
        '-----------------------------------------------------------------------
FIM_3:
        '-----------------------------------------------------------------------
        'Criação de Indice de Tabela ESO_S2260_CONVTRABINTERM
        sProcesso = "Criando Indice ID de ESO_S2260_CONVTRABINTERM"
        ' Reached only when the pop of 3 returns here. With mClasseBD 1 the index is placed in
        ' gsTSINDEX.
        sSQL = "CREATE INDEX IDX_S2260 ON ESO_S2260_CONVTRABINTERM(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If
        stack.Push(4)
        GoTo COMANDO
        '-----------------------------------------------------------------------
FIM_4:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_CAD_TRABALHADOR
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "descSalVariavel") Then
            sProcesso = "Alterando ESO_CAD_TRABALHADOR"
            sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sAlt & sAP
            sSQL = sSQL & "descSalVariavel " & fTpDado(10, 255, False, 2)
            sSQL = sSQL & sFP
            stack.Push(5)
            GoTo COMANDO
        End If
        '-----------------------------------------------------------------------
FIM_5:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_CAD_TRABALHADOR
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            ' Adds obsContrTrab0 to obsContrTrab3 only if the first of them is absent;
            ' obsContrTrab4 to obsContrTrab20 are handled separately at FIM_12.
            If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "obsContrTrab0") = False Then
                sProcesso = "Alterando ESO_CAD_TRABALHADOR"
                sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
                sSQL = sSQL & "obsContrTrab0 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab1 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab2 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab3 " & fTpDado(10, 255, False, 4)
                sSQL = sSQL & sFP
                stack.Push(6)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_6:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_CAD_TRABALHADOR
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "cpfSubstituidoDom") = False Then
                sProcesso = "Alterando ESO_CAD_TRABALHADOR"
                sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
                sSQL = sSQL & "cpfSubstituidoDom " & fTpDado(10, 20, False, 3)
                sSQL = sSQL & "matricAntDom " & fTpDado(10, 50, False, 3)
                sSQL = sSQL & "dtTransfDom " & fTpDado(8, 0, False, 4)
                sSQL = sSQL & sFP
                stack.Push(7)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_7:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_S2299_REMUN
        If fSeJaExisteTabela("ESO_S2299_REMUN") Then
            If fSeJaExisteColuna("ESO_S2299_REMUN", "cpfSubstitutoTransf") = False Then
                sProcesso = "Alterando ESO_S2299_REMUN"
                sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
                sSQL = sSQL & "cpfSubstitutoTransf " & fTpDado(10, 20, False, 3)
                sSQL = sSQL & "dtNasctoTransf " & fTpDado(8, 0, False, 4)
                sSQL = sSQL & sFP
                stack.Push(8)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_8:
        '-----------------------------------------------------------------------
        'Alterar tabela SELECAO_RESCISAO
        If fSeJaExisteColuna("SELECAO_RESCISAO", "rscConsIdConsig") = False Then
            sProcesso = "Alterando SELECAO_RESCISAO"
            sSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            sSQL = sSQL & "rscConsIdConsig " & fTpDado(10, 1, False, 3)
            sSQL = sSQL & "rscConsInsConsig " & fTpDado(10, 15, False, 3)
            sSQL = sSQL & "rscConsNrContr " & fTpDado(10, 30, False, 4)
            sSQL = sSQL & sFP
            stack.Push(9)
            GoTo COMANDO
        End If
        '-----------------------------------------------------------------------
FIM_9:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_S2299_REMUN
        If fSeJaExisteTabela("ESO_S2299_REMUN") Then
            If fSeJaExisteColuna("ESO_S2299_REMUN", "idConsig") = False Then
                sProcesso = "Alterando ESO_S2299_REMUN"
                sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
                sSQL = sSQL & "idConsig " & fTpDado(10, 1, False, 3)
                sSQL = sSQL & "insConsig " & fTpDado(10, 10, False, 3)
                sSQL = sSQL & "nrContr " & fTpDado(10, 20, False, 4)
                sSQL = sSQL & sFP
                stack.Push(10)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_10:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_S2299_REMUN_REC
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC") Then
            If fSeJaExisteColuna("ESO_S2299_REMUN_REC", "codConv0") = False Then
                sProcesso = "Alterando ESO_S2299_REMUN_REC"
                sSQL = "ALTER TABLE ESO_S2299_REMUN_REC" & sInc & sAP
                sSQL = sSQL & "codConv0 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv1 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv2 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv3 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv4 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv5 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv6 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv7 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv8 " & fTpDado(10, 30, False, 3)
                sSQL = sSQL & "codConv9 " & fTpDado(10, 30, False, 4)
                sSQL = sSQL & sFP
                stack.Push(11)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_11:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_CAD_TRABALHADOR
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "mtvAlter") = False Then
                sProcesso = "Alterando ESO_CAD_TRABALHADOR"
                sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
                sSQL = sSQL & "mtvAlter " & fTpDado(3, 0, False, 4)
                sSQL = sSQL & sFP
                stack.Push(12)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_12:
        '-----------------------------------------------------------------------
        'Alterar tabela ESO_CAD_TRABALHADOR
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            ' Tests only obsContrTrab4 as the marker for the whole range up to obsContrTrab20,
            ' added in one statement.
            If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "obsContrTrab4") = False Then
                sProcesso = "Alterando ESO_CAD_TRABALHADOR"
                sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
                sSQL = sSQL & "obsContrTrab4 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab5 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab6 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab7 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab8 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab9 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab10 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab11 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab12 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab13 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab14 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab15 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab16 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab17 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab18 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab19 " & fTpDado(10, 255, False, 3)
                sSQL = sSQL & "obsContrTrab20 " & fTpDado(10, 255, False, 4)
                sSQL = sSQL & sFP
                stack.Push(13)
                GoTo COMANDO
            End If
        End If
        '-----------------------------------------------------------------------
FIM_13:
        '-----------------------------------------------------------------------
        sSQL = "UPDATE PESSOA_PESS SET"
        ' Final, unconditional step with no schema check, so it runs on every call. It blanks the
        ' seven PESESExt address fields on rows whose country and street fields count as empty.
        sSQL = sSQL & " PESESExtPaisResidencia = '', "
        sSQL = sSQL & " PESESExtDescLogradouro = '',"
        sSQL = sSQL & " PESESExtNrLogradouro = '',"
        sSQL = sSQL & " PESESExtComplemento = '',"
        sSQL = sSQL & " PESESExtBairro = '',"
        sSQL = sSQL & " PESESExtNomeCidade = '',"
        sSQL = sSQL & " PESESExtCodPostal = ''"
        ' For mClasseBD other than 1, both null and '' count as empty; for 1, only Is Null is
        ' tested.
        If mClasseBD <> 1 Then
            sSQL = sSQL & " WHERE (PESESExtPaisResidencia Is Null or PESESExtPaisResidencia = '')"
            sSQL = sSQL & " AND (PESESExtDescLogradouro Is Null or PESESExtDescLogradouro = '')"
        Else
            sSQL = sSQL & " WHERE PESESExtPaisResidencia Is Null"
            sSQL = sSQL & " AND PESESExtDescLogradouro Is Null"
        End If
        ' After this push control falls straight through COMANDO into EXECUTA, and popping 14
        ' leads to FIM_14, the success exit.
        stack.Push(14)

COMANDO:
        GoTo EXECUTA

FIM_14:
        '-----------------------------------------------------------------------
        fSvcPack774 = ""
' Shared exit for success and for an abort chosen in TrataErro through Resume FIM; the progress
' window is closed here on both paths.
FIM:
        CRRotinas.oProg.CR_Termina()

        ' Keeps the normal path from running into the error handler and EXECUTA below.
        Exit Function

TrataErro:
        ' The message carries the error number, the description, the current step label and the
        ' failing SQL, so the user can judge whether to continue.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
               "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes at the statement after the one that failed. If Execute failed, EXECUTA still
        ' advances the progress and pops the return point, so the sequence moves on to the next
        ' step. No returns the message as the function result.
        If VBLibrary.VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack774 = sMsg
            Resume FIM
        End If

EXECUTA:
        ' Every statement goes through AtualizaPostgres before mHdlADO executes it.
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        ' After a CREATE TABLE when mClasseBD is 0, the new table's name is cut out of sSQL and
        ' passed to sSetPermiteStrNula. Only steps 2 and 3 match, since the index and ALTER
        ' statements lack this prefix; InStr gives 0 for them, which the If treats as False.
        If mClasseBD = 0 Then
            iPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni Then
                iPosFim = InStr(sSQL, "(")
                ' With a prefix of length L found at position p and the first "(" at position q,
                ' Mid starts at p + L and takes q - p - L characters. For "CREATE ... TABLE
                ' RGL_HIST_CONV_INTERM (" the trimmed result is RGL_HIST_CONV_INTERM.
                sNomeTabela = Trim(Mid(sSQL, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Counts only executed statements, so if just the final UPDATE runs the bar shows 1 *
        ' 7.14, about 7, before closing. iPosIni is reused to hold the return value of
        ' CR_SetProgresso and is reset before it is read again.
        Indice = Indice + 1
        iPosIni = CRRotinas.oProg.CR_SetProgresso(sProcesso, Indice * Vl_Perc)
        VBLibrary.VB6Methods.DoEvents6()

        ' EXECUTA is only meant to be reached after a push; an empty stack raises an error so
        ' control passes to TrataErro.
        If stack.Count() = 0 Then Err.Raise(3)
        ' Each popped number jumps back to the label just after the step that pushed it.
        Select Case stack.Pop()
            Case 1
                GoTo FIM_1
            Case 2
                GoTo FIM_2
            Case 3
                GoTo FIM_3
            Case 4
                GoTo FIM_4
            Case 5
                GoTo FIM_5
            Case 6
                GoTo FIM_6
            Case 7
                GoTo FIM_7
            Case 8
                GoTo FIM_8
            Case 9
                GoTo FIM_9
            Case 10
                GoTo FIM_10
            Case 11
                GoTo FIM_11
            Case 12
                GoTo FIM_12
            Case 13
                GoTo FIM_13
            Case 14
                GoTo FIM_14
        End Select

    End Function

End Module
