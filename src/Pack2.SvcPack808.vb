' Brings a database schema up to service pack 808. It creates two tables, each with an IdEvento
' index, and a third table, and it adds columns to existing tables; each step runs only when a
' table or column lookup shows the object is missing. It then runs fSvcPack809 to fSvcPack811 and
' records 808 in SIS_CONTROLE_SERVICO. Each step builds one statement in sSql, sets sMensagem,
' pushes the number of the step that follows and jumps to Executar. Executar runs the statement,
' moves the progress bar and pops that number to jump to the next label, so the stack holds at
' most one entry and serves as a return address. Any runtime error goes to TrataErro, where the
' user chooses to go on or stop.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Returns an empty string only when it reaches Finaliza, that is, after the control row is
    ''' inserted. Otherwise it returns the tablespace message, the text from a chained pack, or the
    ''' error text the user chose to stop on.
    ''' </summary>
    Function fSvcPack808() As String
        Dim sSql As String = ""
        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = "", sTabela As String = ""
        ' Holds the step number that Executar pops to choose where to go next. Each push is
        ' followed at once by GoTo Executar, which pops it, so the stack is empty again before the
        ' next push.
        Dim stlSql As New Stack(Of Int32)
        Dim sMsgErro As String = ""

        On Error GoTo TrataErro

        ' Holds the position of the CREATE prefix inside Executar, and is then reused to hold the
        ' value returned by CR_SetProgresso.
        Dim iIx As Int16
        Dim iFim As Int16
        ' Progress step per statement: 100 / 26, about 3.846, because 26 is the highest step
        ' number pushed, the one for the final INSERT.
        Dim dCount As Double
        Dim iContProc As Int16
        Dim sMensagem As String = ""

        ' The progress window is set up before the first CR_SetProgresso call. Termina calls
        ' CR_Termina on every exit path.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 808"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        dCount = 100 / 26
        iContProc = 0

        ' The first tick is CShort(3.846), which rounds to 4, before any statement runs. iContProc
        ' still starts at 0, so the first executed statement also lands at 4.
        oProg.CR_SetProgresso("Verificação", CShort(dCount * 1))
        VB6Methods.DoEvents6()

        ' For mClasseBD 1, every CREATE below appends gsTSINDEX and gsTSDADOS. The dialog is shown
        ' only when either one is blank, and the pack stops if it comes back with gfTSStatus
        ' False.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sMensagem = "Solicitação Tablespaces"
            ' The dialog is shown with mode 1, so gfTSStatus is read only after it closes.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack808 = "Tablespaces não informadas!"
                ' Leaves through Termina with the message as the result, so nothing in the schema
                ' has been touched yet.
                GoTo Termina
            End If
        End If

        ' Fills sInc, sAP and sFP, which wrap the column list of every ALTER below, so
        ' it must run before the first ALTER is built.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '-*- Inicia tratamento para todos bancos
        If Not fSeJaExisteTabela("ESO_S5003_FGTS_TRAB") Then
            ' The first CREATE runs only when the table is absent. Its index step at VL0 is
            ' reached only through push 1, so an existing table never gets its index recreated.
            sMensagem = "Criando ESO_S5003_FGTS_TRAB"
            ' The text must start with exactly "CREATE " & mTableComplemento & " TABLE", because
            ' Executar searches for that same prefix to cut out the table name.
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S5003_FGTS_TRAB ("
            sSql = sSql & "ChaveSequencia " & fTpDado(4, 0, True, 0)          '1
            sSql = sSql & "nrRecArqBase " & fTpDado(10, 50, True, 0)           '2
            sSql = sSql & "IdEvento " & fTpDado(10, 50, False, 0)              '3
            sSql = sSql & "perApur " & fTpDado(10, 7, False, 0)               '4
            sSql = sSql & "tpInsc " & fTpDado(3, 0, False, 0)                 '5
            sSql = sSql & "nrInsc " & fTpDado(10, 20, False, 0)                '6
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)               '7
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)               '8
            sSql = sSql & "dtVenc " & fTpDado(8, 0, False, 0)                 '9
            sSql = sSql & "tpInscEstab " & fTpDado(3, 0, False, 0)            '10
            sSql = sSql & "nrInscEstab " & fTpDado(10, 20, False, 0)           '11
            sSql = sSql & "codLotacao " & fTpDado(10, 30, False, 0)            '12
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)             '13
            sSql = sSql & "codCateg " & fTpDado(3, 0, False, 0)               '14
            sSql = sSql & "dtAdm " & fTpDado(8, 0, False, 0)                  '15
            sSql = sSql & "dtDeslig " & fTpDado(8, 0, False, 0)               '16
            sSql = sSql & "dtInicio " & fTpDado(8, 0, False, 0)               '17
            sSql = sSql & "mtvDeslig " & fTpDado(10, 2, False, 0)              '18
            sSql = sSql & "dtTerm " & fTpDado(8, 0, False, 0)                 '19
            sSql = sSql & "mtvDesligTSV " & fTpDado(10, 2, False, 0)           '20
            sSql = sSql & "tpValor " & fTpDado(3, 0, False, 0)                '21
            sSql = sSql & "remFGTS " & fTpDado(7, 0, False, 0)                '22
            sSql = sSql & "perRef " & fTpDado(10, 7, False, 0)                '23
            sSql = sSql & "tpValorE " & fTpDado(3, 0, False, 0)               '24
            sSql = sSql & "remFGTSE " & fTpDado(7, 0, False, 0)               '25
            sSql = sSql & "matriculaDPS " & fTpDado(10, 30, False, 0)          '26
            sSql = sSql & "codCategDPS " & fTpDado(3, 0, False, 0)            '27
            sSql = sSql & "tpDps " & fTpDado(3, 0, False, 0)                  '28
            sSql = sSql & "dpsFGTS " & fTpDado(7, 0, False, 0)                '29
            sSql = sSql & "perRefPerAntE " & fTpDado(10, 7, False, 0)         '30
            sSql = sSql & "tpDpsPerAntE " & fTpDado(3, 0, False, 0)           '31
            sSql = sSql & "dpsFGTSPerAntE " & fTpDado(7, 0, False, 0)         '32
            sSql = sSql & "GrupoRetorno " & fTpDado(10, 50, False, 0)          '33
            sSql = sSql & "Constraint PK_S5003 "
            sSql = sSql & "Primary Key(ChaveSequencia, nrRecArqBase )"
            ' For mClasseBD 1, the index tablespace goes inside the parentheses after the key and
            ' the data tablespace goes after the closing one. Other classes just close the list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Executar pops 1 and jumps to VL0, so the index is created right after its table.
            stlSql.Push(1)
            GoTo Executar
        Else
            ' When the table already exists, the index at VL0 is skipped as well.
            GoTo VL1
        End If
VL0:
        sMensagem = "Criando Indice ID de ESO_S5003_FGTS_TRAB"
        ' Placed in gsTSINDEX for mClasseBD 1, matching the primary key index of the table.
        sSql = "CREATE INDEX IDX_S5003 ON ESO_S5003_FGTS_TRAB(IdEvento)"
        If mClasseBD = 1 Then
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        stlSql.Push(2)
        GoTo Executar
VL1:
        If Not fSeJaExisteTabela("ESO_S5013_FGTS_CONTR") Then
            sMensagem = "Criando ESO_S5013_FGTS_CONTR"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S5013_FGTS_CONTR ("
            sSql = sSql & "ChaveSequencia " & fTpDado(4, 0, True, 0)          '1
            sSql = sSql & "nrRecArqBase " & fTpDado(10, 50, True, 0)           '2
            sSql = sSql & "IdEvento " & fTpDado(10, 50, False, 0)              '3
            sSql = sSql & "perApur " & fTpDado(10, 7, False, 0)               '4
            sSql = sSql & "tpInsc " & fTpDado(3, 0, False, 0)                 '5
            sSql = sSql & "nrInsc " & fTpDado(10, 20, False, 0)                '6
            sSql = sSql & "indExistInfo " & fTpDado(3, 0, False, 0)           '7
            sSql = sSql & "tpValor " & fTpDado(3, 0, False, 0)                '8
            sSql = sSql & "baseFGTS " & fTpDado(7, 0, False, 0)               '9
            sSql = sSql & "perRef " & fTpDado(10, 7, False, 0)                '10
            sSql = sSql & "tpValorE " & fTpDado(3, 0, False, 0)               '11
            sSql = sSql & "baseFGTSE " & fTpDado(7, 0, False, 0)              '12
            sSql = sSql & "tpDps " & fTpDado(3, 0, False, 0)                  '13
            sSql = sSql & "vrFGTS " & fTpDado(7, 0, False, 0)                 '14
            sSql = sSql & "perRefPerAntE " & fTpDado(10, 7, False, 0)         '15
            sSql = sSql & "tpDpsPerAntE " & fTpDado(3, 0, False, 0)           '16
            sSql = sSql & "vrFGTSEPerAntE " & fTpDado(7, 0, False, 0)         '17
            sSql = sSql & "GrupoRetorno " & fTpDado(10, 50, False, 0)          '18
            sSql = sSql & "Constraint PK_S5013 "
            sSql = sSql & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Popping 3 leads to VL2, the index for this table. The Else branch below jumps past
            ' VL2 straight to VL3.
            stlSql.Push(3)
            GoTo Executar
        Else
            GoTo VL3
        End If
VL2:
        sMensagem = "Criando Indice ID de ESO_S5013_FGTS_CONTR"
        sSql = "CREATE INDEX IDX_S5013 ON ESO_S5013_FGTS_CONTR(IdEvento)"
        If mClasseBD = 1 Then
            sSql = sSql & " TABLESPACE " & gsTSINDEX
        End If
        stlSql.Push(4)
        GoTo Executar
VL3:
        ' From here on, each ALTER is guarded by one column only. sInc, sAP and sFP wrap the
        ' column list, so a block adds all its columns in one statement or none of them.
        If Not fSeJaExisteColuna("ESO_S1000_TAB_EMPREGADOR", "indOpcCP") Then
            sMensagem = "Alterando ESO_S1000_TAB_EMPREGADOR"
            sSql = "ALTER TABLE ESO_S1000_TAB_EMPREGADOR" & sInc & sAP
            sSql = sSql & "indOpcCP " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(5)
            GoTo Executar
        End If
VL4:
        ' ESO_S1060_TAB_AMB_TRABALHO is altered again at VL16 under a different guard column, so
        ' each group is added on its own test.
        If Not fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "nmAmb") Then
            sMensagem = "Alterando ESO_S1060_TAB_AMB_TRABALHO"
            sSql = "ALTER TABLE ESO_S1060_TAB_AMB_TRABALHO" & sInc & sAP
            sSql = sSql & "nmAmb " & fTpDado(10, 100, False, 4)
            sSql = sSql & sFP
            stlSql.Push(6)
            GoTo Executar
        End If
VL5:
        If Not fSeJaExisteColuna("ESO_S1200_REMUN", "tpInscAnt") Then
            sMensagem = "Alterando ESO_S1200_REMUN"
            sSql = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
            sSql = sSql & "tpInscAnt " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(7)
            GoTo Executar
        End If
VL6:
        ' Only indOpcCP is tested. If it exists, the five J columns are not added even when they
        ' are missing.
        If Not fSeJaExisteColuna("ESO_S1250_MENSAL_AQS_PRODUCAO", "indOpcCP") Then
            sMensagem = "Alterando ESO_S1250_MENSAL_AQS_PRODUCAO"
            sSql = "ALTER TABLE ESO_S1250_MENSAL_AQS_PRODUCAO" & sInc & sAP
            sSql = sSql & "indOpcCP " & fTpDado(3, 0, False, 3)                                '179
            sSql = sSql & "JnrProcJud " & fTpDado(10, 20, False, 3)                            '180
            sSql = sSql & "JcodSusp " & fTpDado(10, 20, False, 3)                                '181
            sSql = sSql & "JvrCPNRet " & fTpDado(7, 0, False, 3)                                '182
            sSql = sSql & "JvrRatNRet " & fTpDado(7, 0, False, 3)                                '183
            sSql = sSql & "JvrSenarNRet " & fTpDado(7, 0, False, 4)                                '184
            sSql = sSql & sFP
            stlSql.Push(8)
            GoTo Executar
        End If
VL7:
        ' Only objDet is tested, so the five MD columns depend on it. A table that has objDet
        ' without them is left as is.
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "objDet") Then
            sMensagem = "Alterando ESO_CAD_TRABALHADOR"
            sSql = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
            sSql = sSql & "objDet " & fTpDado(10, 255, False, 3)                          '292
            sSql = sSql & "tpInscAnt " & fTpDado(3, 0, False, 3)
            sSql = sSql & "cpfAntMD " & fTpDado(10, 20, False, 3)
            sSql = sSql & "matricAntMD " & fTpDado(10, 50, False, 3)                            '295
            sSql = sSql & "dtAltCPFMD " & fTpDado(8, 0, False, 3)
            sSql = sSql & "observacaoMD " & fTpDado(10, 255, False, 4)                          '297
            sSql = sSql & sFP
            stlSql.Push(9)
            GoTo Executar
        End If
VL8:
        If Not fSeJaExisteColuna("ESO_ACID_TRABALHO", "tpLograd") Then
            sMensagem = "Alterando ESO_ACID_TRABALHO"
            sSql = "ALTER TABLE ESO_ACID_TRABALHO" & sInc & sAP
            sSql = sSql & "tpLograd " & fTpDado(10, 4, False, 4)
            sSql = sSql & sFP
            stlSql.Push(10)
            GoTo Executar
        End If
VL9:
        If Not fSeJaExisteColuna("ESO_EXAME_TOX_TRAB", "indRecusa") Then
            sMensagem = "Alterando ESO_EXAME_TOX_TRAB"
            sSql = "ALTER TABLE ESO_EXAME_TOX_TRAB" & sInc & sAP
            sSql = sSql & "indRecusa " & fTpDado(10, 1, False, 4)
            sSql = sSql & sFP
            stlSql.Push(11)
            GoTo Executar
        End If

VL10:
        If Not fSeJaExisteColuna("ESO_S2245_TREI_CAP_PROF", "nacProf") Then
            sMensagem = "Alterando ESO_S2245_TREI_CAP_PROF"
            sSql = "ALTER TABLE ESO_S2245_TREI_CAP_PROF" & sInc & sAP
            sSql = sSql & "nacProf " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(12)
            GoTo Executar
        End If
VL11:
        ' The guard here is novoCPF, the second of the two columns added, not tpInscSuc.
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "novoCPF") Then
            sMensagem = "Alterando ESO_S2299_REMUN"
            sSql = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            sSql = sSql & "tpInscSuc " & fTpDado(3, 0, False, 3)                '349
            sSql = sSql & "novoCPF " & fTpDado(10, 20, False, 4)                '350
            sSql = sSql & sFP
            stlSql.Push(13)
            GoTo Executar
        End If
VL12:
        ' ESO_S2399_REMUN gets two separate ALTERs. The alimony columns are tested by pensAlim
        ' here, and novoCPF is tested on its own at VL13, so one group can be added when the other
        ' already exists.
        If Not fSeJaExisteColuna("ESO_S2399_REMUN", "pensAlim") Then
            sMensagem = "Alterando ESO_S2399_REMUN"
            sSql = "ALTER TABLE ESO_S2399_REMUN" & sInc & sAP
            sSql = sSql & "pensAlim " & fTpDado(3, 0, False, 3)
            sSql = sSql & "percAliment " & fTpDado(7, 0, False, 3)
            sSql = sSql & "vrAlim " & fTpDado(7, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(14)
            GoTo Executar
        End If
VL13:
        If Not fSeJaExisteColuna("ESO_S2399_REMUN", "novoCPF") Then
            sMensagem = "Alterando ESO_S2399_REMUN"
            sSql = "ALTER TABLE ESO_S2399_REMUN" & sInc & sAP
            sSql = sSql & "novoCPF " & fTpDado(10, 20, False, 4)
            sSql = sSql & sFP
            stlSql.Push(15)
            GoTo Executar
        End If
VL14:
        ' The guard is the first of the nine columns. A table that already has
        ' slrGerDescrAmbiente25 gets none of the others.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescrAmbiente25") Then
            sMensagem = "Alterando SAU_LOT_CARGO_RISCO"
            sSql = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSql = sSql & "slrGerDescrAmbiente25 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente26 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente27 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente28 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente29 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente30 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente31 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerDescrAmbiente32 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "slrGerNomeAmbiente " & fTpDado(10, 100, False, 4)
            sSql = sSql & sFP
            stlSql.Push(16)
            GoTo Executar
        End If
VL15:
        ' Same pattern as the block above, with emrDescrAmbiente24 as the guard for all nine
        ' columns.
        If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrDescrAmbiente24") Then
            sMensagem = "Alterando ESO_SAU_LOT_CARGO_RISCO"
            sSql = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSql = sSql & "emrDescrAmbiente24 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente25 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente26 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente27 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente28 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente29 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente30 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrDescrAmbiente31 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "emrNomeAmbiente " & fTpDado(10, 100, False, 4)
            sSql = sSql & sFP
            stlSql.Push(17)
            GoTo Executar
        End If
VL16:
        ' Second change to ESO_S1060_TAB_AMB_TRABALHO, independent of the nmAmb change at VL4.
        If Not fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "DescrAmbiente24") Then
            sMensagem = "Alterando ESO_S1060_TAB_AMB_TRABALHO"
            sSql = "ALTER TABLE ESO_S1060_TAB_AMB_TRABALHO" & sInc & sAP
            sSql = sSql & "DescrAmbiente24 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente25 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente26 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente27 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente28 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente29 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente30 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrAmbiente31 " & fTpDado(10, 250, False, 4)
            sSql = sSql & sFP
            stlSql.Push(18)
            GoTo Executar
        End If
VL17:
        If Not fSeJaExisteColuna("ESO_GPS_AQS_PRODUCAO", "espindOpcCP") Then
            sMensagem = "Alterando ESO_GPS_AQS_PRODUCAO"
            sSql = "ALTER TABLE ESO_GPS_AQS_PRODUCAO" & sInc & sAP
            sSql = sSql & "espindOpcCP " & fTpDado(3, 0, False, 3)
            sSql = sSql & "espJNrProcJud " & fTpDado(10, 20, False, 3)
            sSql = sSql & "espJVrCPNRet " & fTpDado(7, 0, False, 3)
            sSql = sSql & "espJVrRatNRet " & fTpDado(7, 0, False, 3)
            sSql = sSql & "espJVrSenarNRet " & fTpDado(7, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(19)
            GoTo Executar
        End If
VL18:
        ' This table gets no separate index step, so pop 20 leads straight on to VL19.
        If Not fSeJaExisteTabela("TPCTRPRZ") Then
            sMensagem = "Criando TPCTRPRZ"
            sSql = "CREATE " & mTableComplemento & " TABLE TPCTRPRZ ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSql = sSql & "cadDenominacao " & fTpDado(10, 255, True, 0)
            sSql = sSql & "cadReserva " & fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_TPCTRPRZ "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            stlSql.Push(20)
            GoTo Executar
        End If
VL19:
        ' Only pfuESCodMotCtrPrazo is tested; pfuESDesMotCtrPrazo is added with it or not at all.
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuESCodMotCtrPrazo") Then
            sMensagem = "Alterando PESSOA_FUNC"
            sSql = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSql = sSql & "pfuESCodMotCtrPrazo " & fTpDado(10, 10, False, 3)
            sSql = sSql & "pfuESDesMotCtrPrazo " & fTpDado(10, 255, False, 4)
            sSql = sSql & sFP
            stlSql.Push(21)
            GoTo Executar
        End If
VL20:
        ' Guarded by the first of the four MdCpf columns.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffEScpfAntMdCpf") Then
            sMensagem = "Alterando PESSOA_FIS_FUNC"
            sSql = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSql = sSql & "pffEScpfAntMdCpf " & fTpDado(10, 20, False, 3)
            sSql = sSql & "pffESmatricAntMdCpf " & fTpDado(10, 50, False, 3)
            sSql = sSql & "pffESdtAltCPFMdCpf " & fTpDado(8, 0, False, 3)
            sSql = sSql & "pffESobservacaoMdCpf " & fTpDado(10, 255, False, 4)
            sSql = sSql & sFP
            stlSql.Push(22)
            GoTo Executar
        End If
VL21:
        If Not fSeJaExisteColuna("RGL_HIST_EXM_CAGED", "rheIndRecusa") Then
            sMensagem = "Alterando RGL_HIST_EXM_CAGED"
            sSql = "ALTER TABLE RGL_HIST_EXM_CAGED" & sInc & sAP
            sSql = sSql & "rheIndRecusa " & fTpDado(3, 0, False, 2)
            sSql = sSql & sFP
            stlSql.Push(23)
            GoTo Executar
        End If
VL22:
        If Not fSeJaExisteColuna("TRN_INSTRUTOR", "itrNacProf") Then
            sMensagem = "Alterando TRN_INSTRUTOR"
            sSql = "ALTER TABLE TRN_INSTRUTOR" & sInc & sAP
            sSql = sSql & "itrNacProf " & fTpDado(3, 0, False, 4)
            sSql = sSql & sFP
            stlSql.Push(24)
            GoTo Executar
        End If
VL23:
        ' The later packs run only once every 808 step has been tried. Each runs only while the
        ' one before it returned an empty string.
        fSvcPack808 = fSvcPack809()
        If fSvcPack808 = "" Then fSvcPack808 = fSvcPack810()
        If fSvcPack808 = "" Then fSvcPack808 = fSvcPack811()
        ' Any non-empty text from the chained packs ends this function before SIS_CONTROLE_SERVICO
        ' is touched, so 808 is not recorded.
        If fSvcPack808 <> "" Then GoTo Termina
        ' Deleting any existing row for this version and service before the INSERT at VL24 keeps
        ' one control row per pair when the pack is run again.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 808"
        stlSql.Push(25)
        GoTo Executar
VL24:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",808"
        ' Today's date is formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit with
        ' mClasseBD to build the date literal for this database class.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        stlSql.Push(26)
        GoTo Executar
' Reached only by popping 26, after the INSERT has run, so the empty result means success.
Finaliza:
        fSvcPack808 = ""
' Shared exit for success, the tablespace cancel, a failed chained pack and a user stop after an
' error. Each path closes the progress window here.
Termina:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Joins the error number and description with the step name from sMensagem and the full
        ' statement in sSql, so the user sees which SQL failed.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & sMensagem & vbCrLf & _
            sSql
        ' Yes resumes at the statement after the one that raised the error. For a failed Execute,
        ' that means the table-name step, the progress tick and the pop still run, so the chain
        ' goes on to the next step.
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            ' No returns the error text and leaves through Termina, so later steps and the control
            ' row are skipped.
            fSvcPack808 = sMsgErro
            Resume Termina
        End If
        '-*- Termina tratamento para todos bancos
Executar:
        ' AtualizaPostgres receives the finished statement just before it runs on mHdlADO. Every
        ' step, the DELETE and the INSERT included, goes through both calls.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        ' Only on mClasseBD 0 is each newly created table passed to sSetPermiteStrNula. The name
        ' is cut from the text starting after the CREATE prefix up to the first "(" and trimmed, so it
        ' depends on the CREATE prefix built above.
        If mClasseBD = 0 Then
            iIx = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iIx <> 0 Then
                iFim = InStr(sSql, "(")
                ' The statement starts with the prefix, so iIx is 1. With L as the prefix length,
                ' Mid starts at 1 + L and takes iFim - 1 - L characters, which covers exactly the
                ' text between TABLE and the first "(". For example, " TPCTRPRZ " is trimmed to
                ' TPCTRPRZ.
                sTabela = Trim(Mid(sSql, iIx + Len("CREATE " & mTableComplemento & " TABLE"), CShort(iFim - iIx - Len("CREATE " & mTableComplemento & " TABLE"))))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        '-*- Termina tratamento para todos bancos

        'Barra de Progresso'
        iContProc += 1
        ' The position is the count times dCount (100 / 26), so it reaches 100 when all 26 pushes run.
        iIx = oProg.CR_SetProgresso(sMensagem, CShort(iContProc * dCount))

        ' Lets the progress window repaint between statements.
        VB6Methods.DoEvents6()
        ' An empty stack means Executar was reached without a pushed step. This raises error 3 so
        ' the handler reports it instead of letting Pop run on nothing.
        If stlSql.Count = 0 Then
            Err.Raise(3, Nothing, Nothing, Nothing, Nothing)
        End If

        ' Popping n leads to label VL(n-1), the check after the step that pushed it. Popping 26
        ' leads to Finaliza.
        Select Case stlSql.Pop
            Case 1
                GoTo VL0
            Case 2
                GoTo VL1
            Case 3
                GoTo VL2
            Case 4
                GoTo VL3
            Case 5
                GoTo VL4
            Case 6
                GoTo VL5
            Case 7
                GoTo VL6
            Case 8
                GoTo VL7
            Case 9
                GoTo VL8
            Case 10
                GoTo VL9
            Case 11
                GoTo VL10
            Case 12
                GoTo VL11
            Case 13
                GoTo VL12
            Case 14
                GoTo VL13
            Case 15
                GoTo VL14
            Case 16
                GoTo VL15
            Case 17
                GoTo VL16
            Case 18
                GoTo VL17
            Case 19
                GoTo VL18
            Case 20
                GoTo VL19
            Case 21
                GoTo VL20
            Case 22
                GoTo VL21
            Case 23
                GoTo VL22
            Case 24
                GoTo VL23
            Case 25
                GoTo VL24
            Case 26
                GoTo Finaliza
        End Select
        ' Reached only when the popped value matches no case. Every value pushed above lies
        ' between 1 and 26, so each pop that has a value finds a label.
        Exit Function
    End Function

End Module
