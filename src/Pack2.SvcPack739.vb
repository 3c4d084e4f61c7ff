' Brings the database schema up to update 739 through a fixed chain of labelled steps. Each step
' first checks the current schema and builds one DDL statement only when a table or marker column
' is missing or has the wrong shape. The step pushes the number of the label that follows it onto
' a stack and jumps to a shared executor block. That block runs the statement, advances the
' progress window and pops the number to resume there. A separate update routine runs partway
' through, and fSvcPack739A runs last. An empty return means success; any other return is a
' message for the caller.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ''' <summary>
    ''' Returns "" when every step and fSvcPack739A succeed. Otherwise it returns the text that
    ''' stopped the run: the tablespace message, mMsgErro, fSvcPack739A's result or the formatted
    ''' error text. Every step is guarded by a schema check, so a second call after a partial run
    ''' skips what was already done and resumes at the first missing piece. Processo14 and the
    ''' Processo32 routine are the exceptions and run again.
    ''' </summary>
    Public Function fSvcPack739() As String
        ' Holds the label number the executor at SaidaErroExecuta must jump back to. Each step
        ' pushes one number, 1 to 40, and jumps straight to the executor, which pops it. In normal
        ' flow the stack therefore holds at most one entry, and its values match the Case list at
        ' the end.
        Dim mPosOldProc As New Stack(Of Integer)
        ' Any runtime error in the body lands in TrataErro. This includes a failing schema check,
        ' a failing Execute and the deliberate Err.Raise(3) on an empty stack. There the user
        ' chooses whether to continue.
        On Error GoTo TrataErro

        ' Holds the statement currently being built or run. TrataErro puts it into the error text,
        ' so the user sees exactly what failed.
        Dim mSQL As String = ""
        Dim mReturn As Short
        Dim mIni As Short
        Dim mFim As Short
        ' Caption of the current step. It is the progress label passed to CR_SetProgresso and the
        ' "Processo:" line of the error message.
        Dim nErr As String = ""
        Dim mTabela As String = ""
        Dim mMsg As String = ""
        ' Counts the statements actually executed, not the steps visited. A skipped step leaves
        ' the bar where it is. Example: after four executed statements the bar is at 4 * 2.5 = 10.
        Dim mContaChar As Short
        Dim mPercent As Double

        ' mInc, mAlt, mAP and mFP are filled by InicializaVariaveis. Each ALTER is assembled as
        ' "ALTER TABLE <name>" & mInc or mAlt & mAP & columns & mFP. These fragments must be set
        ' before the first ALTER is built.
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' The window title and first caption are set before the first progress update.
        ' CR_iPermiteInterromper is turned off for the whole run.
        With CRRotinas.oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 739"
            .CR_iTituloProcesso = "Atualizando tabelas fase 1..."
        End With

        ' mPercent stays 100 / 40 throughout, one share per statement this update can run, so the
        ' value sent to the progress window stays within 100.
        mPercent = 100 / 40
        mContaChar = 0
        ' The first tick shows 1 * 2.5 = 2.5 under "Verificação" while mContaChar is still 0. The
        ' first executed statement then sets the bar to 1 * 2.5 as well.
        CRRotinas.oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()

        ' Only when mClasseBD = 1 do the CREATE steps append tablespace clauses. Both gsTSDADOS
        ' and gsTSINDEX must be filled before any of them is built, so the user is asked when
        ' either one is empty.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            nErr = "Solicitação Tablespaces"
            ' The dialog is shown modally, so gfTSStatus is read only after it closes. A False
            ' status aborts the update before any statement runs.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' This path returns directly, so it closes the progress window itself before
                ' leaving.
                fSvcPack739 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' The four fragments are passed in to be filled here. Every ALTER step below depends on
        ' them, so this call must come before Processo1.
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' An existing RUBRICA_ESOCIAL_PROCESSOS without the marker rubESTipoProcesso1INSS is
        ' dropped rather than altered. Processo1 then finds the table gone and creates it with the
        ' full layout. Rows in the old table go with the DROP.
        If fSeJaExisteTabela("RUBRICA_ESOCIAL_PROCESSOS") Then
            If Not fSeJaExisteColuna("RUBRICA_ESOCIAL_PROCESSOS", "rubESTipoProcesso1INSS") Then
                nErr = "Removendo RUBRICA_ESOCIAL_PROCESSOS"
                mSQL = "DROP TABLE RUBRICA_ESOCIAL_PROCESSOS"
                ' Trace: the DROP runs, the executor pops 1 and jumps to Processo1, and the
                ' existence check there now fails, so the CREATE is built. If the table already
                ' had the marker, this block is skipped and Processo1 is reached by falling
                ' through.
                mPosOldProc.Push(1)
                GoTo SaidaErroExecuta
            End If
        End If
