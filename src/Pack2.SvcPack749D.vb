' Brings the database schema up to the layout this update expects. It drops tables whose old
' layout is detected by a marker column, creates any table that does not exist along with most
' tables' IdEvento index, and adds columns to two existing tables. Each step builds its statement
' in mStepSQL, pushes a step number on mStackPulo and jumps to the shared ExecutaSQL block. That
' block runs the statement, advances the progress window, pops the number and jumps to the label
' after that step. Errors go to ErrorHandler, which lets the user skip the failing step or stop;
' the function returns an empty string on success or the error text.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Returns an empty string when the run reaches its end, and a message otherwise: either the
    ''' tablespace refusal text or the error text built in ErrorHandler when the user stops. Control
    ''' moves by GoTo rather than loops, so the order of the sections below is the order of the
    ''' schema changes. A table must be dropped before its recreate check runs, and it must exist
    ''' before its index step. oProg is set up here and CR_Termina runs before each exit of the
    ''' function.
    ''' </summary>
    Public Function fSvcPack749D() As String
        'StackATF=741D 
        Dim mStackPulo As New Stack(Of Integer) 'Para Desvio do ProximoStep a ser executado
        ' From here on, every runtime error lands in ErrorHandler, including a failed SQL
        ' execution. Its Resume Next or Resume EndAtualizaFim then decides whether the run goes on
        ' after the failing statement or ends.
        On Error GoTo ErrorHandler
        ' mStepSQL carries the statement of the current step and is also shown in the error
        ' message. mCol and mTabela are passed to CRRotinas.InicializaVariaveis. mCol is used only
        ' by the ALTER TABLE steps, and mTabela is later overwritten with the name parsed from
        ' each CREATE TABLE when mClasseBD is 0.
        Dim mStepSQL As String, mCol As String, mTabela As String 'Coluna/Tabela Usada
        ' mPre and mPos are filled by the same CRRotinas.InicializaVariaveis call and wrap the
        ' column list of each ALTER TABLE statement: mPre goes before the definitions and mPos
        ' after them.
        Dim mPre As String, mPos As String
        ' mP1 and mP2 hold InStr positions for the table-name parse in ExecutaSQL; InStr gives a
        ' 1-based position, or 0 when the text is not found. mP1 also receives the return value of
        ' CR_SetProgresso, and the next InStr overwrites it before any read.
        Dim mP1 As Short, mP2 As Short
        ' mNomeSolicitacao labels the step in two places, the progress window and the error
        ' message. For that reason each create or alter step sets it before building its SQL.
        Dim mNomeSolicitacao As String
        ' Because mStepSQL starts empty, an error raised before any step has built its SQL shows
        ' no statement text in the message, for example while asking for tablespaces.
        mStepSQL = ""
        'Para Erros de SubRotina
        Dim mMsgErro As String
        '------Controle
        With oProg
            ' These four settings on oProg are made before the first CR_SetProgresso call below,
            ' so the window already carries this title and process text when it first shows
            ' progress.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 749D"
            .CR_iTituloProcesso = "Atualizando tabelas fase 2..."
        End With

        Dim mCtlPart As Short
        ' nPercent is 100 / 43 = 2.3255..., and CShort rounds the product to the nearest whole
        ' number. The verification stage shows 2, five executed steps show CShort(11.63) = 12, and
        ' 43 steps show 100. mCtlPart is a Short, which is ample because it never exceeds 43.
        Dim nPercent As Double
        '------Controle
        nPercent = 100 / 43
        ' mCtlPart counts executed steps, and each step is worth nPercent (100 / 43) in the value
        ' passed to the progress window.
        mCtlPart = 0
        ' The verification stage passes one share, the same weight as one step.
        oProg.CR_SetProgresso("Verificação", CShort(nPercent * 1))
        ' DoEvents6 is called after each progress update, here and in ExecutaSQL, so the window
        ' can repaint between statements.
        VB6Methods.DoEvents6()
        '-------------------
        'inicializa as variaveis de tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' The tablespace prompt runs only when mClasseBD is 1 and at least one of gsTSDADOS or
            ' gsTSINDEX is still empty. That class is the only one whose CREATE statements below
            ' use these names.
            mNomeSolicitacao = "Solicitação Tablespaces"
            ' Once Show returns, gfTSStatus decides the run. When it is False, nothing has been
            ' executed yet and the function ends at once.
            My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' This early return happens before any SQL runs, so the schema is left untouched,
                ' and CR_Termina still closes the progress window.
                fSvcPack749D = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        '
        Call CRRotinas.InicializaVariaveis(mTabela, mCol, mPre, mPos)
        '
        'Evento S-1300-Tabela ESO_S1300_CONTR_SIND_PATRON
        '
        If (fSeJaExisteTabela("ESO_S1300_CONTR_SIND_PATRON")) Then
            ' In every drop section except the one for ESO_SAU_LOT_CARGO_RISCO, an existing table
            ' that still has a column named versao counts as the old layout. It is dropped so that
            ' the check at NxtP12 finds it gone and builds it again with the current columns. A
            ' table without versao is kept as it is.
            If (fSeJaExisteColuna("ESO_S1300_CONTR_SIND_PATRON", "versao")) Then
                ' Later drop steps do not set mNomeSolicitacao. If one fails, the error message shows
                ' the name of the last step that did set it.
                mNomeSolicitacao = "Removendo ESO_S1300_CONTR_SIND_PATRON"
                mStepSQL = "DROP TABLE ESO_S1300_CONTR_SIND_PATRON"
                ' Push followed by GoTo works like a call with a return address. ExecutaSQL runs
                ' mStepSQL, pops this number, and its Select Case jumps to the mapped label, here
                ' 1 to NxtP12. Every push is followed straight by the jump and ExecutaSQL pops
                ' before jumping back, so the stack holds at most one number at a time. A new step
                ' needs a new number, a Push and a matching Case.
                mStackPulo.Push(1)
                GoTo ExecutaSQL
            End If
        End If
