' Schema update steps 866 to 869: each one adds missing tables or columns and then records its own
' number in SIS_CONTROLE_SERVICO under version '7770'. Every step runs in the same order. It sets
' the titles of the shared oProg progress window, asks for tablespaces when mClasseBD is 1 and
' none are set, and fills the ALTER fragments with InicializaVariaveis. It then runs guarded DDL
' through Executa, deletes and reinserts its control row, and closes the progress window. Each
' returns an empty string on success and a message otherwise, and fSvcPack868 uses that convention
' to chain several earlier steps before recording itself.
Partial Module Pack2

    ''' <summary>
    ''' Creates TEMP_HIST_WEB_TRN_SOLIC_TREIN when absent and adds the four ObservacaoAprov columns
    ''' to fourteen HIST_WEB tables. It returns an empty string on success, the tablespace message
    ''' if the prompt fails, or the error text if the user declines to continue.
    ''' </summary>
    Public Function fSvcPack866() As String
        ' This handler covers only the statements before the On Error Resume Next further down,
        ' because that statement replaces it.
        On Error GoTo TrataErro

        Dim mTextoSQL As String = ""
        Dim mProcesso As String = ""
        Dim mPercentual As Double

        Rem - Alinha SQl
        Dim mCont As Short
        ' Passed unchanged to every Executa call and never assigned in this function.
        Dim mTabAux As String = ""
        ' InicializaVariaveis fills these four fragments. mInc and mAP open an ALTER column list
        ' after the table name and mFP closes it; mAlt is filled but not read here.
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #866"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' mCont starts at zero and goes with every Executa call below.
        mCont = 0
        ' The divisor equals the number of Executa calls when every branch runs: one CREATE,
        ' fourteen ALTERs, then the DELETE and INSERT of the control row. That gives 100 / 17,
        ' about 5.88, which is handed to each call.
        mPercentual = 100 / 17
        oProg.CR_SetProgresso("Verificação", mPercentual)
        ' From here on an error at any statement is skipped and execution goes on with the next
        ' one. A failed check or Executa call therefore does not stop the remaining tables or the
        ' version record.
        On Error Resume Next
        DoEvents6()
        ' Tablespace names are needed only for the mClasseBD = 1 form of CREATE TABLE. If either
        ' global is empty, the modal SPTablespace form is shown, and gfTSStatus False afterwards
        ' ends the step before any DDL runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack866 = "Tablespaces não informadas!"
                ' The window is closed on this early exit too, as on the success and error exits.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Must run before any ALTER text is built, since the fragments start empty.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' The table is created only when absent, so a rerun leaves an existing table and its rows
        ' alone. Every key column passes True as the third fTpDado argument, and the primary key
        ' spans all four.
        If fSeJaExisteTabela("TEMP_HIST_WEB_TRN_SOLIC_TREIN") = False Then
            mProcesso = "Criando TEMP_HIST_WEB_TRN_SOLIC_TREIN"
            ' Whatever mTableComplemento holds is placed between CREATE and TABLE.
            mTextoSQL = "CREATE " & mTableComplemento & " TABLE TEMP_HIST_WEB_TRN_SOLIC_TREIN ("
            mTextoSQL &= "CodEmpresa " & fTpDado(eTipoDado.Caracter, 3, True)
            mTextoSQL &= "NroSolic " & fTpDado(eTipoDado.Numerico, 0, True)
            mTextoSQL &= "NroEstacao " & fTpDado(eTipoDado.Numerico, 0, True)
            mTextoSQL &= "CodPessoa " & fTpDado(eTipoDado.Inteiro, 0, True)
            mTextoSQL &= "Constraint PK_TEMP_HIST_WEB_TRN_SOLIC_TRE "
            mTextoSQL &= "Primary Key(CodEmpresa, NroSolic, NroEstacao, CodPessoa)"
            ' With mClasseBD = 1 the key index and the table get explicit tablespaces, and the
            ' column list closes before the table's TABLESPACE clause. For example, gsTSINDEX =
            ' IDX and gsTSDADOS = DAT give "...Primary Key(...) USING INDEX TABLESPACE IDX)
            ' TABLESPACE DAT". Other values of mClasseBD just close the list.
            If mClasseBD = 1 Then
                mTextoSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                mTextoSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                mTextoSQL &= ")"
            End If
            Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        End If

        ' Each HIST_WEB block below uses the same guard: a missing table is skipped, and only
        ' ObservacaoAprov1 is tested. A table that already has that column is left untouched even
        ' if the other three are absent.
        If fSeJaExisteTabela("HIST_WEB_PESSOA_ENDERECO") = True Then

            If fSeJaExisteColuna("HIST_WEB_PESSOA_ENDERECO", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_PESSOA_ENDERECO"
                ' The statement is the table name, then mInc and mAP, then the column list, then
                ' mFP, so all four columns are added by one ALTER.
                mTextoSQL = "ALTER TABLE HIST_WEB_PESSOA_ENDERECO" & mInc & mAP
                ' Every column except the last passes 3 as the fourth fTpDado argument, and the
                ' last passes 4 just before mFP. Keep that pattern when adding or removing a
                ' column.
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If

        ' Same guard and four-column list as the block above, for the photo history table.
        If fSeJaExisteTabela("HIST_WEB_PESSOA_FOTO1") = True Then

            If fSeJaExisteColuna("HIST_WEB_PESSOA_FOTO1", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_PESSOA_FOTO1"
                mTextoSQL = "ALTER TABLE HIST_WEB_PESSOA_FOTO1" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_CRL_FORMACAO_ESCOLAR") = True Then

            If fSeJaExisteColuna("HIST_WEB_CRL_FORMACAO_ESCOLAR", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CRL_FORMACAO_ESCOLAR"
                mTextoSQL = "ALTER TABLE HIST_WEB_CRL_FORMACAO_ESCOLAR" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_CRL_EXPERIENCIA") = True Then

            If fSeJaExisteColuna("HIST_WEB_CRL_EXPERIENCIA", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CRL_EXPERIENCIA"
                mTextoSQL = "ALTER TABLE HIST_WEB_CRL_EXPERIENCIA" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_CRL_OUTRA_EXPERIENCIA") = True Then

            If fSeJaExisteColuna("HIST_WEB_CRL_OUTRA_EXPERIENCIA", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CRL_OUTRA_EXPERIENCIA"
                mTextoSQL = "ALTER TABLE HIST_WEB_CRL_OUTRA_EXPERIENCIA" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_PROGRAMACAO_FERIAS") = True Then

            If fSeJaExisteColuna("HIST_WEB_PROGRAMACAO_FERIAS", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_PROGRAMACAO_FERIAS"
                mTextoSQL = "ALTER TABLE HIST_WEB_PROGRAMACAO_FERIAS" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        ' Tables are handled one at a time, so a skipped or failed ALTER here does not affect the
        ' tables after it.
        If fSeJaExisteTabela("HIST_WEB_CES_QL_VAGA") = True Then

            If fSeJaExisteColuna("HIST_WEB_CES_QL_VAGA", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CES_QL_VAGA"
                mTextoSQL = "ALTER TABLE HIST_WEB_CES_QL_VAGA" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_SOLIC_ALT_SALARIO") = True Then

            If fSeJaExisteColuna("HIST_WEB_SOLIC_ALT_SALARIO", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_SOLIC_ALT_SALARIO"
                mTextoSQL = "ALTER TABLE HIST_WEB_SOLIC_ALT_SALARIO" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_SOLIC_ALT_HORARIO") = True Then

            If fSeJaExisteColuna("HIST_WEB_SOLIC_ALT_HORARIO", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_SOLIC_ALT_HORARIO"
                mTextoSQL = "ALTER TABLE HIST_WEB_SOLIC_ALT_HORARIO" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_REM_SOLIC_ADTO13") = True Then

            If fSeJaExisteColuna("HIST_WEB_REM_SOLIC_ADTO13", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_REM_SOLIC_ADTO13"
                mTextoSQL = "ALTER TABLE HIST_WEB_REM_SOLIC_ADTO13" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_PESSOA_ESTCIVIL") = True Then

            If fSeJaExisteColuna("HIST_WEB_PESSOA_ESTCIVIL", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_PESSOA_ESTCIVIL"
                mTextoSQL = "ALTER TABLE HIST_WEB_PESSOA_ESTCIVIL" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_SOLIC_BENEF") = True Then

            If fSeJaExisteColuna("HIST_WEB_SOLIC_BENEF", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_SOLIC_BENEF"
                mTextoSQL = "ALTER TABLE HIST_WEB_SOLIC_BENEF" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        If fSeJaExisteTabela("HIST_WEB_CPA_IMAGEM_PONTO") = True Then

            If fSeJaExisteColuna("HIST_WEB_CPA_IMAGEM_PONTO", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CPA_IMAGEM_PONTO"
                mTextoSQL = "ALTER TABLE HIST_WEB_CPA_IMAGEM_PONTO" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If
        ' This is the last of the fourteen altered tables. Adding or removing a table changes the
        ' count behind the 17 used for the progress share.
        If fSeJaExisteTabela("HIST_WEB_CST_IDIOMAS") = True Then

            If fSeJaExisteColuna("HIST_WEB_CST_IDIOMAS", "ObservacaoAprov1") = False Then
                mProcesso = "Alterando HIST_WEB_CST_IDIOMAS"
                mTextoSQL = "ALTER TABLE HIST_WEB_CST_IDIOMAS" & mInc & mAP
                mTextoSQL &= "ObservacaoAprov1 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov2 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov3 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
                mTextoSQL &= "ObservacaoAprov4 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
                mTextoSQL &= mFP
                Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
            End If
        End If

        ' Deleting before inserting keeps one control row per version and service number, so a
        ' rerun replaces the row instead of duplicating it. Under Resume Next the row is written
        ' even if a statement above raised an error.
        mTextoSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 866"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        ' VALUES has no column list, so it depends on SIS_CONTROLE_SERVICO taking exactly these
        ' three values in table order: version text, service number, date.
        mTextoSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mTextoSQL &= " VALUES "
        mTextoSQL &= "("
        mTextoSQL &= "'7770'"
        mTextoSQL &= ",866"
        ' Today is formatted with the dd/mm/yyyy pattern, and CR_fFormatDataEdit then turns that
        ' text into a date value for the database kind in mClasseBD.
        mTextoSQL &= "," & ValnoVia.oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
        mTextoSQL &= ")"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)

        ' Progress jumps straight to 100, however many statements actually ran.
        oProg.CR_SetProgresso("Setando Versão", 100)

        oProg.CR_Termina()

        ' fSvcPack868 treats an empty string as success when it chains this step.
        fSvcPack866 = ""

        Exit Function
TrataErro:
        Dim mMsgErro1 As String
        ' The message holds "(number)-description", then the Processo label and the SQL text on
        ' their own lines.
        mMsgErro1 = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mTextoSQL
        If MsgBox6(mMsgErro1 & "!Continua atualização?",
                   vbYesNo, "Confirmação") = vbYes Then
            ' Yes continues at the statement after the one that raised the error.
            Resume Next
        Else
            fSvcPack866 = mMsgErro1
            ' No returns the message to the caller and closes the progress window at
            ' ProcedimentoSaida.
            Resume ProcedimentoSaida
        End If
ProcedimentoSaida:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Adds the TipoMetas column to ADC_PARAM and records service 867, with the same flow and
    ''' return convention as fSvcPack866.
    ''' </summary>
    Public Function fSvcPack867() As String
        On Error GoTo TrataErro

        Dim mTextoSQL As String = ""
        Dim mProcesso As String = ""
        Dim mPercentual As Double

        Rem - Alinha SQl
        Dim mCont As Short
        Dim mTabAux As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #867"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mCont = 0
        ' The three possible Executa calls are the ALTER and the two control-row statements.
        mPercentual = 100 / 3
        oProg.CR_SetProgresso("Verificação", mPercentual)
        On Error Resume Next
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack867 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Only the column is checked, not the table. With Resume Next in effect, a failure here
        ' does not stop the control row from being written.
        If fSeJaExisteColuna("ADC_PARAM", "TipoMetas") = False Then
            mProcesso = "Alterando ADC_PARAM"
            mTextoSQL = "ALTER TABLE ADC_PARAM" & mInc & mAP
            ' The only column in the list is also the last, so it passes 4 before mFP.
            mTextoSQL &= "TipoMetas " & fTpDado(eTipoDado.Numerico, 0, False, 4)
            mTextoSQL &= mFP
            Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        End If

        ' The same delete-then-insert pattern as in 866 keeps a single row for service 867.
        mTextoSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 867"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        mTextoSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mTextoSQL &= " VALUES "
        mTextoSQL &= "("
        mTextoSQL &= "'7770'"
        mTextoSQL &= ",867"
        mTextoSQL &= "," & ValnoVia.oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
        mTextoSQL &= ")"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)

        oProg.CR_SetProgresso("Setando Versão", 100)

        oProg.CR_Termina()

        fSvcPack867 = ""

        Exit Function
TrataErro:
        Dim mMsgErro1 As String
        mMsgErro1 = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mTextoSQL
        If MsgBox6(mMsgErro1 & "!Continua atualização?",
                   vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack867 = mMsgErro1
            Resume ProcedimentoSaida
        End If
ProcedimentoSaida:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Creates PROJETO_TIME, then runs steps 821, 859, 863, 864, 865 and 866 in that order. It
    ''' records 868 only when every one of them returned an empty string.
    ''' </summary>
    Public Function fSvcPack868() As String
        On Error GoTo TrataErro

        Dim mTextoSQL As String = ""
        Dim mProcesso As String = ""
        Dim mPercentual As Double

        Rem - Alinha SQl
        Dim mCont As Short
        Dim mTabAux As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #868"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mCont = 0
        ' The divisor counts only this function's own three Executa calls: the CREATE, the DELETE
        ' and the INSERT.
        mPercentual = 100 / 3
        oProg.CR_SetProgresso("Verificação", mPercentual)
        On Error Resume Next
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack868 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' CodTime is the only key column and passes True. Denominacao uses the two-argument form
        ' of fTpDado, and Habilitado passes False.
        If fSeJaExisteTabela("PROJETO_TIME") = False Then
            mProcesso = "Criando PROJETO_TIME"
            mTextoSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_TIME ("
            mTextoSQL &= "CodTime " & fTpDado(eTipoDado.Caracter, 17, True)
            mTextoSQL &= "Denominacao " & fTpDado(eTipoDado.Caracter, 70)
            mTextoSQL &= "Habilitado " & fTpDado(eTipoDado.Numerico, 0, False)
            mTextoSQL &= "Constraint PK_PROJTIME "
            mTextoSQL &= "Primary Key(CodTime)"
            ' Tablespaces are placed the same way as in the CREATE of fSvcPack866.
            If mClasseBD = 1 Then
                mTextoSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                mTextoSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                mTextoSQL &= ")"
            End If
            Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        End If

        ' Each of these packs sets its own progress titles and calls CR_Termina, so the progress
        ' state afterwards is the last one's. A message returned by one of them ends this step, and
        ' 868 is not recorded. Each one guards its own changes, so running them after
        ' they were already applied only rewrites their version rows.
        fSvcPack868 = fSvcPack821()
        If fSvcPack868 = "" Then fSvcPack868 = fSvcPack859()
        If fSvcPack868 = "" Then fSvcPack868 = fSvcPack863()
        If fSvcPack868 = "" Then fSvcPack868 = fSvcPack864()
        If fSvcPack868 = "" Then fSvcPack868 = fSvcPack865()
        If fSvcPack868 = "" Then fSvcPack868 = fSvcPack866()
        ' The chained step's message is returned as it stands, without this function's Processo or
        ' SQL text.
        If fSvcPack868 <> "" Then
            oProg.CR_Termina()
            Exit Function
        End If

        ' This is reached only after all chained steps returned an empty string.
        mTextoSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 868"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        mTextoSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mTextoSQL &= " VALUES "
        mTextoSQL &= "("
        mTextoSQL &= "'7770'"
        mTextoSQL &= ",868"
        mTextoSQL &= "," & ValnoVia.oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
        mTextoSQL &= ")"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)

        ' The chained steps have already driven the shared window, so this final update shows 100
        ' for 868 itself.
        oProg.CR_SetProgresso("Setando Versão", 100)

        oProg.CR_Termina()

        fSvcPack868 = ""

        Exit Function
' The chained calls come after On Error Resume Next, so an error raised out of them does not reach
' this handler either.
TrataErro:
        Dim mMsgErro1 As String
        mMsgErro1 = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mTextoSQL
        If MsgBox6(mMsgErro1 & "!Continua atualização?",
                   vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            ' A declined error returns this function's own message, replacing any empty string
            ' left by the chained steps.
            fSvcPack868 = mMsgErro1
            Resume ProcedimentoSaida
        End If
ProcedimentoSaida:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Adds SelMatriculas01 and SelMatriculas02 to REM_CONTROLE_CALCULO and records service 869,
    ''' with the same flow as the other steps.
    ''' </summary>
    Public Function fSvcPack869() As String
        On Error GoTo TrataErro

        Dim mTextoSQL As String = ""
        Dim mProcesso As String = ""
        Dim mPercentual As Double

        Rem - Alinha SQl
        Dim mCont As Short
        Dim mTabAux As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #869"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mCont = 0
        ' Three possible Executa calls: the ALTER, the DELETE and the INSERT.
        mPercentual = 100 / 3
        oProg.CR_SetProgresso("Verificação", mPercentual)
        On Error Resume Next
        DoEvents6()
        ' The prompt runs even though this step creates no table, because the check does not
        ' depend on what the step changes.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            My.Forms.SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack869 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Only SelMatriculas01 is tested, so if it already exists SelMatriculas02 is not added,
        ' even when it is missing.
        If fSeJaExisteColuna("REM_CONTROLE_CALCULO", "SelMatriculas01") = False Then
            mProcesso = "Alterando REM_CONTROLE_CALCULO"
            mTextoSQL = "ALTER TABLE REM_CONTROLE_CALCULO" & mInc & mAP
            ' The first column passes 3 and the last passes 4, the same pattern as the ALTERs in
            ' fSvcPack866.
            mTextoSQL &= "SelMatriculas01 " & fTpDado(eTipoDado.Caracter, 250, False, 3)
            mTextoSQL &= "SelMatriculas02 " & fTpDado(eTipoDado.Caracter, 250, False, 4)
            mTextoSQL &= mFP
            Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        End If

        ' Same delete-then-insert control row, keyed by version '7770' and service 869.
        mTextoSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 869"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)
        mTextoSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mTextoSQL &= " VALUES "
        mTextoSQL &= "("
        mTextoSQL &= "'7770'"
        mTextoSQL &= ",869"
        mTextoSQL &= "," & ValnoVia.oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD)
        mTextoSQL &= ")"
        Executa(mTextoSQL, mTabAux, mCont, mProcesso, mPercentual)

        oProg.CR_SetProgresso("Setando Versão", 100)

        oProg.CR_Termina()

        ' An empty string signals success to any caller that chains this step.
        fSvcPack869 = ""

        Exit Function
TrataErro:
        Dim mMsgErro1 As String
        mMsgErro1 = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mProcesso & vbNewLine & mTextoSQL
        If MsgBox6(mMsgErro1 & "!Continua atualização?",
                   vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack869 = mMsgErro1
            Resume ProcedimentoSaida
        End If
' This label is reached only through Resume ProcedimentoSaida, so the window is closed before the
' error text is returned.
ProcedimentoSaida:
        oProg.CR_Termina()
    End Function

End Module