Processo1:
        ' The table is created whole here, either on a first run or after the drop above. The
        ' marker checked above is one of the columns listed below.
        If Not fSeJaExisteTabela("RUBRICA_ESOCIAL_PROCESSOS") Then
            nErr = "Criando RUBRICA_ESOCIAL_PROCESSOS"
            ' mTableComplemento sits between CREATE and TABLE. The executor searches for this same
            ' prefix to cut out the table name, so every CREATE here must be built with exactly
            ' this prefix.
            mSQL = "CREATE " & mTableComplemento & " TABLE RUBRICA_ESOCIAL_PROCESSOS ("

            mSQL = mSQL & "rubCodEmpresa " & fTpDado(10, 3, True)                                                        'Codigo da empresa da rubrica
            mSQL = mSQL & "rubCodigoRubrica " & fTpDado(3, , True)                                                       'codigo da rubrica
            mSQL = mSQL & "rubCodEmpLocal " & fTpDado(10, 3, True)
            mSQL = mSQL & "rubNroFilLocal " & fTpDado(3, , True)
            mSQL = mSQL & "rubESTipoProcessoINSS " & fTpDado(3)                                                          'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcessoINSS " & fTpDado(10, 20)                                                      'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcessoINSS " & fTpDado(3)                                                        'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcessoIRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcessoIRRF " & fTpDado(10, 20)                                                      'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcessoFGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcessoFGTS " & fTpDado(10, 20)                                                      'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcessoSIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcessoSIND " & fTpDado(10, 20)                                                      'Número do processo - Tabela 7 eSocial (V.2.1)>

            ' The nine numbered groups, 1 to 9, repeat the unnumbered group above column for
            ' column. Each group holds Tipo, Nro and ExtDec for INSS, then Tipo and Nro for IRRF,
            ' FGTS and SIND. Renaming a column in any group must match the code that reads it.
            mSQL = mSQL & "rubESTipoProcesso1INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso1INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso1INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso1IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso1IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso1FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso1FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso1SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso1SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso2INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso2INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso2INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso2IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso2IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso2FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso2FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso2SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso2SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso3INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso3INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso3INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso3IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso3IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso3FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso3FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso3SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso3SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso4INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso4INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso4INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso4IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso4IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso4FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso4FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso4SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso4SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso5INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso5INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso5INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso5IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso5IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso5FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso5FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso5SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso5SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso6INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso6INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso6INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso6IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso6IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso6FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso6FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso6SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso6SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso7INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso7INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso7INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso7IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso7IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso7FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso7FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso7SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso7SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso8INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso8INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso8INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso8IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso8IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso8FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso8FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso8SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso8SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            mSQL = mSQL & "rubESTipoProcesso9INSS " & fTpDado(3)                                                         'Tipo do processo INSS- - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESNroProcesso9INSS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESExtDecProcesso9INSS " & fTpDado(3)                                                       'Extensão da decisão/sentença - Tabela 8 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso9IRRF " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso9IRRF " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso9FGTS " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso9FGTS " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>
            mSQL = mSQL & "rubESTipoProcesso9SIND " & fTpDado(3)
            mSQL = mSQL & "rubESNroProcesso9SIND " & fTpDado(10, 20)                                                     'Número do processo - Tabela 7 eSocial (V.2.1)>

            ' The key is the four leading columns, which are also the only ones passed True as the
            ' third argument of fTpDado.
            mSQL = mSQL & "Constraint PK_RUBRESPROC "
            mSQL = mSQL & "Primary Key(rubCodEmpresa, rubCodigoRubrica, rubCodEmpLocal, rubNroFilLocal)"
            ' With mClasseBD = 1 the key clause gets " USING INDEX TABLESPACE " plus gsTSINDEX
            ' before the closing parenthesis, and " TABLESPACE " plus gsTSDADOS after it. Any
            ' other mClasseBD just closes the parenthesis. Every CREATE below repeats this branch.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            ' Pushing 2 makes the executor resume at Processo2 once the CREATE has run.
            mPosOldProc.Push(2)
            GoTo SaidaErroExecuta
        End If

Processo2:

        ' Only rubESAlimFator is checked, but all five columns go into one statement. A table that
        ' already has this column skips the step even if the other four are absent.
        If Not fSeJaExisteColuna("RUBRICA", "rubESAlimFator") Then
            nErr = "Alterando RUBRICA"
            mSQL = "ALTER TABLE RUBRICA" & mInc & mAP
            ' Within each multi-column ALTER, the fourth argument of fTpDado is 3 on every column
            ' except the last, which gets 4. Adding or removing a column means moving the 4 to the
            ' new last column.
            mSQL = mSQL & "rubESAlimFator " & fTpDado(3, 0, , 3)                                                        'Fator do alimentador
            mSQL = mSQL & "rubESVlUnit " & fTpDado(7, , , 3)                                                            'Valor unitário do alimentador
            mSQL = mSQL & "rubESAlimVlUnit " & fTpDado(3, 0, , 3)                                                       'Alimentador valor unitário
            mSQL = mSQL & "rubESCompEvento " & fTpDado(3, 0, , 3)                                                       'Competência do evento
            mSQL = mSQL & "rubESRefDivCHDia " & fTpDado(3, 0, , 4)                                                      'Indicador referência para divisão cálculo do horas por dia

            mSQL = mSQL & mFP
            mPosOldProc.Push(3)
            GoTo SaidaErroExecuta
        End If