NxtP12:
        ' The existence test is made again after the drop, so a dropped table is recreated here.
        ' If the drop failed and the user chose to continue, the table still exists and the whole
        ' block below is skipped, index included.
        If Not (fSeJaExisteTabela("ESO_S1300_CONTR_SIND_PATRON")) Then
            'Pode ser alimentado em mais de uma SQL tomar cuidado
            mNomeSolicitacao = "Criando ESO_S1300_CONTR_SIND_PATRON"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1300_CONTR_SIND_PATRON ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            ' The code puts no separator between column definitions. The text returned by fTpDado
            ' is therefore what joins one definition to the next and the last one to the
            ' Constraint clause. In this table the third argument is True for exactly the six
            ' primary-key columns and False for all the others.
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "Competencia " & fTpDado(4, 0, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indApuracao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "perApuracao " & fTpDado(10, 7, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            '---
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "cnpjSindic " & fTpDado(10, 20, True, 0)
            mStepSQL = mStepSQL & "tpContribSind " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "vlrContribSind " & fTpDado(7, 0, False, 0)
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            '---
            mStepSQL = mStepSQL & "Constraint PK_ESO_S1300 "
            ' The key allows one row per combination of DataGeracao, HoraGeracao, CodEmpresa,
            ' Competencia, NroFilial and cnpjSindic. Two rows that differ only in cnpjSindic can
            ' therefore coexist.
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, cnpjSindic)"
            ' With mClasseBD 1 the tail becomes "Primary Key(...) USING INDEX TABLESPACE
            ' <gsTSINDEX>) TABLESPACE <gsTSDADOS>". The key index goes to the index tablespace,
            ' and the column list closes before the table's own TABLESPACE clause. Any other class
            ' just closes the list with ")". Every CREATE TABLE below ends the same way.
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 2 jumps to NxtP13, which sits inside this If block. The index step therefore
            ' runs right after the table is created, without a second existence test, and Case 2
            ' is the only way to reach it.
            mStackPulo.Push(2)
            GoTo ExecutaSQL
' The IdEvento index is built only together with the table. A table that already existed before
' this run gets no index from this function, and with mClasseBD 1 the index goes to gsTSINDEX.
NxtP13:
            'Pode ser alimentado em mais de uma SQL tomar cuidado
            mNomeSolicitacao = "Criando Indice ID de ESO_S1300_CONTR_SIND_PATRON"
            '---------------
            mStepSQL = "CREATE INDEX IDX_S1300 ON ESO_S1300_CONTR_SIND_PATRON(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            ' Case 3 continues at NxtP2, the start of the ESO_AVISO_PREVIO section.
            mStackPulo.Push(3)
            GoTo ExecutaSQL
        End If
NxtP2:

        'Evento S-2250-Tabela ESO_AVISO_PREVIO
        '
        If (fSeJaExisteTabela("ESO_AVISO_PREVIO")) Then
            If (fSeJaExisteColuna("ESO_AVISO_PREVIO", "versao")) Then
                mStepSQL = "DROP TABLE ESO_AVISO_PREVIO"
                mStackPulo.Push(4)
                GoTo ExecutaSQL
            End If
        End If
NxtP14:
        ' This block runs when the table does not exist, either from the start or after the drop
        ' above. It creates the table and then, through Case 5 and NxtP15, its IdEvento index.
        If Not (fSeJaExisteTabela("ESO_AVISO_PREVIO")) Then
            mNomeSolicitacao = "Criando ESO_AVISO_PREVIO"

            'Principal
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_AVISO_PREVIO ("
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)

            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            '---
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "dtOcorrencia " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "dtAvisoPrevio " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "dtProjAfastamento " & fTpDado(8, 0, False, 0)
            '---
            mStepSQL = mStepSQL & "tpAvisoPrevio " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "dtCancAvisoPrevio " & fTpDado(8, 0, False, 0)
            '---
            mStepSQL = mStepSQL & "motivoCancAvisoPrevio " & fTpDado(3, 0, False, 0)
            '---
            mStepSQL = mStepSQL & "observacao " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESO_AVPRE "
            ' The key is DataGeracao, HoraGeracao, CodEmpresa, NroFilial and ChvIdentificacao;
            ' this table has no Competencia column. ChvIdentificacao names the column declared as
            ' chvIdentificacao, and the two match because unquoted SQL identifiers are not
            ' case-sensitive.
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 5 returns to NxtP15 for the index, and Case 6 then moves on to NxtP16.
            mStackPulo.Push(5)
            GoTo ExecutaSQL
NxtP15:
            mNomeSolicitacao = "Criando Indice ID de ESO_AVISO_PREVIO"
            mStepSQL = "CREATE INDEX IDX_S2250 ON ESO_AVISO_PREVIO(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(6)
            GoTo ExecutaSQL
        End If

        'Evento S-2400-Tabela
NxtP16:
        ' ESO_S2400_BENEF_PREVID has no drop step. An existing table is kept whatever its columns,
        ' and the table is created only when it does not exist.
        If Not (fSeJaExisteTabela("ESO_S2400_BENEF_PREVID")) Then
            mNomeSolicitacao = "Criando ESO_S2400_BENEF_PREVID"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2400_BENEF_PREVID ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao  " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "Competencia " & fTpDado(4, 0, True, 0)
            ' Unlike the tables above, NroFilial is optional here and outside the key. The key
            ' instead runs through Competencia, chvIdentificacao, tpBenef and nrBenef, all passed
            ' True.
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            '---
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "cpfBenef " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nmBenefic " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "dtNascto " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "codMunicipioNascto " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "ufNascto " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "paisNascto " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "paisNacionalidade " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "nomeMae " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "nomePai " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "tpLogradouroEndBR " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "descLogradouroEndBR " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "nrLogradouroEndBR " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "complementoEndBR " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "bairroEndBR " & fTpDado(10, 60, False, 0)
            mStepSQL = mStepSQL & "cepEndBR " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "codMunicipioEndBR " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "ufEndBR " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "paisResidenciaEndExt " & fTpDado(10, 5, False, 0)
            mStepSQL = mStepSQL & "descLogradouroEndExt " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "nrLogradouroEndExt " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "complementoEndExt " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "bairroEndExt " & fTpDado(10, 60, False, 0)
            mStepSQL = mStepSQL & "nomeCidadeEndExt " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "codPostalEndExt " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpPlanRP " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "tpBenef " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "nrBenef " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "tpBenefIni " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "nrBenefIni " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "dtBenefIni " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "vrBenefIni " & fTpDado(7, 0, False, 0)
            mStepSQL = mStepSQL & "idQuotaIni " & fTpDado(10, 100, False, 0)
            mStepSQL = mStepSQL & "cpfInstIni " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpBenefAlt " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "nrBenefAlt " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "dtIniBenefAlt " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "vrBenefAlt " & fTpDado(7, 0, False, 0)
            mStepSQL = mStepSQL & "idQuotaAlt " & fTpDado(10, 100, False, 0)
            mStepSQL = mStepSQL & "cpfInstAlt " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpBenefFim " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "nrBenefFim " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "dtBenefFim " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "mtvFim " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_S2400BPR "
            ' Two rows with the same DataGeracao, HoraGeracao, CodEmpresa, Competencia and
            ' chvIdentificacao but a different tpBenef or nrBenef are both accepted. A row that
            ' repeats all seven key values is rejected.
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, tpBenef, nrBenef)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 7 returns to NxtP17 inside this block for the index, and Case 8 continues at
            ' NxtP18.
            mStackPulo.Push(7)
            GoTo ExecutaSQL
