' Applies a one-pass database schema update and reports progress in the oProg window. It drops and
' recreates ESO_SOLICIT_TOT_BASES and ESO_EVENTO_CONTROLE when a required column is missing. It
' also adds IdEvento indexes to existing event tables, and creates the protocol, S5001, S5002,
' S5011, S5012 and certificate tables when they are absent. fSvcPack693 emulates subroutine calls
' with GoTo: each step puts one SQL statement in lSQL and its caption in lProcesso, pushes a
' return number on lPilhaRetorno and jumps to FunctionA. FunctionA executes the statement,
' advances the bar and pops the number to jump to the label after that step. Any failure goes to
' TestErr, where the user either skips the failing statement or aborts, and the result is an empty
' string on success or an error text otherwise.
Imports VBLibrary

Partial Module Pack1
    ' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Enum TpDado
        InteiroCurto = 3
        InteiroLongo = 4
        ''' <summary>
        ''' Brackets let the reserved word Decimal serve as a member name; column definitions refer
        ''' to it as TpDado.Decimal.
        ''' </summary>
        [Decimal] = 7
        Data = 8
        Caracter = 10
    End Enum

    ''' <summary>
    ''' Walks all steps once, in file order, and returns an empty string when it reaches Label50. It
    ''' returns a message instead when tablespaces are refused or the user stops after an error.
    ''' Every step sits behind an existence or column check, so a repeated call only redoes work
    ''' whose trigger condition still holds.
    ''' </summary>
    Public Function fSvcPack693() As String

        ' Emulated return stack. A step pushes its number, and FunctionA pops it and maps it
        ' through its Select Case to the label after the step. Each push is followed at once by
        ' the jump, and FunctionA pops before leaving, so at most one number is held at a time.
        ' Numbers 1 to 34 map to the label of the same number, and 35 to 49 map one label higher.
        Dim lPilhaRetorno As Stack(Of Integer) = New Stack(Of Integer)
      
        ' Installed before any work, so failures in an existence check, in the tablespace dialog,
        ' in execution inside FunctionA, and the forced error there all end up in TestErr.
        On Error GoTo TestErr

        Dim lSql As String = ""
        ' These two hold 1-based InStr positions while FunctionA cuts a table name out of a CREATE
        ' TABLE statement. lPos1 is also reused to receive the value CR_SetProgresso returns.
        Dim lPos1 As Short
        Dim lPos2 As Short
        
        ' Caption of the current step. FunctionA shows it as the progress text and TestErr quotes
        ' it, so each step sets it before pushing.
        Dim lProcesso As String = ""
        Dim lNomeTabela As String = ""
        
        Dim lErro As String = ""
        ' Count of statements FunctionA has executed. It is incremented only there, so steps
        ' skipped by their checks do not move the bar.
        Dim lTotal As Short
        Dim lPercent As Double
        
        Dim lInc As String = ""
        Dim lAlt As String = ""
        Dim lAP As String = ""
        Dim lFP As String = ""
        
        With oProg
            ' The progress window is configured before the first progress call below.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 693"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        
        ' lPercent is the multiplier for each step. FunctionA sets the bar to lTotal * lPercent,
        ' so the bar stays within 100 for the at most 49 steps that can push.
        lPercent = 100 / 49
        lTotal = 0
        ' First bar value: CShort(2.0408...) rounds to 2, the same value that one executed step
        ' later produces.
        oProg.CR_SetProgresso("Verificação", CShort(lPercent * 1))
        VB6Methods.DoEvents6()
        
        ' Both tablespace names are needed only when mClasseBD is 1, because every CREATE below
        ' then appends TABLESPACE clauses with them. The dialog is shown with Show(1, ...) and its
        ' outcome is read from gfTSStatus afterwards. An empty value in either name is enough to
        ' show it.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' This Return bypasses Label51, so the progress window is closed here. The
                ' nonempty text tells the caller that no step ran.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' Step 1: a table without OpcConsult is dropped rather than altered, so the block after
        ' Label1 rebuilds it with the full column list. Any rows it held are lost with the drop.
        If fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            If Not fSeJaExisteColuna("ESO_SOLICIT_TOT_BASES", "OpcConsult") Then
                lProcesso = "Removendo ESO_SOLICIT_TOT_BASES"
                lSQL = "DROP TABLE ESO_SOLICIT_TOT_BASES"
                lPilhaRetorno.Push(1)
                GoTo FunctionA
            End If
        End If
        ' Return point of step 1. After a drop, the existence test below is false, so the table is
        ' recreated in the same run. When the table already had OpcConsult, neither step 1 nor
        ' step 2 runs.
        Label1:

        If Not fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            lProcesso = "Criando ESO_SOLICIT_TOT_BASES"
            ' mTableComplemento sits between CREATE and TABLE. FunctionA rebuilds the same prefix
            ' to find the table name, so the two spellings must stay identical.
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_SOLICIT_TOT_BASES ("

            ' Nothing is added here between columns or before the Constraint clause, so each
            ' fragment from fTpDado has to supply its own separator. The third argument is True
            ' for exactly the five primary-key columns.
            lSQL = lSQL & "DataGeracao " & fTpDado(TpDado.Data, , True)
            lSQL = lSQL & "HoraGeracao " & fTpDado(TpDado.Caracter, 8, True)
            lSQL = lSQL & "CodEmpresa " & fTpDado(TpDado.Caracter, 3, True)
            lSQL = lSQL & "Competencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "NroFilial " & fTpDado(TpDado.InteiroCurto, , True)
            lSQL = lSQL & "IndExportacao " & fTpDado(TpDado.Caracter, 1, False)
            lSQL = lSQL & "Exportado " & fTpDado(TpDado.Caracter, 1, False)
            lSQL = lSQL & "Evento " & fTpDado(TpDado.Caracter, 6, False)
            lSQL = lSQL & "versao " & fTpDado(TpDado.Caracter, 11, False)
            lSQL = lSQL & "idEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "tpAmb " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "procEmi " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "verProc " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "tpInscricao " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInscricao " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "indSolicit " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "perSolicit " & fTpDado(TpDado.Caracter, 7, False)
            lSQL = lSQL & "OpcConsult " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "matricula " & fTpDado(TpDado.Caracter, 30, False)
            lSQL = lSQL & "CodPessoa " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "cpfTrab " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "nrReciboRetorno " & fTpDado(TpDado.Caracter, 50, False)

            ' Key over DataGeracao, HoraGeracao, CodEmpresa, NroFilial and Competencia. The branch
            ' below adds the closing parenthesis of the column list, plus the tablespace clauses
            ' when mClasseBD is 1.
            lSQL = lSQL & "Constraint PK_ESO_ESOSOLTOTBS "
            lSQL = lSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, Competencia)"
            ' For mClasseBD 1, the key index is placed in gsTSINDEX and the table in gsTSDADOS,
            ' which is why the tablespace check at the start must succeed first. Any other value
            ' closes the statement with a bare parenthesis.
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 2 makes FunctionA resume at Label2 once the CREATE has been executed.
            lPilhaRetorno.Push(2)
            GoTo FunctionA
        End If
        Label2:

        ' Gate for the index group. While ESO_EVENTO_CONTROLE lacks IdChave, steps 3 to 35 add
        ' IdEvento indexes. Once the column is present, the jump to Label36 skips all 33 of them.
        ' The same missing column later triggers the rebuild of ESO_EVENTO_CONTROLE, so after a
        ' complete run later calls pass straight by the indexes.
        If Not fSeJaExisteColuna("ESO_EVENTO_CONTROLE", "IdChave") Then
            If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
                ' Each index step keeps the index name, table and column in a three-element array
                ' and builds CREATE INDEX name ON table(column) from elements 0, 1 and 2.
                Dim IDX_S2100() As String = {"IDX_S2100", "ESO_CAD_TRABALHADOR", "IdEvento"}
                lProcesso = "Criando Indice ID de " & IDX_S2100(1)
                lSQL = "CREATE INDEX " & IDX_S2100(0) & " ON " & IDX_S2100(1) & "(" & IDX_S2100(2) & ")"
                ' Only mClasseBD 1 places the index in gsTSINDEX; for other values no tablespace
                ' clause is appended.
                If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
                lPilhaRetorno.Push(3)
                ' When ESO_CAD_TRABALHADOR is absent, control leaves the If without a push and
                ' falls through to Label3, the same place FunctionA returns to after push 3.
                GoTo FunctionA
            End If
        Else
            GoTo Label36
        End If
        Label3:

        ' Each following index step runs only when its table exists and does not test for an index
        ' of the same name. If the database rejects the CREATE INDEX, choosing Yes in TestErr
        ' resumes inside FunctionA, whose pop still leads to the next label.
        If fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            Dim IDX_S2210() As String = {"IDX_S2210", "ESO_ACID_TRABALHO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2210(1)
            lSQL = "CREATE INDEX " & IDX_S2210(0) & " ON " & IDX_S2210(1) & "(" & IDX_S2210(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' Push 4 returns to Label4, so the executed path and the skipped path both join there.
            lPilhaRetorno.Push(4)
            GoTo FunctionA
        End If
        Label4:

        If fSeJaExisteTabela("ESO_AVISO_PREVIO") Then
            Dim IDX_S2250() As String = {"IDX_S2250", "ESO_AVISO_PREVIO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2250(1)
            lSQL = "CREATE INDEX " & IDX_S2250(0) & " ON " & IDX_S2250(1) & "(" & IDX_S2250(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(5)
            GoTo FunctionA
        End If
        Label5:

        If fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            Dim IDX_S2230() As String = {"IDX_S2230", "ESO_AFAST_TEMPORARIO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2230(1)
            lSQL = "CREATE INDEX " & IDX_S2230(0) & " ON " & IDX_S2230(1) & "(" & IDX_S2230(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' If steps 1 to 6 have all run, this is the sixth executed statement and the bar
            ' becomes CShort(6 * 2.0408) = CShort(12.24) = 12.
            lPilhaRetorno.Push(6)
            GoTo FunctionA
        End If
        Label6:

        If fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            Dim IDX_S2298() As String = {"IDX_S2298", "ESO_REINTEGRACAO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2298(1)
            lSQL = "CREATE INDEX " & IDX_S2298(0) & " ON " & IDX_S2298(1) & "(" & IDX_S2298(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(7)
            GoTo FunctionA
        End If
        Label7:

        If fSeJaExisteTabela("ESO_EXCLUSAO_EVENTOS") Then
            Dim IDX_S3000() As String = {"IDX_S3000", "ESO_EXCLUSAO_EVENTOS", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S3000(1)
            lSQL = "CREATE INDEX " & IDX_S3000(0) & " ON " & IDX_S3000(1) & "(" & IDX_S3000(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' With every earlier step executed, this is statement 8 and FunctionA sets the bar to
            ' CShort(16.33) = 16.
            lPilhaRetorno.Push(8)
            GoTo FunctionA
        End If
        Label8:

        If fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
            Dim IDX_S2220() As String = {"IDX_S2220", "ESO_MONIT_SAU_TRAB", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2220(1)
            lSQL = "CREATE INDEX " & IDX_S2220(0) & " ON " & IDX_S2220(1) & "(" & IDX_S2220(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(9)
            GoTo FunctionA
        End If
        Label9:

        If fSeJaExisteTabela("ESO_COND_AMB_TRAB") Then
            Dim IDX_S2240() As String = {"IDX_S2240", "ESO_COND_AMB_TRAB", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2240(1)
            lSQL = "CREATE INDEX " & IDX_S2240(0) & " ON " & IDX_S2240(1) & "(" & IDX_S2240(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(10)
            GoTo FunctionA
        End If
        Label10:

        If fSeJaExisteTabela("ESO_COND_INS_PER_APOS") Then
            Dim IDX_S2241() As String = {"IDX_S2241", "ESO_COND_INS_PER_APOS", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2241(1)
            lSQL = "CREATE INDEX " & IDX_S2241(0) & " ON " & IDX_S2241(1) & "(" & IDX_S2241(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' As the eleventh executed statement, it moves the bar to CShort(11 * 2.0408) =
            ' CShort(22.45) = 22.
            lPilhaRetorno.Push(11)
            GoTo FunctionA
        End If
        Label11:

        ' The index name carries the same S-number as the table, and the column is IdEvento as in
        ' every step of this group.
        If fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") Then
            Dim IDX_S1000() As String = {"IDX_S1000", "ESO_S1000_TAB_EMPREGADOR", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1000(1)
            lSQL = "CREATE INDEX " & IDX_S1000(0) & " ON " & IDX_S1000(1) & "(" & IDX_S1000(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(12)
            GoTo FunctionA
        End If
        Label12:

        If fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            Dim IDX_S1005() As String = {"IDX_S1005", "ESO_S1005_TAB_ESTABELECIMENTO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1005(1)
            lSQL = "CREATE INDEX " & IDX_S1005(0) & " ON " & IDX_S1005(1) & "(" & IDX_S1005(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(13)
            GoTo FunctionA
        End If
        Label13:

        If fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            Dim IDX_S1010() As String = {"IDX_S1010", "ESO_S1010_TAB_RUBRICA", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1010(1)
            lSQL = "CREATE INDEX " & IDX_S1010(0) & " ON " & IDX_S1010(1) & "(" & IDX_S1010(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(14)
            GoTo FunctionA
        End If
        Label14:

        If fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            Dim IDX_S1020() As String = {"IDX_S1020", "ESO_S1020_TAB_LOTACAO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1020(1)
            lSQL = "CREATE INDEX " & IDX_S1020(0) & " ON " & IDX_S1020(1) & "(" & IDX_S1020(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' Fifteen executed statements give CShort(30.61) = 31, so CShort rounds up here where
            ' earlier values were rounded down.
            lPilhaRetorno.Push(15)
            GoTo FunctionA
        End If
        Label15:

        If fSeJaExisteTabela("ESO_S1030_TAB_CARGO") Then
            Dim IDX_S1030() As String = {"IDX_S1030", "ESO_S1030_TAB_CARGO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1030(1)
            lSQL = "CREATE INDEX " & IDX_S1030(0) & " ON " & IDX_S1030(1) & "(" & IDX_S1030(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(16)
            GoTo FunctionA
        End If
        Label16:

        If fSeJaExisteTabela("ESO_S1040_TAB_FUNCAOCC") Then
            Dim IDX_S1040() As String = {"IDX_S1040", "ESO_S1040_TAB_FUNCAOCC", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1040(1)
            lSQL = "CREATE INDEX " & IDX_S1040(0) & " ON " & IDX_S1040(1) & "(" & IDX_S1040(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(17)
            GoTo FunctionA
        End If
        Label17:

        If fSeJaExisteTabela("ESO_S1050_TAB_HORARIO") Then
            Dim IDX_S1050() As String = {"IDX_S1050", "ESO_S1050_TAB_HORARIO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1050(1)
            lSQL = "CREATE INDEX " & IDX_S1050(0) & " ON " & IDX_S1050(1) & "(" & IDX_S1050(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(18)
            GoTo FunctionA
        End If
        Label18:

        If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            Dim IDX_S1060() As String = {"IDX_S1060", "ESO_S1060_TAB_AMB_TRABALHO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1060(1)
            lSQL = "CREATE INDEX " & IDX_S1060(0) & " ON " & IDX_S1060(1) & "(" & IDX_S1060(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(19)
            GoTo FunctionA
        End If
        Label19:

        If fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            Dim IDX_S1070() As String = {"IDX_S1070", "ESO_S1070_TAB_PROCESSO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1070(1)
            lSQL = "CREATE INDEX " & IDX_S1070(0) & " ON " & IDX_S1070(1) & "(" & IDX_S1070(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' After twenty executed statements the bar reads CShort(40.82) = 41.
            lPilhaRetorno.Push(20)
            GoTo FunctionA
        End If
        Label20:

        If fSeJaExisteTabela("ESO_S1080_TAB_OPERPORTUARIO") Then
            Dim IDX_S1080() As String = {"IDX_S1080", "ESO_S1080_TAB_OPERPORTUARIO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1080(1)
            lSQL = "CREATE INDEX " & IDX_S1080(0) & " ON " & IDX_S1080(1) & "(" & IDX_S1080(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(21)
            GoTo FunctionA
        End If
        Label21:

        If fSeJaExisteTabela("ESO_S1200_REMUN") Then
            Dim IDX_S1200() As String = {"IDX_S1200", "ESO_S1200_REMUN", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1200(1)
            lSQL = "CREATE INDEX " & IDX_S1200(0) & " ON " & IDX_S1200(1) & "(" & IDX_S1200(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(22)
            GoTo FunctionA
        End If
        Label22:

        If fSeJaExisteTabela("ESO_S1202_RMRPPS") Then
            Dim IDX_S1202() As String = {"IDX_S1202", "ESO_S1202_RMRPPS", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1202(1)
            lSQL = "CREATE INDEX " & IDX_S1202(0) & " ON " & IDX_S1202(1) & "(" & IDX_S1202(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(23)
            GoTo FunctionA
        End If
        Label23:

        If fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then
            Dim IDX_S1210() As String = {"IDX_S1210", "ESO_S1210_PAGTO_REND_TRAB", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1210(1)
            lSQL = "CREATE INDEX " & IDX_S1210(0) & " ON " & IDX_S1210(1) & "(" & IDX_S1210(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(24)
            GoTo FunctionA
        End If
        Label24:

        If fSeJaExisteTabela("ESO_S1220_PAGTO_BENEF_NI") Then
            Dim IDX_S1220() As String = {"IDX_S1220", "ESO_S1220_PAGTO_BENEF_NI", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1220(1)
            lSQL = "CREATE INDEX " & IDX_S1220(0) & " ON " & IDX_S1220(1) & "(" & IDX_S1220(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' Step 25 of a full run yields CShort(51.02) = 51, just past the halfway mark.
            lPilhaRetorno.Push(25)
            GoTo FunctionA
        End If
        Label25:

        If fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then
            Dim IDX_S1250() As String = {"IDX_S1250", "ESO_S1250_MENSAL_AQS_PRODUCAO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1250(1)
            lSQL = "CREATE INDEX " & IDX_S1250(0) & " ON " & IDX_S1250(1) & "(" & IDX_S1250(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(26)
            GoTo FunctionA
        End If
        Label26:

        If fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            Dim IDX_S1260() As String = {"IDX_S1260", "ESO_S1260_MENSAL_COM_PRODUCAO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1260(1)
            lSQL = "CREATE INDEX " & IDX_S1260(0) & " ON " & IDX_S1260(1) & "(" & IDX_S1260(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(27)
            GoTo FunctionA
        End If
        Label27:

        If fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then
            Dim IDX_S1270() As String = {"IDX_S1270", "ESO_S1270_CAD_TRAB_AVUL_NP", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1270(1)
            lSQL = "CREATE INDEX " & IDX_S1270(0) & " ON " & IDX_S1270(1) & "(" & IDX_S1270(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(28)
            GoTo FunctionA
        End If
        Label28:

        If fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then
            Dim IDX_S1280() As String = {"IDX_S1280", "ESO_S1280_INFO_COMPL_PERIODIC", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1280(1)
            lSQL = "CREATE INDEX " & IDX_S1280(0) & " ON " & IDX_S1280(1) & "(" & IDX_S1280(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(29)
            GoTo FunctionA
        End If
        Label29:

        If fSeJaExisteTabela("ESO_S1298_REABERTURA_EVENTO") Then
            Dim IDX_S1298() As String = {"IDX_S1298", "ESO_S1298_REABERTURA_EVENTO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1298(1)
            lSQL = "CREATE INDEX " & IDX_S1298(0) & " ON " & IDX_S1298(1) & "(" & IDX_S1298(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' At thirty executed statements the bar shows CShort(61.22) = 61.
            lPilhaRetorno.Push(30)
            GoTo FunctionA
        End If
        Label30:

        If fSeJaExisteTabela("ESO_S1299_FECHAMENTO_EVENTO") Then
            Dim IDX_S1299() As String = {"IDX_S1299", "ESO_S1299_FECHAMENTO_EVENTO", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1299(1)
            lSQL = "CREATE INDEX " & IDX_S1299(0) & " ON " & IDX_S1299(1) & "(" & IDX_S1299(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(31)
            GoTo FunctionA
        End If
        Label31:

        If fSeJaExisteTabela("ESO_S1300_CONTR_SIND_PATRON") Then
            Dim IDX_S1300() As String = {"IDX_S1300", "ESO_S1300_CONTR_SIND_PATRON", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S1300(1)
            lSQL = "CREATE INDEX " & IDX_S1300(0) & " ON " & IDX_S1300(1) & "(" & IDX_S1300(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(32)
            GoTo FunctionA
        End If
        Label32:

        If fSeJaExisteTabela("ESO_S2299_REMUN") Then
            Dim IDX_S2299() As String = {"IDX_S2299", "ESO_S2299_REMUN", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2299(1)
            lSQL = "CREATE INDEX " & IDX_S2299(0) & " ON " & IDX_S2299(1) & "(" & IDX_S2299(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            lPilhaRetorno.Push(33)
            GoTo FunctionA
        End If
        Label33:

        If fSeJaExisteTabela("ESO_S2399_REMUN") Then
            Dim IDX_S2399() As String = {"IDX_S2399", "ESO_S2399_REMUN", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S2399(1)
            lSQL = "CREATE INDEX " & IDX_S2399(0) & " ON " & IDX_S2399(1) & "(" & IDX_S2399(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' Push 34 returns to Label34. In a full run this is statement 34 and the bar is at
            ' CShort(69.39) = 69.
            lPilhaRetorno.Push(34)
            GoTo FunctionA
        End If
        Label34:

        ' Last index step. Once step 2 has succeeded, ESO_SOLICIT_TOT_BASES exists here even on a
        ' first run, and the index covers the idEvento column created there.
        If fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            Dim IDX_S4000() As String = {"IDX_S4000", "ESO_SOLICIT_TOT_BASES", "IdEvento"}
            lProcesso = "Criando Indice ID de " & IDX_S4000(1)
            lSQL = "CREATE INDEX " & IDX_S4000(0) & " ON " & IDX_S4000(1) & "(" & IDX_S4000(2) & ")"
            If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
            ' There is no Label35, so FunctionA maps push 35 to Label36.
            lPilhaRetorno.Push(35)
            GoTo FunctionA
        End If
        ' Reached after the index group or directly from the gate. An existing table without
        ' IdChave is dropped and rebuilt from Label37 on. A current table, or no table at all,
        ' jumps to Label40, so Label37 to Label39 run only after this drop.
        Label36:

        If fSeJaExisteTabela("ESO_EVENTO_CONTROLE") Then
            If Not fSeJaExisteColuna("ESO_EVENTO_CONTROLE", "IdChave") Then
                lProcesso = "Removendo Tabela ESO_EVENTO_CONTROLE"
                ' The drop discards all rows of ESO_EVENTO_CONTROLE. Push 36 makes FunctionA
                ' continue at Label37, which creates the table again.
                lSQL = "DROP TABLE ESO_EVENTO_CONTROLE"
                lPilhaRetorno.Push(36)
                GoTo FunctionA
            Else
                GoTo Label40
            End If
        Else
            GoTo Label40
        End If
        ' Entered only through Case 36 in FunctionA, since the If above leaves by GoTo in every
        ' branch.
        Label37:
        lProcesso = "Criando ESO_EVENTO_CONTROLE"
        lSQL = "CREATE " & mTableComplemento & " TABLE ESO_EVENTO_CONTROLE ("

        ' The key has six columns. DtEvento and HrEvento are fixed-width text of 8 and 6
        ' characters, built with TpDado.Caracter, not TpDado.Data.
        lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 2, True)
        lSQL = lSQL & "TpInscr " & fTpDado(TpDado.InteiroCurto, , True)
        lSQL = lSQL & "NrInscr " & fTpDado(TpDado.Caracter, 14, True)
        lSQL = lSQL & "DtEvento " & fTpDado(TpDado.Caracter, 8, True)
        lSQL = lSQL & "HrEvento " & fTpDado(TpDado.Caracter, 6, True)
        lSQL = lSQL & "NrSeql " & fTpDado(TpDado.InteiroLongo, , True)
        lSQL = lSQL & "Evento " & fTpDado(TpDado.Caracter, 6, False)

        lSQL = lSQL & "GrupoEvento " & fTpDado(TpDado.InteiroCurto, , False)
        lSQL = lSQL & "ProtocoloControle " & fTpDado(TpDado.Caracter, 50, False)
        lSQL = lSQL & "ProtocoloLote " & fTpDado(TpDado.Caracter, 50, False)
        lSQL = lSQL & "NroRecibo " & fTpDado(TpDado.Caracter, 50, False)
        lSQL = lSQL & "Idchave " & fTpDado(TpDado.Caracter, 50, False)
        lSQL = lSQL & "Constraint PK_EVTCTRL "
        ' The key order starts with IdEvento and TpInscr, so lookups by idchave or
        ' ProtocoloControle get the separate indexes added at Label38 and Label39.
        lSQL = lSQL & "Primary Key(IdEvento, TpInscr, NrInscr, DtEvento, HrEvento, NrSeql)"
        If mClasseBD = 1 Then
            lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
        Else
            lSQL = lSQL & ")"
        End If
        ' Push 37 returns to Label38, where the two secondary indexes are added to the new table.
        lPilhaRetorno.Push(37)
        GoTo FunctionA
        Label38:

        Dim IDX_EVTCH() As String = {"IDX_EVTCH", "ESO_EVENTO_CONTROLE", "idchave"}
        lProcesso = "Criando Indice ID de " & IDX_EVTCH(1)
        ' Index on idchave. Push 38 continues at Label39.
        lSQL = "CREATE INDEX " & IDX_EVTCH(0) & " ON " & IDX_EVTCH(1) & "(" & IDX_EVTCH(2) & ")"
        If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
        lPilhaRetorno.Push(38)
        GoTo FunctionA
        Label39:

        Dim IDX_PRTCT() As String = {"IDX_PRTCT", "ESO_EVENTO_CONTROLE", "ProtocoloControle"}
        lProcesso = "Criando Indice ID de " & IDX_PRTCT(1)
        ' Index on ProtocoloControle. Push 39 leads to Label40, the point that the paths without a
        ' rebuild also reach.
        lSQL = "CREATE INDEX " & IDX_PRTCT(0) & " ON " & IDX_PRTCT(1) & "(" & IDX_PRTCT(2) & ")"
        If mClasseBD = 1 Then lSQL = lSQL & " TABLESPACE " & gsTSINDEX
        lPilhaRetorno.Push(39)
        GoTo FunctionA
        Label40:

        ' From here on, each table is created only when absent and nothing is dropped. Existing
        ' tables keep their data and their current columns, even if these differ from the list
        ' below.
        If Not fSeJaExisteTabela("ESO_PROT_CONT") Then
            lProcesso = "Criando ESO_PROT_CONT"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_PROT_CONT ("

            ' CodProtControle alone is the key. The DescRespEnvio and DescRespProc groups each
            ' spread across eight 250-character columns, A to H.
            lSQL = lSQL & "CodProtControle " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "CodRespostaEnvio " & fTpDado(TpDado.InteiroLongo,,False)
            lSQL = lSQL & "DescRespEnvioA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEnvioH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DataRecepcao " & fTpDado(TpDado.Data,,False)
            lSQL = lSQL & "HoraRecepcao " & fTpDado(TpDado.Caracter, 8, False)
            lSQL = lSQL & "VersaoAplicRec " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "CodProtLote " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "CodRespostaProc " & fTpDado(TpDado.InteiroLongo,,False)
            lSQL = lSQL & "DescRespProcA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespProcH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "TempoEstimado " & fTpDado(TpDado.InteiroLongo,,False)
            lSQL = lSQL & "DataConsulta " & fTpDado(TpDado.Data,,False)
            lSQL = lSQL & "HoraConsulta " & fTpDado(TpDado.Caracter, 8, False)
            lSQL = lSQL & "VersaoAplicProc " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "StatusLote " & fTpDado(TpDado.InteiroCurto,,False)
            lSQL = lSQL & "Constraint PK_PROTCONT "
            lSQL = lSQL & "Primary Key(CodProtControle)"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 40 returns to Label41 after the CREATE, and mClasseBD 0 also gets the
            ' sSetPermiteStrNula call for ESO_PROT_CONT.
            lPilhaRetorno.Push(40)
            GoTo FunctionA
        End If
        Label41:

        If Not fSeJaExisteTabela("ESO_PROT_CONT_OCR_ENVIO") Then
            lProcesso = "Criando ESO_PROT_CONT_OCR_ENVIO"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_PROT_CONT_OCR_ENVIO ("

            ' The two-column key (CodProtControle, CodOcrEnvio) allows several CodOcrEnvio rows
            ' under one CodProtControle.
            lSQL = lSQL & "CodProtControle " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "CodOcrEnvio " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "DescOcrEnvioA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrEnvioH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "Tipo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "LocalEnvioA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalEnvioH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "Constraint PK_OCRENV "
            lSQL = lSQL & "Primary Key(CodProtControle, CodOcrEnvio )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 41 continues at Label42.
            lPilhaRetorno.Push(41)
            GoTo FunctionA
        End If
        Label42:

        If Not fSeJaExisteTabela("ESO_PROT_CONT_OCR_PROC") Then
            lProcesso = "Criando ESO_PROT_CONT_OCR_PROC"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_PROT_CONT_OCR_PROC ("

            ' Same layout as ESO_PROT_CONT_OCR_ENVIO, with Proc in place of Envio in the column
            ' names and the key (CodProtControle, CodOcrProc).
            lSQL = lSQL & "CodProtControle " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "CodOcrProc " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "DescOcrProcA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescOcrProcH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "Tipo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "LocalProcA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "LocalProcH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "Constraint PK_OCRPROC "
            lSQL = lSQL & "Primary Key(CodProtControle, CodOcrProc )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 42 continues at Label43.
            lPilhaRetorno.Push(42)
            GoTo FunctionA
        End If
        Label43:

        If Not fSeJaExisteTabela("ESO_PROT_CONT_EVT") Then
            lProcesso = "Criando ESO_PROT_CONT_EVT"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_PROT_CONT_EVT ("

            ' Keyed by (CodProtControle, IdEvento); IdEvento is 50 characters here, against 2 in
            ' ESO_EVENTO_CONTROLE.
            lSQL = lSQL & "CodProtControle " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "CodProtLote " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "NrRecibo " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "CodRespostaEvento " & fTpDado(TpDado.InteiroLongo,,False)
            lSQL = lSQL & "DescRespEventoA " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoB " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoC " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoD " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoE " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoF " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoG " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DescRespEventoH " & fTpDado(TpDado.Caracter, 250, False)
            lSQL = lSQL & "DataProcEvento " & fTpDado(TpDado.Data,,False)
            lSQL = lSQL & "HoraProcEvento " & fTpDado(TpDado.Caracter, 8, False)
            lSQL = lSQL & "VersaoAplicEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "Constraint PK_PROTEVT "
            lSQL = lSQL & "Primary Key(CodProtControle, IdEvento )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 43 continues at Label44.
            lPilhaRetorno.Push(43)
            GoTo FunctionA
        End If
        Label44:

        If Not fSeJaExisteTabela("ESO_PROT_CONT_OCR_EVT") Then
            lProcesso = "Criando ESO_PROT_CONT_OCR_EVT"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_PROT_CONT_OCR_EVT ("

            ' The three-column key adds CodOcorrencia under each (CodProtControle, IdEvento) pair
            ' of ESO_PROT_CONT_EVT.
            lSQL = lSQL & "CodProtControle " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "CodOcorrencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "DescOcrEvtA " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtB " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtC " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtD " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtE " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtF " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtG " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "DescOcrEvtH " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "Tipo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "LocalEvtA " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtB " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtC " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtD " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtE " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtF " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtG " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "LocalEvtH " & fTpDado(TpDado.Caracter, 250,False)
            lSQL = lSQL & "Constraint PK_OCREVT "
            lSQL = lSQL & "Primary Key(CodProtControle, IdEvento, CodOcorrencia )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 44 continues at Label45.
            lPilhaRetorno.Push(44)
            GoTo FunctionA
        End If
        Label45:

        If Not fSeJaExisteTabela("ESO_S5001_BASETRAB") Then
            lProcesso = "Criando ESO_S5001_BASETRAB"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5001_BASETRAB ("

            ' ChaveSequencia and nrRecArqBase form the key here and in the next three tables. Only
            ' these two columns get True as the third fTpDado argument.
            lSQL = lSQL & "ChaveSequencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "nrRecArqBase " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "indApuracao " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "perApur " & fTpDado(TpDado.Caracter, 7, False)
            lSQL = lSQL & "tpInsc " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInsc " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "cpfTrab " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "nrProcJud " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "tpCR " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrCpSeg " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescSeg " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpInscEstab " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInscEstab " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "codLotacao " & fTpDado(TpDado.Caracter, 30, False)
            lSQL = lSQL & "matricula " & fTpDado(TpDado.Caracter, 30, False)
            lSQL = lSQL & "codCateg " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indSimples " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "ind13 " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "tpValor " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "valor " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpCREstab " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrCsSegTerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescTerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "Constraint PK_S5001 "
            lSQL = lSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 45 continues at Label46. In a full run the bar then stands at CShort(91.84) =
            ' 92.
            lPilhaRetorno.Push(45)
            GoTo FunctionA
        End If
        Label46:

        If Not fSeJaExisteTabela("ESO_S5002_IRRF") Then
            lProcesso = "Criando ESO_S5002_IRRF"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5002_IRRF ("

            ' Same key pair as ESO_S5001_BASETRAB, with far fewer columns. vrIrrfDesc and valor
            ' use TpDado.Decimal.
            lSQL = lSQL & "ChaveSequencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "nrRecArqBase " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "perApur " & fTpDado(TpDado.Caracter, 7, False)
            lSQL = lSQL & "tpInsc " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInsc " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "cpfTrab " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "codCateg " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "tpValor " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "valor " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpCR " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrIrrfDesc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "Constraint PK_S5002 "
            lSQL = lSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 46 continues at Label47.
            lPilhaRetorno.Push(46)
            GoTo FunctionA
        End If
        Label47:

        If Not fSeJaExisteTabela("ESO_S5012_IRRF_CC") Then
            lProcesso = "Criando ESO_S5012_IRRF_CC"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5012_IRRF_CC ("

            ' The only 255-character column in this table is observacao. Every other text column
            ' is at most 50 characters.
            lSQL = lSQL & "ChaveSequencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "nrRecArqBase " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "perApur " & fTpDado(TpDado.Caracter, 7, False)
            lSQL = lSQL & "tpInsc " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInsc " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "natInfo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indExistInfo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "observacao " & fTpDado(TpDado.Caracter, 255, False)
            lSQL = lSQL & "tpCR " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrCR " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "Constraint PK_S5012 "
            lSQL = lSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 47 continues at Label48.
            lPilhaRetorno.Push(47)
            GoTo FunctionA
        End If
        Label48:

        If Not fSeJaExisteTabela("ESO_S5011_CSCC") Then
            lProcesso = "Criando ESO_S5011_CSCC"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_S5011_CSCC ("

            ' Longest statement of the update. It is still a single Execute call, and on failure
            ' TestErr shows the whole text in its message. FunctionA's name search only needs the
            ' first parenthesis, which lies near the start.
            lSQL = lSQL & "ChaveSequencia " & fTpDado(TpDado.InteiroLongo, , True)
            lSQL = lSQL & "nrRecArqBase " & fTpDado(TpDado.Caracter, 50, True)
            lSQL = lSQL & "IdEvento " & fTpDado(TpDado.Caracter, 50, False)
            lSQL = lSQL & "indApuracao " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "perApur " & fTpDado(TpDado.Caracter, 7, False)
            lSQL = lSQL & "tpInsc " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInsc " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "natInfo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indExistInfo " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "observacao " & fTpDado(TpDado.Caracter, 255, False)
            lSQL = lSQL & "classTrib " & fTpDado(TpDado.Caracter, 2, False)
            lSQL = lSQL & "indCoop " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indConstr " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indApurAliqFap " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "indSubstPatr " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "percRedContrib " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "fatorMes " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "fator13 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpInscEstab " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInscEstab " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "cnaeprep " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "aliqRatEstab " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "fapEstab " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "aliqRatAjustEstab " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "indSubstPatrObra " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "codLotacao " & fTpDado(TpDado.Caracter, 30, False)
            lSQL = lSQL & "fpas " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "codTercs " & fTpDado(TpDado.Caracter, 10, False)
            lSQL = lSQL & "codTerc " & fTpDado(TpDado.Caracter, 10, False)
            lSQL = lSQL & "tpInscContrat " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInscContrat " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "tpInscProp " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "nrInscProp " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "cnpjOpPortuarioLotac " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "aliqRatOP " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "fapOP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "aliqRatAjustOP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "indIncid " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "codCateg " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "vrBcCp " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrBcCp15 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrBcCp20 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrBcCp25 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSuspBcCp " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSuspBcCp15 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSuspBcCp20 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSuspBcCp25 " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescCP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCpSeg " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescSest " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCalcSest " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescSenat " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCalcSenat " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSalFam " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSalMat " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "cnpjOpPortuario " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "percRedContribOpPort " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "indAquis " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "vlrAquis " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCPDescPR " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCPNRet " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrRatNRet " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSenarNRet " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCPCalcPR " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrRatDescPR " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrRatCalcPR " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSenarDesc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSenarCalc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "indComerc " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "vrBcComPRComerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCPSuspComerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrRatSuspComerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSenarSuspComerc " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "fpasSindAVNP " & fTpDado(TpDado.InteiroCurto, , False)
            lSQL = lSQL & "codTercsAVNP " & fTpDado(TpDado.Caracter, 10, False)
            lSQL = lSQL & "vlrRemunAVNP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vr13AVNP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrDescCPAVNP " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpCR " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrCREstab " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrSuspCREstab " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "tpCRCS " & fTpDado(TpDado.InteiroLongo, , False)
            lSQL = lSQL & "vrCRCS " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "vrCRSusp " & fTpDado(TpDado.Decimal, , False)
            lSQL = lSQL & "Constraint PK_S5011 "
            lSQL = lSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Push 48 continues at Label49. Forty-eight executed statements give CShort(97.96) =
            ' 98.
            lPilhaRetorno.Push(48)
            GoTo FunctionA
        End If
        Label49:

        If Not fSeJaExisteTabela("ESO_CERTIFICADO_DIGITAL") Then
            lProcesso = "Criando ESO_CERTIFICADO_DIGITAL"
            lSQL = "CREATE " & mTableComplemento & " TABLE ESO_CERTIFICADO_DIGITAL ("

            ' Keyed by (CodEmpresa, NroFilial), the same company and branch columns that
            ' ESO_SOLICIT_TOT_BASES declares, with the same types.
            lSQL = lSQL & "CodEmpresa " & fTpDado(TpDado.Caracter, 3, True)
            lSQL = lSQL & "NroFilial " & fTpDado(TpDado.InteiroCurto, , True)
            lSQL = lSQL & "Cnpj " & fTpDado(TpDado.Caracter, 20, False)
            lSQL = lSQL & "Razao " & fTpDado(TpDado.Caracter, 120, False)
            lSQL = lSQL & "Validade " & fTpDado(TpDado.Data,,False)

            lSQL = lSQL & "Constraint PK_ESOCERT "
            lSQL = lSQL & "Primary Key(CodEmpresa, NroFilial )"
            If mClasseBD = 1 Then
                lSQL = lSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lSQL = lSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lSQL = lSQL & ")"
            End If
            ' Last push. If all 49 steps ran, FunctionA sets 49 * 2.0408 = 100 before returning to
            ' Label50.
            lPilhaRetorno.Push(49)
            GoTo FunctionA
        End If
        Label50:

        ' The bar is set to 100 unconditionally, so it finishes full even when most steps were
        ' skipped and lTotal stayed small.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result signals success to the caller.
        fSvcPack693 = ""
        ' Shared exit for success and for an abort chosen in TestErr. CR_Termina closes the
        ' progress window on both paths.
        Label51:
        oProg.CR_Termina()
        Exit Function
        ' Handler for every error after the On Error line. It needs lProcesso and lSQL to still
        ' describe the failing step, which holds because each step sets both before its jump.
        TestErr:

        ' The message reads "(number)-description", then a line "Processo: caption", then the full
        ' SQL text. The question in the next line is appended directly after the SQL.
        lErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSQL
        ' Yes resumes at the statement after the failing one. For an error in mHdlADO.Execute,
        ' that is the rest of FunctionA, so the failed step is still counted and the pop moves on
        ' to the next step.
        If VB6Methods.MsgBox6(lErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' No stores the message as the result, and Resume Label51 ends error handling before the
        ' progress window is closed and the function exits.
        fSvcPack693 = lErro
        Resume Label51

        ' Shared executor, reached only by GoTo right after a push. It runs lSQL, updates the bar
        ' and jumps back through the popped number.
        FunctionA:

        ' AtualizaPostgres receives the statement first and mHdlADO.Execute second, both through
        ' the same lSQL variable.
        AtualizaPostgres(lSQL)
        mHdlADO.Execute(lSQL)

        ' Only mClasseBD 0 runs the table-name extraction. DROP TABLE and CREATE INDEX texts never
        ' match the search and skip it.
        If mClasseBD = 0 Then
            ' InStr returns 0 when the CREATE prefix is absent, and the If treats any nonzero
            ' position as found.
            lPos1 = InStr(lSQL, "CREATE " & mTableComplemento & " TABLE")
            If lPos1 Then
                lPos2 = InStr(lSQL, "(")
                ' The name is the text between the prefix and the first "(", trimmed. For a
                ' 14-character prefix at lPos1 = 1 followed by " ESO_PROT_CONT (", the "(" is at
                ' 30, Mid starts at 15 and takes 30 - 1 - 14 = 15 characters, and Trim leaves
                ' ESO_PROT_CONT.
                lNomeTabela = Trim(Mid$(lSQL, lPos1 + Len("CREATE " & mTableComplemento & " TABLE"), lPos2 - lPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        ' Counts only statements that were run, and at most 49 steps can push. The largest value
        ' is 49 * lPercent = 100, which fits the CShort conversion.
        lTotal = lTotal + 1
        ' lTotal * lPercent stays within 0 to 100 because at most 49 steps push. For example, 7
        ' executed statements give CShort(14.29) = 14.
        lPos1 = oProg.CR_SetProgresso(lProcesso, CShort(lTotal * lPercent))
        VB6Methods.DoEvents6()

        ' An empty stack means FunctionA was entered without a push. Error 3 is the VB "Return
        ' without GoSub" code, and raising it sends control to TestErr.
        If lPilhaRetorno.Count = 0 Then Err.Raise(3)

        ' The popped number selects the label after the pushing step. Numbers 1 to 34 map to the
        ' same label number, and 35 to 49 map one higher, ending at Label50.
        Select Case lPilhaRetorno.Pop()
            Case 1 : GoTo Label1
            Case 2 : GoTo Label2
            Case 3 : GoTo Label3
            Case 4 : GoTo Label4
            Case 5 : GoTo Label5
            Case 6 : GoTo Label6
            Case 7 : GoTo Label7
            Case 8 : GoTo Label8
            Case 9 : GoTo Label9
            Case 10 : GoTo Label10
            Case 11 : GoTo Label11
            Case 12 : GoTo Label12
            Case 13 : GoTo Label13
            Case 14 : GoTo Label14
            Case 15 : GoTo Label15
            Case 16 : GoTo Label16
            Case 17 : GoTo Label17
            Case 18 : GoTo Label18
            Case 19 : GoTo Label19
            Case 20 : GoTo Label20
            Case 21 : GoTo Label21
            Case 22 : GoTo Label22
            Case 23 : GoTo Label23
            Case 24 : GoTo Label24
            Case 25 : GoTo Label25
            Case 26 : GoTo Label26
            Case 27 : GoTo Label27
            Case 28 : GoTo Label28
            Case 29 : GoTo Label29
            Case 30 : GoTo Label30
            Case 31 : GoTo Label31
            Case 32 : GoTo Label32
            Case 33 : GoTo Label33
            Case 34 : GoTo Label34
            ' There is no Label35, so step 35 returns to Label36, the same place the gate jumps to
            ' when it skips the whole index group.
            Case 35 : GoTo Label36
            Case 36 : GoTo Label37
            Case 37 : GoTo Label38
            Case 38 : GoTo Label39
            Case 39 : GoTo Label40
            Case 40 : GoTo Label41
            Case 41 : GoTo Label42
            Case 42 : GoTo Label43
            Case 43 : GoTo Label44
            Case 44 : GoTo Label45
            Case 45 : GoTo Label46
            Case 46 : GoTo Label47
            Case 47 : GoTo Label48
            Case 48 : GoTo Label49
            Case 49 : GoTo Label50
        End Select
        ' Reached only for a popped value outside 1 to 49, and every push in the function uses a
        ' value in that range.
        Exit Function

    End Function

End Module