Processo3:
        ' A single-column ALTER. The one column takes 4 as the fourth argument, like the last
        ' column of the longer steps.
        If Not fSeJaExisteColuna("TPEQUIP", "cadCodRAIS") Then
            nErr = "Alterando TPEQUIP"
            mSQL = "ALTER TABLE TPEQUIP " & mInc & mAP
            mSQL = mSQL & "cadCodRAIS " & fTpDado(10, 2, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(4)
            GoTo SaidaErroExecuta
        End If

Processo4:

        ' Six columns are added in one statement, keyed on the first one. sreESEficaciaEpiEpc is
        ' last and carries 4.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO_EQUIP", "sreESReqEPIMedProtecao") Then
            nErr = "Alterando SAU_LOT_CARGO_RISCO_EQUIP"
            mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO_EQUIP" & mInc & mAP
            mSQL = mSQL & "sreESReqEPIMedProtecao " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sreESReqEPICodFuncionamento " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sreESReqEPIPrazoValidade " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sreESReqEPIPeriodoTroca " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sreESReqEPIHigienizacao " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sreESEficaciaEpiEpc " & fTpDado(3, 0, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(5)
            GoTo SaidaErroExecuta
        End If

Processo5:
        ' Four description columns of 250 and three indicator columns are added together.
        ' slrGerDescrAmbiente1 is the marker, and slrAposEspecial closes the list with 4.
        If Not fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrGerDescrAmbiente1") Then
            nErr = "Alterando SAU_LOT_CARGO_RISCO"
            mSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & mInc & mAP

            mSQL = mSQL & "slrGerDescrAmbiente1 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "slrGerDescrAmbiente2 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "slrGerDescrAmbiente3 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "slrGerDescrAmbiente4 " & fTpDado(10, 250, False, 3)

            mSQL = mSQL & "slrInsalubridade " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "slrPericulosidade " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "slrAposEspecial " & fTpDado(3, 0, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(6)
            GoTo SaidaErroExecuta
        End If

Processo6:
        ' SAU_CAD_RISCO gets its own copy of the three indicator columns added to
        ' SAU_LOT_CARGO_RISCO above, plus srsIdCalorFrio as the last column.
        If Not fSeJaExisteColuna("SAU_CAD_RISCO", "srsInsalubridade") Then
            nErr = "Alterando SAU_CAD_RISCO"
            mSQL = "ALTER TABLE SAU_CAD_RISCO" & mInc & mAP

            mSQL = mSQL & "srsInsalubridade " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "srsPericulosidade " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "srsAposEspecial " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "srsIdCalorFrio " & fTpDado(3, 0, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(7)
            GoTo SaidaErroExecuta
        End If

Processo7:
        ' A one-column ALTER whose marker is the column itself, so it runs at most once per
        ' database.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expObsProcMedTerap") Then
            nErr = "Alterando EXAME_MEDICO_PESSOA"
            mSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & mInc & mAP

            'EXAME_MEDICO_PESSOA alteração
            mSQL = mSQL & "expObsProcMedTerap " & fTpDado(10, 250, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(8)
            GoTo SaidaErroExecuta
        End If

Processo8:
        ' A small lookup table keyed by cadCodDetAssunto alone. Unlike the three tables after it,
        ' it has an extra cadCodRAIS column.
        If Not fSeJaExisteTabela("FTRSMATR") Then
            nErr = "Criando FTRSMATR"
            mSQL = "CREATE " & mTableComplemento & " TABLE FTRSMATR ("

            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 10, True)
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 250)
            mSQL = mSQL & "cadReserva " & fTpDado(10, 20)
            mSQL = mSQL & "cadCodRAIS " & fTpDado(10, 1)
            mSQL = mSQL & "Constraint PK_FTRSMATR "
            mSQL = mSQL & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(9)
            GoTo SaidaErroExecuta
        End If
Processo9:
        If Not fSeJaExisteColuna("SAU_MEDICO", "smdEspMedica") Then
            nErr = "Alterando SAU_MEDICO"
            mSQL = "ALTER TABLE SAU_MEDICO" & mInc & mAP

            mSQL = mSQL & "smdEspMedica " & fTpDado(10, 10, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(10)
            GoTo SaidaErroExecuta
        End If

Processo10:
        ' This and the next two steps create tables with the same three-column layout keyed by
        ' cadCodDetAssunto. Each one is created only if it is missing, so any subset of them can
        ' be built on a given run.
        If Not fSeJaExisteTabela("TPACTRAB") Then
            nErr = "Criando TPACTRAB"
            mSQL = "CREATE " & mTableComplemento & " TABLE TPACTRAB ("

            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 10, True)
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 250)
            mSQL = mSQL & "cadReserva " & fTpDado(10, 20)
            mSQL = mSQL & "Constraint PK_TPACTRAB "
            mSQL = mSQL & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(11)
            GoTo SaidaErroExecuta
        End If

Processo11:
        If Not fSeJaExisteTabela("TPBNPRPP") Then
            nErr = "Criando TPBNPRPP"
            mSQL = "CREATE " & mTableComplemento & " TABLE TPBNPRPP ("

            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 10, True)
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 250)
            mSQL = mSQL & "cadReserva " & fTpDado(10, 20)
            mSQL = mSQL & "Constraint PK_TPBNPRPP "
            mSQL = mSQL & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(12)
            GoTo SaidaErroExecuta
        End If

Processo12:
        If Not fSeJaExisteTabela("TPCEBNPR") Then
            nErr = "Criando TPCEBNPR"
            mSQL = "CREATE " & mTableComplemento & " TABLE TPCEBNPR ("

            mSQL = mSQL & "cadCodDetAssunto " & fTpDado(10, 10, True)
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 250)
            mSQL = mSQL & "cadReserva " & fTpDado(10, 20)
            mSQL = mSQL & "Constraint PK_TPCEBNPR "
            mSQL = mSQL & "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(13)
            GoTo SaidaErroExecuta
        End If