NxtP17:
            mNomeSolicitacao = "Criando Indice ID de ESO_S2400_BENEF_PREVID"
            mStepSQL = "CREATE INDEX IDX_S2400 ON ESO_S2400_BENEF_PREVID(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(8)
            GoTo ExecutaSQL
        End If
NxtP18:
        'Evento S-2210-Tabela ESO_ACID_TRABALHO-ESO_ACID_TRAB_PART_ATINGIDA-ESO_ACID_TRAB_AG_CAUSADOR
        '
        If (fSeJaExisteTabela("ESO_ACID_TRABALHO")) Then
            If (fSeJaExisteColuna("ESO_ACID_TRABALHO", "versao")) Then
                mStepSQL = "DROP TABLE ESO_ACID_TRABALHO"
                mStackPulo.Push(9)
                GoTo ExecutaSQL
NxtP19:
                mStepSQL = "DROP TABLE ESO_ACID_TRAB_PART_ATINGIDA"
                mStackPulo.Push(10)
                GoTo ExecutaSQL
NxtP20:
                mStepSQL = "DROP TABLE ESO_ACID_TRAB_AG_CAUSADOR"
                mStackPulo.Push(11)
                GoTo ExecutaSQL
            End If
        End If
NxtP21:
        'Evento S-2210-Tabela ESO_ACID_TRABALHO
        If Not (fSeJaExisteTabela("ESO_ACID_TRABALHO")) Then
            ' This block creates the table, either after the drop or because it does not exist.
            ' Case 12 then goes to NxtP22 for the IdEvento index, and Case 13 to NxtP23, the first
            ' companion table.
            mNomeSolicitacao = "Criando ESO_ACID_TRABALHO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRABALHO ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            ' DtOcorrencia is required because it is part of the key. The same chvIdentificacao
            ' can therefore have one row per DtOcorrencia for equal DataGeracao, HoraGeracao,
            ' CodEmpresa and NroFilial.
            mStepSQL = mStepSQL & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpRegistradorCAT " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "tpInscRegCAT " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscRegCAT " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "codCateg " & fTpDado(10, 3, False, 0)
            mStepSQL = mStepSQL & "dtNascto " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "codCargo " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "dtAcidente " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "horaAcidente " & fTpDado(10, 4, False, 0)
            mStepSQL = mStepSQL & "horasTrabAntesAcidente " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "tpAcidente " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "tpCat " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "indCatParcial " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "indCatObito " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "dtObito " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "indComunicPolicia " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "codSitGeradora " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "iniciatCAT " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "observacaoCAT " & fTpDado(10, 255, False, 0)
            mStepSQL = mStepSQL & "tpLocal " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "descLocal " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "descLogradouro " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "nrLogradouroLocal " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "codMunicipio " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "uf " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "cnpjLocalAcidente " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "paisLocalAcid " & fTpDado(10, 3, False, 0)
            mStepSQL = mStepSQL & "codPostalLocalAcid " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "codCNES " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "dtAtendimento " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "hrAtendimento " & fTpDado(10, 4, False, 0)
            mStepSQL = mStepSQL & "indInternacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "durTratamento " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "indAfastamento " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "dscLesao " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "descLesao1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "descLesao2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "descLesao3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "descLesao4 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "diagProvavel1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "diagProvavel2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "diagProvavel3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "diagProvavel4 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "codCID " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "observacao1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacao2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacao3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacao4 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "nomeMedico " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "ideOC " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrCRM " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "ufCRM " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "dtCatOrigem " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "nrCatOrigem " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESO_ACTRA "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(12)
            GoTo ExecutaSQL
NxtP22:
            mNomeSolicitacao = "Criando Indice ID de ESO_ACID_TRABALHO"
            '---------------
            mStepSQL = "CREATE INDEX IDX_S2210 ON ESO_ACID_TRABALHO(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(13)
            GoTo ExecutaSQL
        End If
NxtP23:
        'Evento S-2210-Tabela ESO_ACID_TRAB_PART_ATINGIDA
        If Not (fSeJaExisteTabela("ESO_ACID_TRAB_PART_ATINGIDA")) Then
            ' The companion tables repeat the leading identifying columns of ESO_ACID_TRABALHO,
            ' and their keys extend its six-column key by one column, here codParteAtingida. One
            ' ESO_ACID_TRABALHO key can thus match many rows here. No foreign key is declared, so
            ' the link rests only on matching values.
            mNomeSolicitacao = "Criando ESO_ACID_TRAB_PART_ATINGIDA"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_PART_ATINGIDA ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "codParteAtingida " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "lateralidade " & fTpDado(3, 5, False, 0)
            mStepSQL = mStepSQL & "nomeParteAtingida " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESO_ACTRAPA "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codParteAtingida)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' No index step follows the companion tables, so Case 14 goes straight to NxtP24.
            mStackPulo.Push(14)
            GoTo ExecutaSQL
        End If
