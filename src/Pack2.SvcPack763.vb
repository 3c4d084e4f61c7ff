' Applies update pack 763 to the database schema. It adds missing columns to several eSocial and
' payroll tables, creates ESO_S1295_SOL_TOT_PAG (with an IdEvento index) and ESO_TEMP_GRUPO1,
' drops and recreates ESO_AFAST_TEMPORARIO with its own index, and finally runs
' fAtualizaTipoDependESoclialV23. Each step checks the catalog with fSeJaExisteTabela or
' fSeJaExisteColuna, builds one statement in mSQL, pushes a step code onto mPilhaRetorno and jumps
' to the shared Monta_SQL block. Monta_SQL executes the statement, advances the progress bar, pops
' the code and jumps to the next step's label, so steps run strictly in label order. A step whose
' change is already present is passed over without executing anything, and runtime errors are
' routed to ErrFim, which lets the user continue or stop.
Imports ADODB
Imports CRLib80.CRBancos
Imports CRLib80.CRConstantes
Imports CRLib80.CRMontas
Imports CRLib80.CRProibidas
Imports CRLib80.CRRastreia
Imports CRLib80.CRRotinas
Imports CRLib80.CRTabela3
Imports CRLibFAD80.Constantes
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ''' <summary>
    ''' Returns "" when no error was reported. Otherwise it returns the ErrFim message of a step the
    ''' user chose to stop at, the mMsgErro of the final step, or the tablespace notice when the
    ''' Oracle dialog is abandoned.
    ''' </summary>
    Public Function fSvcPack763() As String
        Dim mSQL As String = ""
        Dim PosIni As Short
        Dim Pos As Short
        Dim mProcesso As String = ""
        Dim mMsg As String = ""
        Dim mTabela As String = ""

        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAP As String = ""
        Dim mAlt As String = ""
        ' k is the progress share of one executed statement: 100 / 17 ≈ 5.88 percent, one share
        ' for each step code from 1 to 17 pushed below.
        Dim k As Double
        Dim pp As Short
        Dim sReturn As String
        ' mPilhaRetorno acts as the return address of the GoTo subroutine Monta_SQL. Each step
        ' pushes one code immediately before jumping there, and Monta_SQL pops it right after, so
        ' the stack never holds more than one entry.
        Dim mPilhaRetorno As Stack(Of Integer)
        mPilhaRetorno = New Stack(Of Integer)
        ' From here on any runtime error, including a failing Execute, lands in ErrFim while
        ' mProcesso and mSQL still describe the step that failed.
        On Error GoTo ErrFim

        'Inicializa barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 763"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Numerador barra de progresso
        k = 100 / 17
        pp = 0
        ' The bar shows one share (≈ 5.88) before anything runs. The first executed statement sets
        ' pp to 1 and writes the same value again, so the bar only moves forward from the second
        ' statement on.
        oProg.CR_SetProgresso("Verificação", k * 1)
        DoEvents6()

        ' Both tablespace names feed every Oracle CREATE below. The dialog opens only when either
        ' one is still empty, so a session that already holds both goes straight to the steps.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            'Se for Oracle, solicita nome do(s) Tablespace(s)
            mProcesso = "Solicitação Tablespaces"
            ' Style 1 opens the form modally, so gfTSStatus is read only after the user closes it.
            SPTablespace.Show(1, Nothing)
            'Se abortou sem informar os Tablespaces...
            If Not gfTSStatus Then
                ' This early exit must close the progress window itself because it bypasses Erro.
                ' No schema change has been made at this point.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Fills mInc, mAP and mFP, which every ALTER statement below uses to wrap
        ' its column list. They must be set before label 10.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)
        'Acrescentar
        'Separador de campos = cCRLF
        'Separador de Valores = cCRLF
        '---------------------------------------------------------------------------
        '1) Adiciona Tabela ESO_S1295_SOL_TOT_PAG
        '08/07/2016
        '---------------------------------------------------------------------------
10:
        ' Step 1: adds cadIni. When the column already exists, execution falls through to label 20
        ' without executing anything and without advancing pp.
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "cadIni") Then
            'Alterando tabela...
            mProcesso = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "cadIni " & fTpDado(10, 1, False, 2)   'Texto - 01 caracteres
            mSQL = mSQL & mFP
            mPilhaRetorno.Push(1)
            GoTo Monta_SQL
        End If
20:
        ' When the table is missing, code 2 makes Monta_SQL return to label 30, so the IdEvento
        ' index is built right after the table. When it exists, GoTo 40 skips the index as well,
        ' so the index is only created together with its table.
        If Not fSeJaExisteTabela("ESO_S1295_SOL_TOT_PAG") Then
            'Criando Tabela ESO_S1295_SOL_TOT_PAG
            mProcesso = "Criando ESO_S1295_SOL_TOT_PAG"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1295_SOL_TOT_PAG ("
            ' The third fTpDado argument is True for exactly the five primary key columns listed
            ' in the constraint below, and every column of these CREATE statements passes 0 as the
            ' fourth argument.
            mSQL = mSQL & "DataGeracao " & fTpDado(8, 0, True, 0)   'Data
            mSQL = mSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)   'Data + Hora
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)   'Texto - 03 caracteres
            mSQL = mSQL & "Competencia " & fTpDado(4, 0, True, 0)   'Inteiro Longo - 04 caracteres
            mSQL = mSQL & "NroFilial " & fTpDado(3, 0, True, 0)   'Short =  2 caracteres
            mSQL = mSQL & "IndExportacao " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "Exportado " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "Evento " & fTpDado(10, 6, False, 0)   'Texto - 06 caracteres
            mSQL = mSQL & "idEvento " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "indApuracao " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "perApuracao " & fTpDado(10, 7, False, 0)   'Texto - 07 caracteres
            mSQL = mSQL & "tpAmb " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "procEmi " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "verProc " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "tpInscricao " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "nrInscricao " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "nmResp " & fTpDado(10, 70, False, 0)   'Texto - 70 caracteres
            mSQL = mSQL & "cpfResp " & fTpDado(10, 11, False, 0)   'Texto - 11 caracteres
            mSQL = mSQL & "telefone " & fTpDado(10, 13, False, 0)   'Texto - 13 caracteres
            mSQL = mSQL & "email " & fTpDado(10, 60, False, 0)   'Texto - 60 caracteres
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "Constraint PK_ESO_S1295 "
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial)"
            ' On Oracle the primary key index is placed in gsTSINDEX and the table data in
            ' gsTSDADOS, both gathered at the start. Every other database class just closes the
            ' column list.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilhaRetorno.Push(2)
            GoTo Monta_SQL
        Else
            GoTo 40
        End If
30:
        ' Reached only through code 2 popped in Monta_SQL, which means ESO_S1295_SOL_TOT_PAG was
        ' created during this run.
        mProcesso = "Criando Indice ID de ESO_S1295_SOL_TOT_PAG"
        mSQL = "CREATE INDEX IDX_S1295 ON ESO_S1295_SOL_TOT_PAG(IdEvento)"
        If mClasseBD = 1 Then mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        mPilhaRetorno.Push(3)
        GoTo Monta_SQL
        '---------------------------------------------------------------------------
        '2) Adiciona Tabela ESO_TEMP_GRUPO1
        '08/07/2016
        '---------------------------------------------------------------------------
40:
        ' No index step follows this table. Whether it is created (code 4) or already exists
        ' (fall-through), execution continues at label 50.
        If Not fSeJaExisteTabela("ESO_TEMP_GRUPO1") Then
            'Criando Tabela ESO_TEMP_GRUPO1
            mProcesso = "Criando ESO_TEMP_GRUPO1"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_TEMP_GRUPO1 ("
            mSQL = mSQL & "NroEstacao " & fTpDado(4, 0, True, 0)   'Inteiro Longo - 04 caracteres
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)   'Texto - 03 caracteres
            mSQL = mSQL & "idEvento " & fTpDado(10, 50, True, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "Operacao " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "Constraint PK_ESO_TEMP "
            mSQL = mSQL & "Primary Key(NroEstacao, CodEmpresa, idEvento)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilhaRetorno.Push(4)
            GoTo Monta_SQL
        End If
50:
        ' The ALTER runs only when the table exists and lacks cnpjEmpregAnt. Only that one column
        ' is tested; the other three columns in the same statement are not checked individually.
        If fSeJaExisteTabela("ESO_S1200_REMUN") Then
            If Not fSeJaExisteColuna("ESO_S1200_REMUN", "cnpjEmpregAnt") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S1200_REMUN"
                mSQL = "ALTER TABLE ESO_S1200_REMUN" & mInc & mAP
                ' In each multi-column ALTER of this function, every column but the last passes 3
                ' as the fourth fTpDado argument and the last passes 4.
                mSQL = mSQL & "cnpjEmpregAnt " & fTpDado(10, 20, False, 3)   'Texto - 20 caracteres
                mSQL = mSQL & "matricAnt " & fTpDado(10, 50, False, 3)   'Texto - 50 caracteres
                mSQL = mSQL & "dtAdm " & fTpDado(8, 0, False, 3)   'Data
                mSQL = mSQL & "obsInfoCompl " & fTpDado(10, 255, False, 4)   'Texto - 255 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(5)
                GoTo Monta_SQL
            End If
        End If
60:
        ' Labels 60, 70, 140 and 160 add the same two-character tpDep column to four related
        ' tables, each guarded by both a table check and a column check.
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PLSAUOPDP", "tpDep") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S1200_REMUN_REC_PLSAUOPDP"
                mSQL = "ALTER TABLE ESO_S1200_REMUN_REC_PLSAUOPDP" & mInc & mAP
                mSQL = mSQL & "tpDep " & fTpDado(10, 2, False, 4)   'Texto - 02 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(6)
                GoTo Monta_SQL
            End If
        End If
70:
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PLSAUOPDP", "tpDep") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S1202_RMRPPS_REC_PLSAUOPDP"
                mSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP" & mInc & mAP
                mSQL = mSQL & "tpDep " & fTpDado(10, 2, False, 4)   'Texto - 02 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(7)
                GoTo Monta_SQL
            End If
        End If
80:
        If fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then
            If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_PA", "compAcConv") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S1200_REMUN_REC_PA"
                mSQL = "ALTER TABLE ESO_S1200_REMUN_REC_PA" & mInc & mAP
                mSQL = mSQL & "compAcConv " & fTpDado(10, 7, False, 3)   'Texto - 07 caracteres
                mSQL = mSQL & "remunSuc " & fTpDado(10, 1, False, 4)   'Texto - 01 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(8)
                GoTo Monta_SQL
            End If
        End If
90:
        ' Labels 90 and 91 test only the column and not the table, and add the same pair of
        ' columns (a 7-character text and a short) to FICHAFINANC_HEADER and PARAMCALC.
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihEScompAcConv") Then
            'Alterando tabela...
            mProcesso = "Alterando FICHAFINANC_HEADER"
            mSQL = "ALTER TABLE FICHAFINANC_HEADER" & mInc & mAP
            mSQL = mSQL & "fihEScompAcConv " & fTpDado(10, 7, False, 3)   'Texto - 07 caracteres
            mSQL = mSQL & "fihESremunSuc " & fTpDado(3, 0, False, 4)   'Short =  2 caracteres
            mSQL = mSQL & mFP
            mPilhaRetorno.Push(9)
            GoTo Monta_SQL
        End If
91:
        If Not fSeJaExisteColuna("PARAMCALC", "pclEScompAcConv") Then
            'Alterando tabela...
            mProcesso = "Alterando PARAMCALC"
            mSQL = "ALTER TABLE PARAMCALC" & mInc & mAP
            mSQL = mSQL & "pclEScompAcConv " & fTpDado(10, 7, False, 3)   'Texto - 07 caracteres
            mSQL = mSQL & "pclESremunSuc " & fTpDado(3, 0, False, 4)   'Short =  2 caracteres
            mSQL = mSQL & mFP
            mPilhaRetorno.Push(10)
            GoTo Monta_SQL
        End If
100:
        ' Whenever ESO_AFAST_TEMPORARIO exists it is dropped, so label 110 recreates it from the
        ' definition below on every run and any rows it held are lost.
        If fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            mSQL = "DROP TABLE ESO_AFAST_TEMPORARIO"
            mPilhaRetorno.Push(11)
            GoTo Monta_SQL
        End If
110:
        ' After a successful drop, code 11 returns here, the test is False and the table is
        ' created. GoTo 130 is taken only when the table still exists, for instance when the DROP
        ' failed and the user chose to continue in ErrFim.
        If Not fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            'Criando Tabela ESO_AFAST_TEMPORARIO
            mProcesso = "Criando ESO_AFAST_TEMPORARIO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMPORARIO ("
            mSQL = mSQL & "DataGeracao " & fTpDado(8, 0, True, 0)   'Data
            mSQL = mSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)   'Data + Hora
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)   'Texto - 03 caracteres
            mSQL = mSQL & "NroFilial " & fTpDado(3, 0, True, 0)   'Short =  2 caracteres
            mSQL = mSQL & "cpfTrab " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "nisTrab " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "CodPessoa " & fTpDado(4, 0, False, 0)   'Inteiro Longo - 04 caracteres
            mSQL = mSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "matricula " & fTpDado(10, 30, False, 0)   'Texto - 30 caracteres
            mSQL = mSQL & "DtOcorrencia " & fTpDado(8, 0, True, 0)   'Data
            mSQL = mSQL & "CodMotivo " & fTpDado(10, 2, True, 0)   'Texto - 02 caracteres
            mSQL = mSQL & "TpOcrAfast " & fTpDado(3, 0, True, 0)   'Short =  2 caracteres
            mSQL = mSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)   'Data
            mSQL = mSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)   'Data
            mSQL = mSQL & "DtGeracao " & fTpDado(8, 0, False, 0)   'Data
            mSQL = mSQL & "IndExportacao " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "Exportado " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "Evento " & fTpDado(10, 6, False, 0)   'Texto - 06 caracteres
            mSQL = mSQL & "idEvento " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "indRetificacao " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "nrRecibo " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "tpAmb " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "procEmi " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "verProc " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "tpInscricao " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "nrInscricao " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "nomeTrab " & fTpDado(10, 80, False, 0)   'Texto - 80 caracteres
            mSQL = mSQL & "codCateg " & fTpDado(10, 3, False, 0)   'Texto - 03 caracteres
            mSQL = mSQL & "dtAfastamento " & fTpDado(8, 0, False, 0)   'Data
            mSQL = mSQL & "codMotAfastamento " & fTpDado(10, 2, False, 0)   'Texto - 02 caracteres
            mSQL = mSQL & "infoMesmoMtv " & fTpDado(10, 1, False, 0)   'Texto - 01 caracteres
            mSQL = mSQL & "tpAcidenteTransito " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "observacaoAf1 " & fTpDado(10, 250, False, 0)   'Texto - 250 caracteres
            mSQL = mSQL & "observacaoAf2 " & fTpDado(10, 250, False, 0)   'Texto - 250 caracteres
            mSQL = mSQL & "observacaoAf3 " & fTpDado(10, 250, False, 0)   'Texto - 250 caracteres
            mSQL = mSQL & "observacaoAf4 " & fTpDado(10, 250, False, 0)   'Texto - 250 caracteres
            mSQL = mSQL & "codCID " & fTpDado(10, 10, False, 0)   'Texto - 10 caracteres
            mSQL = mSQL & "qtdDiasAfastamento " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "nomeMedico " & fTpDado(10, 80, False, 0)   'Texto - 80 caracteres
            mSQL = mSQL & "ideOC " & fTpDado(3, 5, False, 0)   'Short
            mSQL = mSQL & "nrCRM " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "ufCRM " & fTpDado(10, 2, False, 0)   'Texto - 02 caracteres
            mSQL = mSQL & "cnpjCessionario " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "infoOnus " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "cnpjSindicato " & fTpDado(10, 20, False, 0)   'Texto - 20 caracteres
            mSQL = mSQL & "infoOnusRemuneracao " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "RetifOrigRetif " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "RetifTpProc " & fTpDado(3, 0, False, 0)   'Short =  2 caracteres
            mSQL = mSQL & "RetifNrProc " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "dtRetorno " & fTpDado(8, 0, False, 0)   'Data
            mSQL = mSQL & "codMotAfastamentoRet " & fTpDado(10, 2, False, 0)   'Texto - 02 caracteres
            mSQL = mSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)   'Texto - 50 caracteres
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)   'Texto - 250 caracteres
            mSQL = mSQL & "Constraint PK_ESO_AFATEMP "
            ' All eight key columns pass True as the third fTpDado argument, matching the rule
            ' followed by the other CREATE statements.
            mSQL = mSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, CodMotivo, TpOcrAfast)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            mPilhaRetorno.Push(12)
            GoTo Monta_SQL
        Else
            GoTo 130
        End If
120:
        ' Reached only through code 12, right after ESO_AFAST_TEMPORARIO was created in this run.
        ' On Oracle the index goes to gsTSINDEX.
        mProcesso = "Criando Indice ID de ESO_AFAST_TEMPORARIO"
        mSQL = "CREATE INDEX IDX_S2230 ON ESO_AFAST_TEMPORARIO(IdEvento)"
        If mClasseBD = 1 Then mSQL = mSQL & " TABLESPACE " & gsTSINDEX
        mPilhaRetorno.Push(13)
        GoTo Monta_SQL
130:
        ' Unlike step 1 on the same table, this step checks that the table exists before testing
        ' for clauAsseg.
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "clauAsseg") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_CAD_TRABALHADOR"
                mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
                mSQL = mSQL & "clauAsseg " & fTpDado(10, 1, False, 4)   'Texto - 01 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(14)
                GoTo Monta_SQL
            End If
        End If
140:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_PLSAUOPDP") Then
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_PLSAUOPDP", "tpDep") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S2299_REMUN_REC_PLSAUOPDP"
                mSQL = "ALTER TABLE ESO_S2299_REMUN_REC_PLSAUOPDP" & mInc & mAP
                mSQL = mSQL & "tpDep " & fTpDado(10, 2, False, 4)   'Texto - 02 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(15)
                GoTo Monta_SQL
            End If
        End If
150:
        If fSeJaExisteTabela("ESO_S2299_REMUN_REC_PA") Then
            If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_PA", "compAcConv") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S2299_REMUN_REC_PA"
                mSQL = "ALTER TABLE ESO_S2299_REMUN_REC_PA" & mInc & mAP
                mSQL = mSQL & "compAcConv " & fTpDado(10, 7, False, 4)   'Texto - 07 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(16)
                GoTo Monta_SQL
            End If
        End If
160:
        If fSeJaExisteTabela("ESO_S2399_REMUN_REC_PLSAUOPDP") Then
            If Not fSeJaExisteColuna("ESO_S2399_REMUN_REC_PLSAUOPDP", "tpDep") Then
                'Alterando tabela...
                mProcesso = "Alterando ESO_S2399_REMUN_REC_PLSAUOPDP"
                mSQL = "ALTER TABLE ESO_S2399_REMUN_REC_PLSAUOPDP" & mInc & mAP
                mSQL = mSQL & "tpDep " & fTpDado(10, 2, False, 4)   'Texto - 02 caracteres
                mSQL = mSQL & mFP
                mPilhaRetorno.Push(17)
                GoTo Monta_SQL
            End If
        End If
        'Este bloco sempre por último....
165:

        ' Reached through code 17 or by falling through when step 160 needs no change. sReturn is
        ' reset here, so earlier steps the user chose to continue past do not produce a return
        ' message.
        sReturn = ""

        'Atualizando Tipo de Dependente eSocial
        mProcesso = "Atualizando Tipo de Dependente eSocial"
        ' Progress here is pp * k. For example, after 3 executed statements it shows 3 × 5.88 ≈
        ' 17.6 percent.
        PosIni = oProg.CR_SetProgresso(mProcesso, pp * k)
        ' mMsgErro is cleared first so that a leftover message is not taken as a failure of this
        ' call. A False result with an empty message still counts as success and returns "".
        mMsgErro = ""
        If Not fAtualizaTipoDependESoclialV23() AndAlso mMsgErro <> "" Then
            sReturn = mMsgErro
            GoTo Erro
        End If

        'Termina processamento da barra de progresso
Erro:
        ' Erro is the shared exit for success, for a failure of the final step and for a stop
        ' chosen in ErrFim. The progress window is closed on each of these paths.
        oProg.CR_Termina()
        Return sReturn

'----------------------------------------------------------------------
ErrFim:
        '----------------------------------------------------------------------
        mMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mSQL
        ' Yes resumes at the statement after the failing one. If Execute failed, Monta_SQL still
        ' counts the statement and pops the step code, so the run moves on to the next step.
        If MsgBox6(mMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' On No, the message becomes the return value and Resume Erro closes the progress window
        ' before returning.
        sReturn = mMsg
        Resume Erro
        '----------------------------------------------------------------------
Monta_SQL:
        '----------------------------------------------------------------------
        Call AtualizaPostgres(mSQL)
        ' Every step arrives here with exactly one complete statement in mSQL, which
        ' AtualizaPostgres receives just before Execute. A failure here goes to ErrFim, which
        ' shows this SQL.
        mHdlADO.Execute(mSQL)
        ' Only CREATE TABLE statements on Access pass the new table name to
        ' sSetPermiteStrNula. ALTER, DROP and CREATE INDEX statements are not matched here.
        If mClasseBD = 0 Then
            'Access...
            PosIni = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            ' PosIni is reused here as the position of the CREATE text; 0 means not found.
            If PosIni Then
                Pos = InStr(mSQL, "(")
                ' Let L be Len("CREATE " & mTableComplemento & " TABLE"). For "CREATE … TABLE
                ' ESO_TEMP_GRUPO1 (…", PosIni is 1 and Mid starts at 1 + L. It takes Pos - 1 - L
                ' characters, stopping just before the first "(", and Trim leaves
                ' "ESO_TEMP_GRUPO1".
                mTabela = Trim(Mid(mSQL, PosIni + Len("CREATE " & mTableComplemento & " TABLE"), Pos - PosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mTabela)
            End If
        End If
        ' pp counts executed statements. With k = 100 / 17, the value reaches 100 only when all
        ' 17 statements run.
        pp = pp + 1
        ' The update reuses the label of the step just run. With pp = 17 the bar reaches 17 × 100
        ' / 17 = 100.
        PosIni = oProg.CR_SetProgresso(mProcesso, pp * k)
        DoEvents6()
        ' An empty stack means Monta_SQL was entered without a step code. Err.Raise(3) sends that
        ' case to ErrFim.
        If mPilhaRetorno.Count = 0 Then Err.Raise(3)

        ' Each code maps to the label that follows the step which pushed it. Codes 2 and 12 return
        ' into the index steps 30 and 120, and code 17 leads to the final block at 165.
        Select Case mPilhaRetorno.Pop
            Case 1
                GoTo 20
            Case 2
                GoTo 30
            Case 3
                GoTo 40
            Case 4
                GoTo 50
            Case 5
                GoTo 60
            Case 6
                GoTo 70
            Case 7
                GoTo 80
            Case 8
                GoTo 90
            Case 9
                GoTo 91
            Case 10
                GoTo 100
            Case 11
                GoTo 110
            Case 12
                GoTo 120
            Case 13
                GoTo 130
            Case 14
                GoTo 140
            Case 15
                GoTo 150
            Case 16
                GoTo 160
            Case 17
                GoTo 165
        End Select
        ' Reached only when the popped code matches no Case; every push in this function uses a
        ' code from 1 to 17.
        Return sReturn
        '----------------------------------------------------------------------
    End Function
End Module