Processo13:
        ' Adds cadCodRAIS to LOCACID only when it is missing. The next step then changes
        ' cadDenominacao on the same table.
        If Not fSeJaExisteColuna("LOCACID", "cadCodRAIS") Then
            nErr = "Alterando LOCACID"
            mSQL = "ALTER TABLE LOCACID " & mInc & mAP
            mSQL = mSQL & "cadCodRAIS " & fTpDado(10, 2, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(14)
            GoTo SaidaErroExecuta
        End If

Processo14:
        ' This step is guarded by the column existing, not by its being absent. So the change to
        ' cadDenominacao is issued again on every run in which LOCACID has that column. This
        ' one-column change passes 2 as the fourth argument.
        If fSeJaExisteColuna("LOCACID", "cadDenominacao") Then
            nErr = "Alterando LOCACID"
            ' mAlt is used here in place of mInc because the column already exists and
            ' is being changed, not added.
            mSQL = "ALTER TABLE LOCACID" & mAlt & mAP
            mSQL = mSQL & "cadDenominacao " & fTpDado(10, 100, , 2)
            mSQL = mSQL & mFP
            mPosOldProc.Push(15)
            GoTo SaidaErroExecuta
        End If
Processo15:

        ' Three accident-detail columns are added together. hacCodPostalAcidente is last and
        ' carries 4.
        If Not fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacEspecifTipoAcidente") Then
            nErr = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
            mSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & mInc & mAP
            mSQL = mSQL & "hacEspecifTipoAcidente " & fTpDado(10, 10, , 3)
            mSQL = mSQL & "hacCodPaisAcidente " & fTpDado(10, 10, , 3)
            mSQL = mSQL & "hacCodPostalAcidente " & fTpDado(10, 20, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(16)
            GoTo SaidaErroExecuta
        End If

Processo16:
        ' HIST_AFASTAMENTO is changed in two separate steps with different markers. A table that
        ' already has the Processo16 columns still gets hafESIntegraESocial from Processo17.
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESOrigemAltMotivo") Then
            nErr = "Alterando HIST_AFASTAMENTO"
            mSQL = "ALTER TABLE HIST_AFASTAMENTO" & mInc & mAP

            mSQL = mSQL & "hafESOrigemAltMotivo " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "hafESNroProcessoAlt " & fTpDado(10, 20, , 4)
            mSQL = mSQL & mFP

            mPosOldProc.Push(17)
            GoTo SaidaErroExecuta
        End If

Processo17:
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESIntegraESocial") Then
            nErr = "Alterando HIST_AFASTAMENTO"
            mSQL = "ALTER TABLE HIST_AFASTAMENTO" & mInc & mAP

            mSQL = mSQL & "hafESIntegraESocial " & fTpDado(3, 0, , 4)
            mSQL = mSQL & mFP

            mPosOldProc.Push(18)
            GoTo SaidaErroExecuta
        End If

Processo18:

        ' Both DEPENDENTE columns are added in one statement keyed on depESPlanPrivSaude.
        If Not fSeJaExisteColuna("DEPENDENTE", "depESPlanPrivSaude") Then
            nErr = "Alterando DEPENDENTE"
            mSQL = "ALTER TABLE DEPENDENTE" & mInc & mAP

            mSQL = mSQL & "depESPlanPrivSaude " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "depESIncapFisicaMental " & fTpDado(3, 0, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(19)
            GoTo SaidaErroExecuta
        End If

Processo19:

        ' PESSOA_FISICA also gets two independent steps. pfiNomeSocial and pfiCodSindCategProf are
        ' each checked and added separately.
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiNomeSocial") Then
            nErr = "Alterando PESSOA_FISICA"
            mSQL = "ALTER TABLE PESSOA_FISICA" & mInc & mAP

            mSQL = mSQL & "pfiNomeSocial " & fTpDado(10, 70, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(20)
            GoTo SaidaErroExecuta
        End If

Processo20:

        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiCodSindCategProf") Then
            nErr = "Alterando PESSOA_FISICA"
            mSQL = "ALTER TABLE PESSOA_FISICA" & mInc & mAP
            mSQL = mSQL & "pfiCodSindCategProf " & fTpDado(10, 3, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(21)
            GoTo SaidaErroExecuta
        End If

Processo21:
        ' The widest ALTER in this update, keyed only on pffESJustifContr1. The four justification
        ' columns and the four extension-justification columns are split into pieces of 250.
        ' pffESJustifProrrogContr4 is last and takes 4.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESJustifContr1") Then
            nErr = "Alterando PESSOA_FIS_FUNC"
            mSQL = "ALTER TABLE PESSOA_FIS_FUNC" & mInc & mAP
            mSQL = mSQL & "pffESJustifContr1 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifContr2 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifContr3 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifContr4 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESTipoInclContrato " & fTpDado(3, 0, , 3)

            mSQL = mSQL & "pffESTpInscrEstabVinc " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "pffESNrInscrEstabVinc " & fTpDado(10, 20, , 3)

            mSQL = mSQL & "pffESTAprdTpInscr " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "pffESTAprdNrInscr " & fTpDado(10, 20, , 3)

            mSQL = mSQL & "pffESTTpPlanRP " & fTpDado(3, 0, , 3)

            mSQL = mSQL & "pffESNrProcJudEstat " & fTpDado(10, 30, , 3)
            mSQL = mSQL & "pffESDtIngrCarreira " & fTpDado(8, , , 3)

            mSQL = mSQL & "pffESJustifProrrogContr1 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifProrrogContr2 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifProrrogContr3 " & fTpDado(10, 250, , 3)
            mSQL = mSQL & "pffESJustifProrrogContr4 " & fTpDado(10, 250, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(22)
            GoTo SaidaErroExecuta
        End If

Processo22:

        ' The same cadCodRAIS column, with the same type and size, as on TPEQUIP and LOCACID.
        If Not fSeJaExisteColuna("HSTSALAR", "cadCodRAIS") Then
            nErr = "Alterando HSTSALAR"
            mSQL = "ALTER TABLE HSTSALAR " & mInc & mAP
            mSQL = mSQL & "cadCodRAIS " & fTpDado(10, 2, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(23)
            GoTo SaidaErroExecuta
        End If

Processo23:

        ' The same category column as PESSOA_FISICA receives in Processo20, added here to
        ' FICHAFINANC_HEADER.
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihCodSindCategProf") Then
            nErr = "Alterando FICHAFINANC_HEADER"
            mSQL = "ALTER TABLE FICHAFINANC_HEADER" & mInc & mAP
            mSQL = mSQL & "fihCodSindCategProf " & fTpDado(10, 3, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(24)
            GoTo SaidaErroExecuta
        End If

Processo24:
        ' The key has eight columns, ending with slrDataRegistro and slrCodPessoa. So each person
        ' can hold one row per company, branch, lotacao, cargo, risk group, risk and date. The
        ' column list after the key mirrors columns of SAU_LOT_CARGO_RISCO.
        If Not fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_PESS") Then
            nErr = "Criando SAU_LOT_CARGO_RISCO_PESS"
            mSQL = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_PESS ("

            mSQL = mSQL & "slrCodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "slrNroFilial " & fTpDado(3, , True)
            mSQL = mSQL & "slrCodLotacao " & fTpDado(10, 17, True)
            mSQL = mSQL & "slrCodCargo " & fTpDado(10, 8, True)
            mSQL = mSQL & "slrCodGrupoRisco " & fTpDado(3, , True)
            mSQL = mSQL & "slrCodRisco " & fTpDado(3, , True)
            mSQL = mSQL & "slrDataRegistro " & fTpDado(8, , True)
            mSQL = mSQL & "slrCodPessoa " & fTpDado(4, , True)

            mSQL = mSQL & "slrGerTipoExposicao " & fTpDado(3, , False)
            mSQL = mSQL & "slrGerRiscoEliminado " & fTpDado(3, , False)
            mSQL = mSQL & "slrGerDataEliminacaoRisco " & fTpDado(8, , False)
            mSQL = mSQL & "slrGerProtecaoEpiEpc " & fTpDado(3, , False)
            mSQL = mSQL & "slrGerIntensConcentracao " & fTpDado(10, 50, False)
            mSQL = mSQL & "slrGerTecnicaUtilizada " & fTpDado(10, 50, False)
            mSQL = mSQL & "slrGerDescricaoRisco " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerDescricaoRisco1 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerDescricaoRisco2 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerDescricaoRisco3 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerDescricaoRisco4 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerDescricaoRisco5 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa1 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa2 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa3 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa4 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerCausa5 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao1 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao2 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao3 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao4 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerObservacao5 " & fTpDado(10, 250, False)
            mSQL = mSQL & "slrGerEpiNaoUsado " & fTpDado(3, , False)
            mSQL = mSQL & "slrInsalubridade " & fTpDado(3, , False)
            mSQL = mSQL & "slrPericulosidade " & fTpDado(3, , False)
            mSQL = mSQL & "slrAposEspecial " & fTpDado(3, , False)


            mSQL = mSQL & "Constraint PK_SLCRSPESS "
            mSQL = mSQL & "Primary Key(slrCodEmpresa, slrNroFilial, slrCodLotacao, slrCodCargo, slrCodGrupoRisco,slrCodRisco,slrDataRegistro,slrCodPessoa)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(25)
            GoTo SaidaErroExecuta
        End If

Processo25:
        ' The key is the same eight columns as SAU_LOT_CARGO_RISCO_PESS, with sreCodEquipamento
        ' added as a ninth. The six requirement columns match the ones Processo4 adds to
        ' SAU_LOT_CARGO_RISCO_EQUIP.
        If Not fSeJaExisteTabela("SAU_LOT_CARGO_RISCO_EQUIP_PESS") Then
            nErr = "Criando SAU_LOT_CARGO_RISCO_EQUIP_PESS"
            mSQL = "CREATE " & mTableComplemento & " TABLE SAU_LOT_CARGO_RISCO_EQUIP_PESS ("

            mSQL = mSQL & "sreCodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "sreNroFilial " & fTpDado(3, , True)
            mSQL = mSQL & "sreCodLotacao " & fTpDado(10, 17, True)
            mSQL = mSQL & "sreCodCargo " & fTpDado(10, 8, True)
            mSQL = mSQL & "sreCodGrupoRisco " & fTpDado(3, , True)
            mSQL = mSQL & "sreCodRisco " & fTpDado(3, , True)
            mSQL = mSQL & "sreDataRegistro " & fTpDado(8, , True)
            mSQL = mSQL & "sreCodPessoa " & fTpDado(4, , True)
            mSQL = mSQL & "sreCodEquipamento " & fTpDado(10, 10, True)
            mSQL = mSQL & "sreNroCaEpi " & fTpDado(10, 20)

            mSQL = mSQL & "sreESReqEPIMedProtecao " & fTpDado(3, , False)
            mSQL = mSQL & "sreESReqEPICodFuncionamento " & fTpDado(3, , False)
            mSQL = mSQL & "sreESReqEPIPrazoValidade " & fTpDado(3, , False)
            mSQL = mSQL & "sreESReqEPIPeriodoTroca " & fTpDado(3, , False)
            mSQL = mSQL & "sreESReqEPIHigienizacao " & fTpDado(3, , False)
            mSQL = mSQL & "sreESEficaciaEpiEpc " & fTpDado(3, , False)

            mSQL = mSQL & "Constraint PK_SLCRSEXPESS "
            mSQL = mSQL & "Primary Key(sreCodEmpresa, sreNroFilial, sreCodLotacao, sreCodCargo, sreCodGrupoRisco,sreCodRisco,sreDataRegistro,sreCodPessoa,sreCodEquipamento)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(26)
            GoTo SaidaErroExecuta
        End If

Processo26:
        ' Two TIPOFOLHA columns are added together. tflTipoBenPrev is last and carries 4.
        If Not fSeJaExisteColuna("TIPOFOLHA", "tflRegPrev") Then
            nErr = "Alterando TIPOFOLHA"
            mSQL = "ALTER TABLE TIPOFOLHA" & mInc & mAP
            mSQL = mSQL & "tflRegPrev " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "tflTipoBenPrev " & fTpDado(10, 10, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(27)
            GoTo SaidaErroExecuta
        End If

Processo27:
        ' Benefit records are keyed per person by cbpCodPessoa and a sequence number
        ' cbpNroSeqlBenef. A person can therefore hold several benefits.
        If Not fSeJaExisteTabela("CAD_BENEF_PREVIDENCIA") Then
            nErr = "Criando CAD_BENEF_PREVIDENCIA"
            mSQL = "CREATE " & mTableComplemento & " TABLE CAD_BENEF_PREVIDENCIA ("

            mSQL = mSQL & "cbpCodPessoa " & fTpDado(4, , True)
            mSQL = mSQL & "cbpNroSeqlBenef " & fTpDado(3, , True)
            mSQL = mSQL & "cbpTipoBenef " & fTpDado(10, 10)
            mSQL = mSQL & "cbpNroBenef " & fTpDado(10, 50)
            mSQL = mSQL & "cbpDataInicio " & fTpDado(8)
            mSQL = mSQL & "cbpVlrBenef " & fTpDado(7)
            mSQL = mSQL & "cbpPenMorteIdQuota " & fTpDado(10, 100)
            mSQL = mSQL & "cbpPenMorteCpfInst " & fTpDado(10, 20)
            mSQL = mSQL & "cbpDataAlteracao " & fTpDado(8)
            mSQL = mSQL & "cbpDataFim " & fTpDado(8)
            mSQL = mSQL & "cbpMotivoFim " & fTpDado(10, 10)

            mSQL = mSQL & "Constraint PK_CADBENEFPREV "
            mSQL = mSQL & "Primary Key(cbpCodPessoa, cbpNroSeqlBenef)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(28)
            GoTo SaidaErroExecuta
        End If

Processo28:
        ' Adds two columns to SAU_EXM_COMPL_QI, keyed on sq1TipoMonitBiologica.
        If Not fSeJaExisteColuna("SAU_EXM_COMPL_QI", "sq1TipoMonitBiologica") Then
            nErr = "Alterando SAU_EXM_COMPL_QI"
            mSQL = "ALTER TABLE SAU_EXM_COMPL_QI" & mInc & mAP
            mSQL = mSQL & "sq1TipoMonitBiologica " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "sq1CodProcedimento " & fTpDado(10, 10, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(29)
            GoTo SaidaErroExecuta
        End If

Processo29:
        ' The key has six columns. crrCodLinha numbers the detail lines under one company, branch,
        ' lotacao, cargo and person. This CREATE writes " CONSTRAINT" with a leading space, which
        ' differs from the other CREATEs only in spacing.
        If Not fSeJaExisteTabela("BNF_BENEFICIO_RESUMO_DETALHE") Then
            nErr = "Criando BNF_BENEFICIO_RESUMO_DETALHE"
            mSQL = "CREATE " & mTableComplemento & " TABLE BNF_BENEFICIO_RESUMO_DETALHE ("

            mSQL = mSQL & "crrCodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "crrNroFilial " & fTpDado(3, , True)
            mSQL = mSQL & "crrCodLotacao " & fTpDado(10, 17, True)
            mSQL = mSQL & "crrCodCargo " & fTpDado(10, 8, True)
            mSQL = mSQL & "crrCodPessoa " & fTpDado(4, , True)
            mSQL = mSQL & "crrCodLinha " & fTpDado(3, , True)
            mSQL = mSQL & "crrDenomGrupamento " & fTpDado(10, 50)
            mSQL = mSQL & "crrValor1 " & fTpDado(7)
            mSQL = mSQL & "crrValor2 " & fTpDado(7)
            mSQL = mSQL & "crrValor3 " & fTpDado(7)
            mSQL = mSQL & "crrValor4 " & fTpDado(7)
            mSQL = mSQL & "crrValor5 " & fTpDado(7)
            mSQL = mSQL & "crrTaxa " & fTpDado(7)
            mSQL = mSQL & " CONSTRAINT PK_BENEF_RESMDE"
            mSQL = mSQL & " PRIMARY KEY (crrCodEmpresa, crrNroFilial, crrCodLotacao, crrCodCargo, crrCodPessoa, crrCodLinha)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(30)
            GoTo SaidaErroExecuta
        End If

Processo30:

        ' Same drop-and-recreate pattern as Processo1. A table lacking codLotacao is dropped, and
        ' Processo31 builds it again with codLotacao.
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_AVULSO_NP") Then
            If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR_AVULSO_NP", "codLotacao") Then
                mSQL = "DROP TABLE ESO_CAD_TRABALHADOR_AVULSO_NP"
                mPosOldProc.Push(31)
                GoTo SaidaErroExecuta
            End If
        End If

Processo31:
        ' Keyed by company, branch, competence and a sequence number. Seven value columns of type
        ' 7 follow the identifying columns.
        If Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_AVULSO_NP") Then
            nErr = "Criando ESO_CAD_TRABALHADOR_AVULSO_NP"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_AVULSO_NP ("

            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "NroFilial " & fTpDado(3, , True)
            mSQL = mSQL & "Competencia " & fTpDado(4, , True)
            mSQL = mSQL & "NroSeq " & fTpDado(4, , True)
            mSQL = mSQL & "tpInsc " & fTpDado(3, , False)
            mSQL = mSQL & "nrInsc " & fTpDado(10, 20, False)
            mSQL = mSQL & "codLotacao " & fTpDado(10, 20, False)

            mSQL = mSQL & "vrBcCp00 " & fTpDado(7, , False)
            mSQL = mSQL & "vrBcCp15 " & fTpDado(7, , False)
            mSQL = mSQL & "vrBcCp20 " & fTpDado(7, , False)
            mSQL = mSQL & "vrBcCp25 " & fTpDado(7, , False)
            mSQL = mSQL & "vrBcCp13 " & fTpDado(7, , False)
            mSQL = mSQL & "vrBcFgts " & fTpDado(7, , False)
            mSQL = mSQL & "vrDescCP " & fTpDado(7, , False)

            mSQL = mSQL & "Constraint PK_CADTRAAVLNP "
            mSQL = mSQL & "Primary Key(CodEmpresa, NroFilial, Competencia, NroSeq)"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(32)
            GoTo SaidaErroExecuta
        End If

Processo32:
        ' The progress bar is relabelled here without advancing, because mContaChar is not
        ' incremented for this routine.
        nErr = "Atualizando Tipo de Dependente eSocial"
        mReturn = CRRotinas.oProg.CR_SetProgresso(nErr, mContaChar * mPercent)
        ' This runs on every call of this function, whatever state the schema is in. A stop at its
        ' prompt ends this step with its message.
        mMsgErro = ""
        ' AndAlso means mMsgErro is examined only when the routine returns False. A False result
        ' with no message lets the update carry on. Clearing mMsgErro just above keeps an old
        ' message from stopping the run.
        If Not fAtualizaTipoDependESoclialV22() AndAlso mMsgErro <> "" Then
            fSvcPack739 = mMsgErro
            ' Jumping to SaiDaFuncao closes the progress window. The message is returned to the
            ' caller as the result.
            GoTo SaiDaFuncao
        End If

        ' Neither ESO_PROCESSO_ESOCIAL step creates the table. When it is absent, both
        ' Processo32's tail and Processo33 are skipped.
        If fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
            If Not fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprCodSusp") Then
                nErr = "Alterando ESO_PROCESSO_ESOCIAL"
                mSQL = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & mInc & mAP
                mSQL = mSQL & "eprCodSusp " & fTpDado(10, 20, , 2)
                mSQL = mSQL & mFP
                mPosOldProc.Push(33)
                GoTo SaidaErroExecuta
            End If
        End If

Processo33:
        ' The same table gets a second, separately guarded column. This lets a table that already
        ' has eprCodSusp still gain eprIndMatProc.
        If fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
            If Not fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprIndMatProc") Then
                nErr = "Alterando ESO_PROCESSO_ESOCIAL"
                mSQL = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & mInc & mAP
                mSQL = mSQL & "eprIndMatProc " & fTpDado(3, 0, , 2)
                mSQL = mSQL & mFP
                mPosOldProc.Push(34)
                GoTo SaidaErroExecuta
            End If
        End If

Processo34:
        ' Same drop-and-recreate pattern. The marker espSerie becomes part of the primary key in
        ' the layout Processo35 creates.
        If fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
            If Not fSeJaExisteColuna("ESO_GPS_COM_PRODUCAO", "espSerie") Then
                mSQL = "DROP TABLE ESO_GPS_COM_PRODUCAO"
                mPosOldProc.Push(35)
                GoTo SaidaErroExecuta
            End If
        End If

Processo35:
        ' The key has seven columns and includes espSerie and espNumDocto. One row therefore holds
        ' one invoice series and number per company, GPS table, competence and contractor
        ' inscription.
        If Not fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
            nErr = "Criando ESO_GPS_COM_PRODUCAO"
            mSQL = "CREATE " & mTableComplemento & " TABLE ESO_GPS_COM_PRODUCAO ("

            mSQL = mSQL & "espCodEmpresa " & fTpDado(10, 3, True)
            mSQL = mSQL & "espCodGPS " & fTpDado(3, , True)                                                           'codigo da tabela da gps
            mSQL = mSQL & "espCompet " & fTpDado(4, , True)
            mSQL = mSQL & "espTpInscricao " & fTpDado(3, , True)
            mSQL = mSQL & "espNrInscricao " & fTpDado(10, 20, True)
            mSQL = mSQL & "espNmContratante " & fTpDado(10, 70)
            mSQL = mSQL & "espSerie " & fTpDado(10, 20, True)                                                         'SÉRIE NOTA FISCAL
            mSQL = mSQL & "espNumDocto " & fTpDado(10, 20, True)                                                      'NÚMERO NOTA FISCAL
            mSQL = mSQL & "espDtEmissaoNF " & fTpDado(8, , False)                                                     'DATA EMISSÃO NOTA FISCAL
            mSQL = mSQL & "espIndComercializacao " & fTpDado(3, , False)                                              'INDICATIVO "1"= COMERCIALIZADO PELA SÉRIE DE NOTA FISCAL
            mSQL = mSQL & "espVlrBruto " & fTpDado(7, , False)                                                        'VALOR BRUTO
            mSQL = mSQL & "espVlrContribDescPR " & fTpDado(7, , False)                                                'Valor descontado da contribuçao previdenciária do produtor rural
            mSQL = mSQL & "espVlrGilratDescPR " & fTpDado(7, , False)                                                 'Valor descontado do Gilrat do produtor rural
            mSQL = mSQL & "espVlrSenarDescPR " & fTpDado(7, , False)                                                  'Valor descontado do Senar do produtor rural
            mSQL = mSQL & "espNrProcJud " & fTpDado(10, 50, False)                                                    'Nr. Proc Judicial
            mSQL = mSQL & "esptpProc " & fTpDado(3, , False)                                                          'Tipo Proc Judicial
            mSQL = mSQL & "espvrCPSusp " & fTpDado(7, , False)                                                        'Valor CP Susp
            mSQL = mSQL & "espvrRatSusp " & fTpDado(7, , False)                                                       'Valor RAT Susp
            mSQL = mSQL & "espvrSenarSusp " & fTpDado(7, , False)                                                     'Valor Senar Susp

            mSQL = mSQL & "Constraint PK_ESOGPSCOMPRD "
            mSQL = mSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao,espSerie,espNumDocto )"

            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mPosOldProc.Push(36)
            GoTo SaidaErroExecuta
        End If

Processo36:
        ' Ten PARAMCALC columns are added in one statement keyed on pclESDtEfAcConv.
        ' pclESValidFolhaCons is last and carries 4.
        If Not fSeJaExisteColuna("PARAMCALC", "pclESDtEfAcConv") Then
            nErr = "Alterando PARAMCALC"
            mSQL = "ALTER TABLE PARAMCALC" & mInc & mAP
            mSQL = mSQL & "pclESDtEfAcConv " & fTpDado(8, , , 3)
            mSQL = mSQL & "pclESDscAcConv " & fTpDado(10, 255, , 3)
            mSQL = mSQL & "pclESDtLei " & fTpDado(8, 0, , 3)
            mSQL = mSQL & "pclESNrLei " & fTpDado(10, 30, , 3)
            mSQL = mSQL & "pclESDtEfLei " & fTpDado(8, 0, , 3)

            mSQL = mSQL & "pclESCodFolhaCons " & fTpDado(10, 4, , 3)
            mSQL = mSQL & "pclESDataCompetenciaCons " & fTpDado(4, , , 3)
            mSQL = mSQL & "pclESInicVigenciaCons " & fTpDado(8, , , 3)
            mSQL = mSQL & "pclESCaracFolhaCons " & fTpDado(3, , , 3)
            mSQL = mSQL & "pclESValidFolhaCons " & fTpDado(3, , , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(37)
            GoTo SaidaErroExecuta
        End If

Processo37:
        ' The first five PARAMCALC columns are repeated on FICHAFINANC_HEADER under the fih
        ' prefix, with the same types and sizes.
        If Not fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESDtEfAcConv") Then
            nErr = "Alterando FICHAFINANC_HEADER"
            mSQL = "ALTER TABLE FICHAFINANC_HEADER" & mInc & mAP
            mSQL = mSQL & "fihESDtEfAcConv " & fTpDado(8, , , 3)
            mSQL = mSQL & "fihESDscAcConv " & fTpDado(10, 255, , 3)
            mSQL = mSQL & "fihESDtLei " & fTpDado(8, 0, , 3)
            mSQL = mSQL & "fihESNrLei " & fTpDado(10, 30, , 3)
            mSQL = mSQL & "fihESDtEfLei " & fTpDado(8, 0, , 4)
            mSQL = mSQL & mFP
            mPosOldProc.Push(38)
            GoTo SaidaErroExecuta
        End If

Processo38:
        ' A one-column ALTER that passes 2 as the fourth argument, like Processo14 and the
        ' ESO_PROCESSO_ESOCIAL steps.
        If Not fSeJaExisteColuna("SELECAO_RESCISAO", "rscESIndCumprAvPrevio") Then
            nErr = "Alterando SELECAO_RESCISAO"
            mSQL = "ALTER TABLE SELECAO_RESCISAO" & mInc & mAP
            mSQL = mSQL & "rscESIndCumprAvPrevio " & fTpDado(3, 0, , 2)
            mSQL = mSQL & mFP
            mPosOldProc.Push(39)
            GoTo SaidaErroExecuta
        End If

Processo39:

        ' A second PESSOA_FIS_FUNC step with its own marker. It runs independently of Processo21
        ' and adds two process indicators with their number columns.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESProcJudFGTS") Then
            nErr = "Alterando PESSOA_FIS_FUNC"
            mSQL = "ALTER TABLE PESSOA_FIS_FUNC" & mInc & mAP

            mSQL = mSQL & "pffESProcJudFGTS " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "pffESProcJudFGTSNro " & fTpDado(10, 30, , 3)
            mSQL = mSQL & "pffESProcJudCSind " & fTpDado(3, 0, , 3)
            mSQL = mSQL & "pffESProcJudCSindNro " & fTpDado(10, 30, , 4)

            mSQL = mSQL & mFP
            mPosOldProc.Push(40)
            GoTo SaidaErroExecuta
        End If

Processo40:
        ' The rest of the update is handed to fSvcPack739A. A non-empty result is passed back
        ' unchanged, and the window is still closed at SaiDaFuncao.
        fSvcPack739 = fSvcPack739A()
        If fSvcPack739 <> "" Then GoTo SaiDaFuncao

        ' The bar is forced to 100 here no matter how many statements ran.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack739 = ""

' The common exit. The normal path, the dependent-routine failure and the "No" answer in TrataErro
' all come here, so the progress window is closed once on each of them.
SaiDaFuncao:
        CRRotinas.oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Example: an error numbered 5 with description D during "Criando FTRSMATR" gives "(5)-D",
        ' a line break, "Processo: Criando FTRSMATR", a line break, and then the CREATE text.
        ' "!Continua atualização?" is appended straight after the SQL in the prompt.
        mMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & nErr & vbCrLf & mSQL
        If MsgBox6(mMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the one that failed. A failed Execute
            ' therefore skips the rest of that statement's effect, and the executor still advances
            ' the bar and pops the next label, so the run moves on to the next step.
            Resume Next
        End If

        ' On "No" the full error text becomes the result. Resume SaiDaFuncao clears the error
        ' state and leaves through the common exit.
        fSvcPack739 = mMsg
        Resume SaiDaFuncao
' Shared executor. It runs mSQL, does the post-CREATE work for mClasseBD = 0, advances the bar and
' returns to the step whose number was pushed. Every step reaches it only through GoTo after a
' Push.
SaidaErroExecuta:
        ' mSQL is handed to AtualizaPostgres first and then executed on mHdlADO. Either call
        ' raising sends control to TrataErro, which shows this same mSQL.
        Call AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)

        ' Only when mClasseBD = 0 is the new table's name cut out and passed on. ALTER and DROP
        ' statements give mIni = 0 and skip the block.
        If mClasseBD = 0 Then
            mIni = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            ' For CREATE statements mIni is 1, because mSQL starts with the prefix. The slice
            ' starts right after the prefix and ends before the opening parenthesis.
            If mIni Then
                ' InStr finds the first parenthesis. No table name here contains one, so it is the
                ' one that opens the column list. The slice length is mFim minus 1 minus the
                ' prefix length, and Trim removes the spaces around the name.
                mFim = InStr(mSQL, "(")
                mTabela = Trim(Mid(mSQL, mIni + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mIni - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Receives the bare name of each table just created, such as FTRSMATR.
                Call sSetPermiteStrNula(mTabela)
            End If
        End If

        ' Counted only after a statement has been executed, or resumed past. This keeps the bar
        ' tied to statements rather than to steps checked.
        mContaChar = mContaChar + 1
        mReturn = CRRotinas.oProg.CR_SetProgresso(nErr, mContaChar * mPercent)
        DoEvents6()

        ' Reaching the executor with nothing pushed raises error 3 instead of popping an empty
        ' stack. That error goes through TrataErro like any other failure.
        If mPosOldProc.Count = 0 Then
            Err.Raise(3)
        End If
        ' Maps each pushed number to its label. A new step needs a new number pushed before its
        ' GoTo and a matching Case here, or the executor cannot return to it.
        Select Case mPosOldProc.Pop
            Case 1 : GoTo Processo1
            Case 2 : GoTo Processo2
            Case 3 : GoTo Processo3
            Case 4 : GoTo Processo4
            Case 5 : GoTo Processo5
            Case 6 : GoTo Processo6
            Case 7 : GoTo Processo7
            Case 8 : GoTo Processo8
            Case 9 : GoTo Processo9
            Case 10 : GoTo Processo10
            Case 11 : GoTo Processo11
            Case 12 : GoTo Processo12
            Case 13 : GoTo Processo13
            Case 14 : GoTo Processo14
            Case 15 : GoTo Processo15
            Case 16 : GoTo Processo16
            Case 17 : GoTo Processo17
            Case 18 : GoTo Processo18
            Case 19 : GoTo Processo19
            Case 20 : GoTo Processo20
            Case 21 : GoTo Processo21
            Case 22 : GoTo Processo22
            Case 23 : GoTo Processo23
            Case 24 : GoTo Processo24
            Case 25 : GoTo Processo25
            Case 26 : GoTo Processo26
            Case 27 : GoTo Processo27
            Case 28 : GoTo Processo28
            Case 29 : GoTo Processo29
            Case 30 : GoTo Processo30
            Case 31 : GoTo Processo31
            Case 32 : GoTo Processo32
            Case 33 : GoTo Processo33
            Case 34 : GoTo Processo34
            Case 35 : GoTo Processo35
            Case 36 : GoTo Processo36
            Case 37 : GoTo Processo37
            Case 38 : GoTo Processo38
            Case 39 : GoTo Processo39
            Case 40 : GoTo Processo40
        End Select


    End Function
End Module