NxtP24:
        'Evento S-2210-Tabela ESO_ACID_TRAB_AG_CAUSADOR
        If Not (fSeJaExisteTabela("ESO_ACID_TRAB_AG_CAUSADOR")) Then
            ' This table has the same shape as the part table, with codAgenteCausador as the extra
            ' key column. Case 15 then continues at NxtP25.
            mNomeSolicitacao = "Criando ESO_ACID_TRAB_AG_CAUSADOR"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_AG_CAUSADOR ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "codAgenteCausador " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "nomeAgenteCausador " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESO_ACTRAAGC "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codAgenteCausador)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(15)
            GoTo ExecutaSQL
        End If
NxtP25:
        'Evento S-2230
        '
        If (fSeJaExisteTabela("ESO_AFAST_TEMPORARIO")) Then
            If (fSeJaExisteColuna("ESO_AFAST_TEMPORARIO", "versao")) Then
                mStepSQL = "DROP TABLE ESO_AFAST_TEMPORARIO"
                mStackPulo.Push(16)
                GoTo ExecutaSQL
            End If
        End If
NxtP26:
        If Not (fSeJaExisteTabela("ESO_AFAST_TEMPORARIO")) Then
            mNomeSolicitacao = "Criando ESO_AFAST_TEMPORARIO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMPORARIO ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            ' DtOcorrencia, CodMotivo and TpOcrAfast are required because all three belong to the
            ' key.
            mStepSQL = mStepSQL & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "CodMotivo " & fTpDado(10, 2, True, 0)
            mStepSQL = mStepSQL & "TpOcrAfast " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "dtAfastamento " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "codMotAfastamento " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "infoMesmoMtv " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "tpAcidenteTransito " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "observacaoAf1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacaoAf2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacaoAf3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "observacaoAf4 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "codCID " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "qtdDiasAfastamento " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nomeMedico " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "ideOC " & fTpDado(3, 5, False, 0)
            mStepSQL = mStepSQL & "nrCRM " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "ufCRM " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "cnpjCessionario " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "infoOnus " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "cnpjSindicato " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "infoOnusRemuneracao " & fTpDado(3, 0, False, 0)
            '-----------------------
            mStepSQL = mStepSQL & "dtAltMotivo " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "codMotivoAnterior " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "codMotAfastamentoAlt " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "infoMesmoMtvAlt " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "indEfeitoRetroativo " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "origAlt " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrProcJudAlt " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "codCIDAlt " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "qtdDiasAfastamentoAlt " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nomeMedicoAlt " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "ideOCAlt " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrCRMAlt " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "ufCRMAlt " & fTpDado(10, 2, False, 0)
            '-----------------------
            mStepSQL = mStepSQL & "dtRetorno " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "codMotAfastamentoRet " & fTpDado(10, 2, False, 0)
            mStepSQL = mStepSQL & "infoMesmoMtvRet " & fTpDado(10, 1, False, 0)

            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESO_AFATEMP "
            ' This is an eight-column key. When the first six values are equal, rows that differ
            ' in CodMotivo or in TpOcrAfast are still distinct. For example, the same DtOcorrencia
            ' with TpOcrAfast 1 and 2 gives two rows.
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, CodMotivo, TpOcrAfast)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 17 goes to NxtP27 for the index, and Case 18 on to NxtP28.
            mStackPulo.Push(17)
            GoTo ExecutaSQL
NxtP27:
            'Pode ser alimentado em mais de uma SQL tomar cuidado
            mNomeSolicitacao = "Criando Indice ID de ESO_AFAST_TEMPORARIO"
            '---------------
            mStepSQL = "CREATE INDEX IDX_S2230 ON ESO_AFAST_TEMPORARIO(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(18)
            GoTo ExecutaSQL
        End If

NxtP28:
        ' The test is reversed here. An existing ESO_SAU_LOT_CARGO_RISCO is dropped, together with
        ' ESO_SAU_LOT_CARGO_RISCO_EPI, when it lacks emrDescrAmbiente0, a column that the new
        ' definition below includes. After the table is recreated that column exists, so a later
        ' run keeps both tables.
        If (fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO")) Then
            If Not (fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO", "emrDescrAmbiente0")) Then
                mStepSQL = "DROP TABLE ESO_SAU_LOT_CARGO_RISCO"
                mStackPulo.Push(19)
                GoTo ExecutaSQL
NxtP29:
                mStepSQL = "DROP TABLE ESO_SAU_LOT_CARGO_RISCO_EPI"
                mStackPulo.Push(20)
                GoTo ExecutaSQL
            End If
        End If

NxtP30:
        ' Columns here use the emr prefix, and the table has no DataGeracao or IdEvento, so no
        ' index step follows. The key columns are passed True, and so are emrCodEmpresaOrig,
        ' emrCodGrupoRiscoOrig and emrCodRiscoOrig, which are not in the key.
        If Not (fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO")) Then
            mNomeSolicitacao = "Criando ESO_SAU_LOT_CARGO_RISCO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_SAU_LOT_CARGO_RISCO ("
            '---------
            mStepSQL = mStepSQL & "emrCodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "emrNroFilial " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrCodLotacao " & fTpDado(10, 17, False, 0)
            mStepSQL = mStepSQL & "emrCodCargo " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "emrCodAmbiente " & fTpDado(10, 30, True, 0)
            mStepSQL = mStepSQL & "emrLocalAmbiente " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrDescrAmbiente0 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "emrDescrAmbiente1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "emrDescrAmbiente2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "emrDescrAmbiente3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "emrTpInscr " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrNrInscr " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "emrCodGrupoRisco " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emrCodRisco " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emrDataRegistro " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "emrCodFtRiscoAmb " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "emrUtilizaEPC " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrIntConc " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "emrTecMedicao " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "emrUtilizaEPI " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrCodFtRiscoInsPer " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "emrCodFtRiscoApEsp " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "emrDataEliminacaoRisco " & fTpDado(8, 0, False, 0)
            'Utilizar Campos Novos
            mStepSQL = mStepSQL & "emrCodEmpresaOrig " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "emrNroFilialOrig " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emrCodLotacaoOrig " & fTpDado(10, 17, False, 0)
            mStepSQL = mStepSQL & "emrCodCargoOrig " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "emrCodGrupoRiscoOrig " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emrCodRiscoOrig " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emrDataRegistroOrig " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "Constraint PK_ESOSAULOTRS "
            ' The key allows one row per emrCodEmpresa, emrCodAmbiente, emrCodGrupoRisco and
            ' emrCodRisco. emrNroFilial, emrCodLotacao and emrCodCargo are not part of it.
            mStepSQL = mStepSQL & "Primary Key(emrCodEmpresa, emrCodAmbiente, emrCodGrupoRisco, emrCodRisco)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 21 goes on to NxtP31. The EPI table is tested on its own there, so it is also
            ' created when it alone did not exist.
            mStackPulo.Push(21)
            GoTo ExecutaSQL
        End If
NxtP31:
        If Not (fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO_EPI")) Then
            mNomeSolicitacao = "Criando ESO_SAU_LOT_CARGO_RISCO_EPI"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_SAU_LOT_CARGO_RISCO_EPI ("
            '---------
            mStepSQL = mStepSQL & "emeCodEmpresa " & fTpDado(10, 3, True, 0)
            ' The first four columns mirror the key of ESO_SAU_LOT_CARGO_RISCO under the eme
            ' prefix, and emeCodEquipamento extends that key. This gives one row per equipment
            ' code for each risk row.
            mStepSQL = mStepSQL & "emeCodAmbiente " & fTpDado(10, 30, True, 0)
            mStepSQL = mStepSQL & "emeCodGrupoRisco " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emeCodRisco " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "emeCodEquipamento " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "emeEStpEpiEpc " & fTpDado(3, 5, False, 0)
            mStepSQL = mStepSQL & "emeESdscEpc " & fTpDado(10, 70, False, 0)
            mStepSQL = mStepSQL & "emeESeficaciaEpc " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "emeCodAgente " & fTpDado(10, 10, False, 0)
            mStepSQL = mStepSQL & "emeNroCA " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "emeESeficaciaEpi " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "emeESReqEPIMedProtecao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emeESReqEPICodFuncionamento " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emeESReqEPIPrazoValidade " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emeESReqEPIPeriodoTroca " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "emeESReqEPIHigienizacao " & fTpDado(3, 0, False, 0)
            '------------
            mStepSQL = mStepSQL & "Constraint PK_ESOSAULOTRSE "
            mStepSQL = mStepSQL & "Primary Key(emeCodEmpresa, emeCodAmbiente, emeCodGrupoRisco, emeCodRisco, emeCodEquipamento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(22)
            GoTo ExecutaSQL
        End If
NxtP32:
        ' This step adds scrUfOC only when SAU_PERFIL_PROF_RESP lacks it. The statement is "ALTER
        ' TABLE SAU_PERFIL_PROF_RESP" followed by mCol, mPre, the column definition and mPos, so
        ' it relies on the CRRotinas.InicializaVariaveis call made before the first step. The
        ' fourth fTpDado argument is 4 here, while every CREATE column passes 0.
        If Not (fSeJaExisteColuna("SAU_PERFIL_PROF_RESP", "scrUfOC")) Then
            mNomeSolicitacao = "Alterando SAU_PERFIL_PROF_RESP"
            mStepSQL = "ALTER TABLE SAU_PERFIL_PROF_RESP" & mCol & mPre
            mStepSQL = mStepSQL & "scrUfOC " & fTpDado(10, 2, False, 4)
            mStepSQL = mStepSQL & mPos
            mStackPulo.Push(23)
            GoTo ExecutaSQL
        End If
NxtP33:

        'Evento S-2240-Tabela ESO_COND_AMB_TRAB
        If (fSeJaExisteTabela("ESO_COND_AMB_TRAB")) Then
            ' When ESO_COND_AMB_TRAB has versao, four tables are dropped: the main table, then
            ' ATIV, RISCO and EPI through Cases 24 to 27. ESO_COND_AMB_TRAB_RESP is not in this
            ' chain, so an existing one is kept, and it is created at NxtP41 only when it does not
            ' exist.
            If (fSeJaExisteColuna("ESO_COND_AMB_TRAB", "versao")) Then
                mStepSQL = "DROP TABLE ESO_COND_AMB_TRAB"
                mStackPulo.Push(24)
                GoTo ExecutaSQL
NxtP35:
                mStepSQL = "DROP TABLE ESO_COND_AMB_TRAB_ATIV"
                mStackPulo.Push(25)
                GoTo ExecutaSQL
NxtP36:
                mStepSQL = "DROP TABLE ESO_COND_AMB_TRAB_RISCO"
                mStackPulo.Push(26)
                GoTo ExecutaSQL
NxtP37:
                mStepSQL = "DROP TABLE ESO_COND_AMB_TRAB_EPI"
                mStackPulo.Push(27)
                GoTo ExecutaSQL
            End If
            '
        End If

NxtP38:
        ' Case 28 goes to NxtP39 for the IdEvento index, and Case 29 on to NxtP40.
        If Not (fSeJaExisteTabela("ESO_COND_AMB_TRAB")) Then
            mNomeSolicitacao = "Criando ESO_COND_AMB_TRAB"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' CodAmbiente is required and completes the six-column key. One chvIdentificacao can
            ' therefore have one row per CodAmbiente for the same generation columns.
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "dtIniCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "CodAmbienteIni " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "dtAltCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "CodAmbienteAlt " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "dtFimCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "CodAmbienteFim " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOCNAMTR "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(28)
            GoTo ExecutaSQL
NxtP39:

            mNomeSolicitacao = "Criando Indice ID de ESO_COND_AMB_TRAB"
            mStepSQL = "CREATE INDEX IDX_S2240 ON ESO_COND_AMB_TRAB(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(29)
            GoTo ExecutaSQL
        End If

NxtP40:
        If Not (fSeJaExisteTabela("ESO_COND_AMB_TRAB_ATIV")) Then
            mNomeSolicitacao = "Criando ESO_COND_AMB_TRAB_ATIV"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_ATIV ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            ' nroSeql is the key column after CodAmbiente. Several rows can thus share one
            ' ESO_COND_AMB_TRAB key as long as each carries a different nroSeql.
            mStepSQL = mStepSQL & "nroSeql " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "dscAtivDes " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "dscAtivDes1 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "dscAtivDes2 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "dscAtivDes3 " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOCNAMAT "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, nroSeql)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(30)
            GoTo ExecutaSQL
        End If

NxtP41:

        ' This table has the same seven-column key as ESO_COND_AMB_TRAB_ATIV, and Case 31
        ' continues at NxtP42.
        If Not (fSeJaExisteTabela("ESO_COND_AMB_TRAB_RESP")) Then
            mNomeSolicitacao = "Criando ESO_COND_AMB_TRAB_RESP"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RESP ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "nroSeql " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "dtiniRegAmb " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "dtFimRegAmb " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "nisRespRegAmb " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "nrOcRegAmb " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "ufOcRegAmb " & fTpDado(10, 250, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOCNAMRE "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, nroSeql)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(31)
            GoTo ExecutaSQL
        End If

NxtP42:
        If Not (fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO")) Then
            mNomeSolicitacao = "Criando ESO_COND_AMB_TRAB_RISCO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RISCO ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "CodRisco " & fTpDado(3, 0, False, 0)
            ' codAgente completes the key after CodAmbiente, while CodGrupoRisco and CodRisco stay
            ' optional and outside it. Case 32 continues at NxtP43.
            mStepSQL = mStepSQL & "codAgente " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "intensidConcentracao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tecMedicao " & fTpDado(10, 100, False, 0)
            mStepSQL = mStepSQL & "utilizacaoEPI " & fTpDado(3, 5, False, 0)
            mStepSQL = mStepSQL & "utilizacaoEPC " & fTpDado(3, 5, False, 0)
            'Utilizar Campos Novos
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOCNAMRI "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(32)
            GoTo ExecutaSQL
        End If
NxtP43:
        If Not (fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI")) Then
            mNomeSolicitacao = "Criando ESO_COND_AMB_TRAB_EPI"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_EPI ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "CodRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "codAgente " & fTpDado(10, 10, True, 0)
            '-----------------
            mStepSQL = mStepSQL & "codEquipamento " & fTpDado(10, 10, True, 0)
            mStepSQL = mStepSQL & "tpEpiEpc " & fTpDado(3, 5, False, 0)
            mStepSQL = mStepSQL & "dscEpc " & fTpDado(10, 70, False, 0)
            mStepSQL = mStepSQL & "eficaciaEpc " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "caEPI " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "eficaciaEpi " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "medProtecao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "condFuncionamento " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "prazoValidade " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "periodicTroca " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "higienizacao " & fTpDado(10, 1, False, 0)
            'Utilizar Campos Novos
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOCNAMEP "
            ' codEquipamento extends the RISCO key as its eighth column, so each RISCO key value
            ' can have one row per equipment code.
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente, codEquipamento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(33)
            GoTo ExecutaSQL
        End If
NxtP44:
        ' This step adds slrDtCondicao and slrTpDtCondicao in one ALTER, but the test looks only
        ' at slrDtCondicao, so a table that already has it gets neither column from here. The
        ' first column passes 3 as the fourth fTpDado argument and the last passes 4, the same as
        ' the single added column at NxtP32.
        If Not (fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrDtCondicao")) Then
            mNomeSolicitacao = "Alterando SAU_LOT_CARGO_RISCO"
            mStepSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mCol & mPre
            mStepSQL = mStepSQL & "slrDtCondicao " & fTpDado(8, 0, False, 3)
            mStepSQL = mStepSQL & "slrTpDtCondicao " & fTpDado(3, 0, False, 4)
            mStepSQL = mStepSQL & mPos
            mStackPulo.Push(34)
            GoTo ExecutaSQL
        End If
NxtP45:

        ' For this event group, when versao is present, ESO_COND_INS_PER_APOS,
        ' ESO_COND_INS_PER_RISCO and ESO_COND_APOS_RISCO are dropped in that order through Cases
        ' 35 to 37, ahead of the creates at NxtP48.
        If (fSeJaExisteTabela("ESO_COND_INS_PER_APOS")) Then
            If (fSeJaExisteColuna("ESO_COND_INS_PER_APOS", "versao")) Then
                mStepSQL = "DROP TABLE ESO_COND_INS_PER_APOS"
                mStackPulo.Push(35)
                GoTo ExecutaSQL
NxtP46:
                mStepSQL = "DROP TABLE ESO_COND_INS_PER_RISCO"
                mStackPulo.Push(36)
                GoTo ExecutaSQL
NxtP47:
                mStepSQL = "DROP TABLE ESO_COND_APOS_RISCO"
                mStackPulo.Push(37)
                GoTo ExecutaSQL
            End If
            '
        End If
NxtP48:
        ' The InsPer and AposEsp column groups each hold three date and code pairs (Ini, Alt, Fim)
        ' in one row. That row is keyed by the six identifying columns plus CodAmbiente.
        If Not (fSeJaExisteTabela("ESO_COND_INS_PER_APOS")) Then
            mNomeSolicitacao = "Criando ESO_COND_INS_PER_APOS"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_INS_PER_APOS ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Exportado " & fTpDado(10, 1, False, 0)
            mStepSQL = mStepSQL & "Evento " & fTpDado(10, 6, False, 0)
            mStepSQL = mStepSQL & "idEvento " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "procEmi " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "verProc " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "InsPerDtIniCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "InsPerIniCodAmbiente " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "InsPerDtAltCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "InsPerAltCodAmbiente " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "InsPerDtFimCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "InsPerFimCodAmbiente " & fTpDado(10, 50, False, 0)
            '-------
            mStepSQL = mStepSQL & "AposEspDtIniCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "AposEspIniCodAmbiente " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "AposEspDtAltCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "AposEspAltCodAmbiente " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "AposEspDtFimCondicao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "AposEspFimCodAmbiente " & fTpDado(10, 50, False, 0)
            '-------------
            mStepSQL = mStepSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOIPA "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 38 goes to NxtP49 for the index, and Case 39 on to NxtP50.
            mStackPulo.Push(38)
            GoTo ExecutaSQL
NxtP49:

            mNomeSolicitacao = "Criando Indice ID de ESO_COND_INS_PER_APOS"
            mStepSQL = "CREATE INDEX IDX_S2241 ON ESO_COND_INS_PER_APOS(IdEvento)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " TABLESPACE " & gsTSINDEX
            End If
            mStackPulo.Push(39)
            GoTo ExecutaSQL
        End If

NxtP50:
        ' ESO_COND_INS_PER_RISCO and ESO_COND_APOS_RISCO share one layout and the same
        ' seven-column key ending in CodAmbiente and codAgente. Each is tested separately, so
        ' either one can be created alone.
        If Not (fSeJaExisteTabela("ESO_COND_INS_PER_RISCO")) Then
            mNomeSolicitacao = "Criando ESO_COND_INS_PER_RISCO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_INS_PER_RISCO ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "CodRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "codAgente " & fTpDado(10, 10, True, 0)
            'Utilizar Campos Novos
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOIPRIS "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(40)
            GoTo ExecutaSQL
        End If
NxtP51:
        If Not (fSeJaExisteTabela("ESO_COND_APOS_RISCO")) Then
            mNomeSolicitacao = "Criando ESO_COND_APOS_RISCO"
            '-----------------------
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_APOS_RISCO ("
            '---------
            mStepSQL = mStepSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            mStepSQL = mStepSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            mStepSQL = mStepSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "matricula " & fTpDado(10, 30, False, 0)
            mStepSQL = mStepSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            mStepSQL = mStepSQL & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "CodRisco " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "codAgente " & fTpDado(10, 10, True, 0)
            'Utilizar Campos Novos
            mStepSQL = mStepSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            '----------
            mStepSQL = mStepSQL & "Constraint PK_ESOARIS "
            mStepSQL = mStepSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(41)
            GoTo ExecutaSQL
        End If
NxtP52:
        '---------------
        'Controle de Geração de Eventos
        If Not (fSeJaExisteTabela("ESO_CONTRL_GER_EVENTOS")) Then
            ' This table and its LOG table have no drop step. The key CodEmpresa, CodEvento,
            ' MesCompet allows one row per combination of these three values, so a second row with
            ' the same three values is rejected.
            mNomeSolicitacao = "Criando ESO_CONTRL_GER_EVENTOS"
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_CONTRL_GER_EVENTOS ("
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "CodEvento " & fTpDado(10, 6, True, 0)
            mStepSQL = mStepSQL & "MesCompet " & fTpDado(4, 0, True, 0)
            mStepSQL = mStepSQL & "DtEvento " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "HrEvento " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "NrSeq " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "Situacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtExecucao " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "HrExecucao " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "NrSeqExecucao " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "CodUsuario " & fTpDado(10, 110, False, 0)
            mStepSQL = mStepSQL & "Constraint PK_ESOECGE "
            mStepSQL = mStepSQL & "Primary Key(CodEmpresa, CodEvento, MesCompet)"
            '----------------
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            mStackPulo.Push(42)
            GoTo ExecutaSQL
        End If
NxtP53:
        '------------------
        'Controle de Geração de Eventos LOG
        If Not (fSeJaExisteTabela("ESO_CONTRL_GER_EVENTOS_LOG")) Then
            ' The LOG key adds DtExecucao, HrExecucao and NrSeqLog. These are required here, while
            ' DtExecucao and HrExecucao are optional in ESO_CONTRL_GER_EVENTOS. The same company,
            ' event and month can thus be logged many times, even with equal DtExecucao and
            ' HrExecucao when NrSeqLog differs.
            mNomeSolicitacao = "Criando ESO_CONTRL_GER_EVENTOS_LOG"
            mStepSQL = "CREATE " & mTableComplemento & " TABLE ESO_CONTRL_GER_EVENTOS_LOG ("
            mStepSQL = mStepSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mStepSQL = mStepSQL & "CodEvento " & fTpDado(10, 6, True, 0)
            mStepSQL = mStepSQL & "MesCompet " & fTpDado(4, 0, True, 0)
            mStepSQL = mStepSQL & "DtEvento " & fTpDado(8, 0, False, 0)
            mStepSQL = mStepSQL & "HrEvento " & fTpDado(10, 8, False, 0)
            mStepSQL = mStepSQL & "NrSeq " & fTpDado(4, 0, False, 0)
            mStepSQL = mStepSQL & "Situacao " & fTpDado(3, 0, False, 0)
            mStepSQL = mStepSQL & "DtExecucao " & fTpDado(8, 0, True, 0)
            mStepSQL = mStepSQL & "HrExecucao " & fTpDado(10, 8, True, 0)
            mStepSQL = mStepSQL & "NrSeqLog " & fTpDado(4, 0, True, 0)
            mStepSQL = mStepSQL & "CodUsuario " & fTpDado(10, 110, False, 0)
            mStepSQL = mStepSQL & "Constraint PK_ESOECGEL "
            mStepSQL = mStepSQL & "Primary Key(CodEmpresa, CodEvento,MesCompet,DtExecucao, HrExecucao, NrSeqLog)"
            '----------------
            If mClasseBD = 1 Then
                mStepSQL = mStepSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mStepSQL = mStepSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mStepSQL = mStepSQL & ")"
            End If
            ' Case 43 is the last number and leads to NxtP54.
            mStackPulo.Push(43)
            GoTo ExecutaSQL
            '
        End If
NxtP54:
        ' NxtP54 is reached after the last step whether or not any statement ran. It forces the
        ' bar to 100 because steps whose condition was false never add to mCtlPart. For example,
        ' with 13 of the 43 steps run, the last value shown before this is CShort(13 * 2.3256) =
        ' 30.
        oProg.CR_SetProgresso("Setando Versão", 100)
        '
        'Finaliza a atualização----------
        fSvcPack749D = ""
' On success the result stays the empty string just assigned. The result is set only there, in the
' tablespace exit and in ErrorHandler. Both the normal end and a stop chosen in ErrorHandler pass
' through this label, so CR_Termina closes the window on either path.
EndAtualizaFim:
        oProg.CR_Termina()
        '----------
        Exit Function
        '------------------------
ErrorHandler:
        ' The message joins "(number)-description", a line break, "Processo: " with
        ' mNomeSolicitacao, another line break and then the full mStepSQL. The user therefore sees
        ' the exact statement that failed.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mNomeSolicitacao & vbCrLf & mStepSQL
        ' Answering Yes resumes at the statement after the one that failed. For a failed
        ' mHdlADO.Execute that means the Teradata check, the progress update and the pop, so the
        ' run moves on to the next step.
        If VB6Methods.MsgBox6(mMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' Answering No returns the message to the caller. Statements already executed stay
        ' applied, since nothing here undoes them.
        fSvcPack749D = mMsgErro
        ' Leaving through Resume clears the current error before CR_Termina runs. This line and
        ' the Exit Function above keep control from falling into ExecutaSQL, which is entered only
        ' by GoTo from a step.
        Resume EndAtualizaFim
        '----------------
ExecutaSQL:
        'Antes de Executar deve alterar a string para campos texto no Postgres
        CRRotinas.AtualizaPostgres(mStepSQL)
        'executa a atualização SQL
        mHdlADO.Execute(mStepSQL)
        '-------------Tratamento para Teradata
        '
        'Evento - Tratar DDL - Em caso da Teradata
        If mClasseBD = 0 Then
            ' This parse runs only for mClasseBD 0. It finds each CREATE TABLE by the same "CREATE
            ' " & mTableComplemento & " TABLE" text used to build it, so the steps and this search
            ' must build that prefix identically. DROP, ALTER and CREATE INDEX statements do not
            ' contain it, which leaves mP1 at 0.
            mP1 = InStr(mStepSQL, "CREATE " & mTableComplemento & " TABLE")
            If mP1 <> 0 Then
                ' mP2 is the first "(" in the whole statement, which in a CREATE TABLE is the one
                ' that opens the column list.
                mP2 = InStr(mStepSQL, "(")
                ' The name is read from the end of the matched CREATE prefix up to the first
                ' parenthesis.
                mTabela = Trim(Mid(mStepSQL, mP1 + Len("CREATE " & mTableComplemento & " TABLE"), mP2 - mP1 - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Suppose the prefix starts at position 1, is 20 characters long, and "(" sits at
                ' 38. Mid then starts at 21 and takes 38 - 1 - 20 = 17 characters, positions 21 to
                ' 37, and Trim strips the spaces around the name. sSetPermiteStrNula receives that
                ' name once for each table this run creates.
                sSetPermiteStrNula(mTabela)
            End If
        End If
        ' Failed steps that the user chose to skip are counted too, so all 43 steps give 100.
        mCtlPart = mCtlPart + 1
        ' The window shows the step's mNomeSolicitacao with the value CShort(mCtlPart * nPercent).
        ' After the tenth executed step, for example, that is CShort(23.26) = 23.
        mP1 = oProg.CR_SetProgresso(mNomeSolicitacao, CShort(mCtlPart * nPercent))
        VB6Methods.DoEvents6()
        ' ExecutaSQL is entered only right after a Push, so an empty stack means a jump arrived
        ' without a return number. Err.Raise(3) hands that case to ErrorHandler.
        If mStackPulo.Count = 0 Then Err.Raise(3)
        ' The case numbers follow the push order, 1 to 43, and differ from the label suffixes:
        ' Case 3 goes to NxtP2 and Case 24 to NxtP35. Each case must name the label right after
        ' the step that pushed it; otherwise a step is skipped or repeated.
        Select Case mStackPulo.Pop
            Case 1
                GoTo NxtP12
            Case 2
                GoTo NxtP13
            Case 3
                ' Case 3 ends the S-1300 section after its index and starts the ESO_AVISO_PREVIO
                ' section at NxtP2.
                GoTo NxtP2
            Case 4
                GoTo NxtP14
            Case 5
                GoTo NxtP15
            Case 6
                GoTo NxtP16
            Case 7
                GoTo NxtP17
            Case 8
                GoTo NxtP18
            Case 9
                GoTo NxtP19
            Case 10
                GoTo NxtP20
            Case 11
                ' Case 11 follows the last of the three ESO_ACID drops and lands at NxtP21, whose
                ' existence test then sees ESO_ACID_TRABALHO gone.
                GoTo NxtP21
            Case 12
                GoTo NxtP22
            Case 13
                GoTo NxtP23
            Case 14
                GoTo NxtP24
            Case 15
                GoTo NxtP25
            Case 16
                GoTo NxtP26
            Case 17
                GoTo NxtP27
            Case 18
                ' Case 18 follows the index step of ESO_AFAST_TEMPORARIO and leads into the
                ' ESO_SAU_LOT_CARGO_RISCO drop check at NxtP28.
                GoTo NxtP28
            Case 19
                GoTo NxtP29
            Case 20
                GoTo NxtP30
            Case 21
                GoTo NxtP31
            Case 22
                GoTo NxtP32
            Case 23
                GoTo NxtP33
            Case 24
                ' Case 24 follows the DROP of ESO_COND_AMB_TRAB and goes on to the ATIV drop at
                ' NxtP35.
                GoTo NxtP35
            Case 25
                GoTo NxtP36
            Case 26
                GoTo NxtP37
            Case 27
                GoTo NxtP38
            Case 28
                GoTo NxtP39
            Case 29
                GoTo NxtP40
            Case 30
                GoTo NxtP41
            Case 31
                GoTo NxtP42
            Case 32
                GoTo NxtP43
            Case 33
                ' Case 33 ends the ESO_COND_AMB_TRAB_EPI create and moves to the
                ' SAU_LOT_CARGO_RISCO column check at NxtP44.
                GoTo NxtP44
            Case 34
                GoTo NxtP45
            Case 35
                GoTo NxtP46
            Case 36
                GoTo NxtP47
            Case 37
                GoTo NxtP48
            Case 38
                GoTo NxtP49
            Case 39
                GoTo NxtP50
            Case 40
                GoTo NxtP51
            Case 41
                GoTo NxtP52
            Case 42
                GoTo NxtP53
            Case 43
                ' Case 43, pushed by the ESO_CONTRL_GER_EVENTOS_LOG create, leads to NxtP54, the
                ' final progress update and the success return.
                GoTo NxtP54
        End Select
    End Function


End Module
