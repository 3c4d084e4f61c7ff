' Applies schema updates 27 and 28 to the database behind mHdlADO. Each function runs a fixed list
' of steps and then records its version row in DB_VERSAO. Each step checks the schema, builds one
' statement in mSql, pushes its own number on oStack and jumps to Atualizacao. Atualizacao
' executes the statement, advances the oProg window and pops the number to jump to the next step's
' label, so every Push needs a matching Case in ProximoCmd. Other numbered packs are called
' directly. Their non-empty string, or the error handler's, is returned as the failure message,
' and an empty string means success.
Imports VBLibrary

Partial Module Pack2


    ''' <summary>
    ''' Returns an empty string when every step ran or was accepted after an error, otherwise the
    ''' message that stopped it. On a rerun, steps guarded by a missing table or column are skipped,
    ''' but those guarded by an existing column run again.
    ''' </summary>
    Public Function fSvcPack27() As String

        ' *************************************************
        ' DESCRICAO: Serviço Pack corresponde a atualização 27
        ' *************************************************

        Dim mSql As String
        Dim mTabela As String
        ' Counts executed statements and drives the progress value computed in Atualizacao.
        Dim iForca As Short
        ' Percent added per executed statement; with 10 the bar reaches 100 at the tenth statement
        ' and stays there.
        Dim iStep As Double
        Dim mNomeTab As String = ""
        Dim iPosTabela, iPosParentese As Short
        Dim mCmdAtualizacao As String
        Dim sTexto As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' Works as a one-slot return address: a step pushes its number, and ProximoCmd pops it
        ' right after the statement runs, so between those two points it holds exactly one entry.
        Dim oStack As New Stack(Of Integer)
        ' Any runtime error, a failed SQL statement included, lands in TrataErro, where the user
        ' chooses to skip the failing statement or stop.
        On Error GoTo TrataErro

        mSql = ""
        mCmdAtualizacao = ""
        mTabela = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #27"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iStep = 10
        iForca = 0

        ' Shows 10 before any statement has run; Atualizacao later overwrites it with iForca *
        ' iStep.
        oProg.CR_SetProgresso("Verificação", iStep * 1)

        VB6Methods.DoEvents6()

        'VERIFICA SE HA NECESSIDADE DE DEFINICAO DE TABLESPACES

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Database class 1 needs both tablespace names for the CREATE statements. SPTablespace
            ' is shown modally, and if gfTSStatus is then False the pack returns a message before
            ' changing the schema.
            mCmdAtualizacao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack27 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Steps guarded by an existing column join mAlt, and steps guarded by a missing
        ' column join mInc. Keep that pairing when adding a step.
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' fSvcPack744 runs before any step of this pack; a message from it skips every step and
        ' the version row.
        fSvcPack27 = fSvcPack744()
        If fSvcPack27 <> "" Then GoTo ProximoFinal

        If Not fSeJaExisteTabela("BNF_IMP_ESTRUT") Then

            mCmdAtualizacao = "Criando BNF_IMP_ESTRUT"

            ' Each column fragment from fTpDado is appended straight after its name with nothing
            ' added between fragments. With class 1 the primary-key index goes to gsTSINDEX and
            ' the table to gsTSDADOS; otherwise the parenthesis is just closed.
            mSql = "CREATE " & mTableComplemento & " TABLE BNF_IMP_ESTRUT ("
            mSql = mSql & "bieNroCampo " & fTpDado(3, 10, True, 0)
            mSql = mSql & "bieNomeCampo " & fTpDado(10, 50, False, 0)

            mSql = mSql + "Constraint PK_BNFIMPESTR "
            mSql = mSql + "Primary Key(bieNroCampo )"

            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If

            With oStack
                ' Case 1 in ProximoCmd resumes at BNF_IMP_ESTRUT once this statement has run, so
                ' the next check follows the creation.
                .Push(1)
                GoTo ProximoCmdSql
            End With
        End If

BNF_IMP_ESTRUT:

        If Not fSeJaExisteColuna("BNF_IMP_ESTRUT", "bieNroPosicao") Then
            mCmdAtualizacao = "Alterando BNF_IMP_ESTRUT"
            ' The added column is wrapped between mAP and mFP, and the table name is joined
            ' directly to mInc.
            mSql = "ALTER TABLE BNF_IMP_ESTRUT" & mInc & mAP
            mSql = mSql & "bieNroPosicao " & fTpDado(3, 0, False, 4)
            mSql = mSql & mFP
            With oStack
                .Push(2)
                GoTo ProximoCmdSql
            End With
        End If

FICHAFINANC_DETALHE_BENEF:
        ' Runs on every call while the column exists, redeclaring it through mAlt with type code
        ' 10 and size 100.
        If fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finCodigoIdentificacao") Then
            mCmdAtualizacao = "Alterando FICHAFINANC_DETALHE_BENEF"
            mSql = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & mAlt & mAP
            mSql = mSql & "finCodigoIdentificacao " & fTpDado(10, 100, False, 2)
            mSql = mSql & mFP
            With oStack
                .Push(3)
                GoTo ProximoCmdSql
            End With
        End If

FICHAFINANC_DETALHE_BENEF_CORE:


        If Not fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF_CORE", "finCodigoIdentificacao") Then
            mCmdAtualizacao = "Alterando FICHAFINANC_DETALHE_BENEF_CORE"
            mSql = "ALTER TABLE FICHAFINANC_DETALHE_BENEF_CORE " & mInc & mAP
            mSql = mSql & "finCodigoIdentificacao " & fTpDado(10, 100, False, 4)
            mSql = mSql & mFP
            With oStack
                .Push(4)
                GoTo ProximoCmdSql
            End With
        End If

SAU_EXAME_AUDIOMETRICO:

        If fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaMeatoscopia") Then
            mCmdAtualizacao = "Alterando SAU_EXAME_AUDIOMETRICO"
            mSql = "ALTER TABLE SAU_EXAME_AUDIOMETRICO" & mAlt & mAP
            mSql = mSql & "seaMeatoscopia " & fTpDado(10, 250, False, 2)
            mSql = mSql & mFP
            With oStack
                .Push(5)
                GoTo ProximoCmdSql
            End With
        End If

SAU_EXAME_AUDIOMETRICO_2:

        If Not fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaMeatoscopia1") Then
            mCmdAtualizacao = "Alterando SAU_EXAME_AUDIOMETRICO"
            mSql = "ALTER TABLE SAU_EXAME_AUDIOMETRICO" & mInc & mAP
            ' The last fTpDado argument follows one pattern across both packs: 0 inside CREATE
            ' TABLE, 2 for a column changed through mAlt, 3 for each added column but the last, 4
            ' for the last or only one.
            mSql = mSql & "seaMeatoscopia1 " & fTpDado(10, 250, False, 3)
            mSql = mSql & "seaDadosAdicionais1 " & fTpDado(10, 250, False, 3)
            mSql = mSql & "seaDadosAdicionais2 " & fTpDado(10, 250, False, 3)
            mSql = mSql & "seaDadosAdicionais3 " & fTpDado(10, 250, False, 4)
            mSql = mSql & mFP
            With oStack
                .Push(6)
                GoTo ProximoCmdSql
            End With
        End If

MEATOTOS:

        ' The CREATE runs whenever cadCodDetAssunto is not reported as a column of MEATOTOS, since
        ' this check tests a column, not the table.
        If Not fSeJaExisteColuna("MEATOTOS", "cadCodDetAssunto") Then

            mCmdAtualizacao = "Criando MEATOTOS"

            mSql = "CREATE " & mTableComplemento & " TABLE MEATOTOS ("
            mSql = mSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            mSql = mSql & "cadDenominacao " & fTpDado(10, 250, False, 0)
            mSql = mSql & "cadReserva " & fTpDado(10, 20, False, 0)

            mSql = mSql + "Constraint PK_MEATOTO "
            mSql = mSql + "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If

            With oStack
                .Push(7)
                GoTo ProximoCmdSql
            End With
        End If

INTEXAUD:


        If fSeJaExisteColuna("INTEXAUD", "cadDenominacao") Then
            mCmdAtualizacao = "Alterando INTEXAUD"
            mSql = "ALTER TABLE INTEXAUD" & mAlt & mAP
            mSql = mSql & "cadDenominacao " & fTpDado(10, 250, False, 2)
            mSql = mSql & mFP
            With oStack
                .Push(8)
                GoTo ProximoCmdSql
            End With
        End If

BNF_BENEFICIO_PLANO:

        ' Set before the check, so this label stays current even when the column already exists
        ' and nothing runs.
        mCmdAtualizacao = "Atualizando as tabelas de BNF_BENEFICIO_PLANO"

        If Not fSeJaExisteColuna("BNF_BENEFICIO_PLANO", "bnpUsaValorAdicional") Then
            mSql = "ALTER TABLE BNF_BENEFICIO_PLANO" & mInc & mAP
            mSql = mSql & "bnpUsaValorAdicional " & fTpDado(3, 0, False, 4)
            mSql = mSql & mFP
            With oStack
                .Push(9)
                GoTo ProximoCmdSql
            End With
        End If

BNF_PLANO_VALOR_TEMP:

        If Not fSeJaExisteTabela("BNF_PLANO_VALOR_TEMP") Then

            mCmdAtualizacao = "Criando BNF_PLANO_VALOR_TEMP"

            mSql = "CREATE " & mTableComplemento & " TABLE BNF_PLANO_VALOR_TEMP ("
            mSql = mSql & "bpvCodEmpresa " & fTpDado(10, 3, True, 0)
            mSql = mSql & "bpvCodBeneficio " & fTpDado(10, 8, True, 0)
            mSql = mSql & "bpvCodPlano " & fTpDado(10, 8, True, 0)
            mSql = mSql & "bpvTipoBeneficiario " & fTpDado(10, 2, True, 0)
            mSql = mSql & "bpvNroFaixa " & fTpDado(3, 0, True, 0)
            mSql = mSql & "bpvValor " & fTpDado(7, 0, False, 0)
            mSql = mSql & "bpvIdadeInicial " & fTpDado(3, 0, False, 0)
            mSql = mSql & "bpvIdadeLimite " & fTpDado(3, 0, False, 0)
            mSql = mSql & "bpvPercEmpresa " & fTpDado(7, 0, False, 0)
            mSql = mSql & "bpvNroPontos " & fTpDado(3, 0, False, 0)
            mSql = mSql & "bpvVlrFxEmpresa " & fTpDado(7, 0, False, 0)
            mSql = mSql & "bpvValorAntigo " & fTpDado(7, 0, False, 0)
            mSql = mSql & "bpvValorAdicional " & fTpDado(7, 0, False, 0)
            mSql = mSql & "bpvPercentual " & fTpDado(7, 0, False, 0)

            mSql = mSql + "Constraint PK_PLNVLRTMP "
            ' The key spans five columns, so rows repeat a company, benefit, plan and beneficiary
            ' type only with distinct bpvNroFaixa values.
            mSql = mSql + "Primary Key(bpvCodEmpresa, bpvCodBeneficio, bpvCodPlano, bpvTipoBeneficiario, bpvNroFaixa)"

            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If

            With oStack
                .Push(10)
                GoTo ProximoCmdSql
            End With
        End If

ESPMEDIC:

        If Not fSeJaExisteTabela("ESPMEDIC") Then

            mCmdAtualizacao = "Criando ESPMEDIC"

            mSql = "CREATE " & mTableComplemento & " TABLE ESPMEDIC ("
            mSql = mSql & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            mSql = mSql & "cadDenominacao " & fTpDado(10, 100, False, 0)
            mSql = mSql & "cadReserva " & fTpDado(10, 20, False, 0)

            mSql = mSql + "Constraint PK_ESPMEDIC "
            mSql = mSql + "Primary Key(cadCodDetAssunto)"

            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If

            With oStack
                .Push(11)
                GoTo ProximoCmdSql
            End With
        End If


' These packs are called directly rather than through the stack; a message one of them returns
' ends this pack. This point is reached from case 11 or by falling through when ESPMEDIC exists, and they
' run before the version row is written.
fSvcPack0754:
        fSvcPack27 = fSvcPack754()
        If fSvcPack27 <> "" Then GoTo ProximoFinal
fSvcPack0762:
        fSvcPack27 = fSvcPack762()
        If fSvcPack27 <> "" Then GoTo ProximoFinal
fSvcPack0745:
        fSvcPack27 = fSvcPack745()
        If fSvcPack27 <> "" Then GoTo ProximoFinal

DB_VERSAO:

        'ALTERACAO DA VERSAO 

        mCmdAtualizacao = "Alterando DB_VERSAO"

        ' Deleting first means a rerun leaves a single '7770SP27' row instead of adding another.
        mSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP27'"

        With oStack
            .Push(12)
            GoTo ProximoCmdSql
        End With

DB_VERSAO2:

        mSql = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted dd/mm/yyyy and then passed through CR_fFormatDataEdit with
        ' mClasseBD to get the literal for this database class.
        mSql = mSql & "'7770SP27'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        With oStack
            .Push(13)
            GoTo ProximoCmdSql
        End With

ProximoCmdSql:

        ' Single entry into the executor; every step arrives here with its number already on
        ' oStack.
        GoTo Atualizacao

SetandoVersao:

        ' Forced to 100 because the computed value stays below it when fewer than ten statements
        ' ran.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack27 = ""

ProximoFinal:

        oProg.CR_Termina()
        Exit Function

TrataErro:

        ' The message holds the error number and text, the current step label and the statement
        ' that was being run.
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf
        sTexto = sTexto & "Processo: " & mCmdAtualizacao & vbCrLf
        sTexto = sTexto & mSql
        ' Yes resumes at the statement after the failing one. After a failed Execute that is the
        ' next line of Atualizacao, so the step still counts and the stack still leads on. No
        ' returns the text and closes the window through ProximoFinal.
        If VB6Methods.MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack27 = sTexto
        Resume ProximoFinal


Atualizacao:

        ' Both calls receive the same mSql, with AtualizaPostgres first.
        AtualizaPostgres(mSql)
        mHdlADO.Execute(mSql)

        If mClasseBD = 0 Then
            ' Only class 0 does this. The table name is the text between the "CREATE … TABLE"
            ' prefix and the first "(". With prefix position p, prefix length L and parenthesis
            ' position q, Mid takes q-p-L characters from p+L, and Trim turns " ESPMEDIC " into
            ' "ESPMEDIC".
            iPosTabela = InStr(mSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosTabela Then
                iPosParentese = InStr(mSql, "(")
                mNomeTab = Trim(Mid(mSql, iPosTabela + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPosTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mNomeTab)
            End If
        End If

        iForca = iForca + 1

        ' Example: the fourth statement gives 4 * 10 = 40, and the twelfth gives 120, which is
        ' capped to 100.
        iPosTabela = oProg.CR_SetProgresso(mCmdAtualizacao, If(iForca * iStep > 100, 100, iForca * iStep))

        VB6Methods.DoEvents6()

        GoTo ProximoCmd

ProximoCmd:

        ' Reaching here without a pushed number raises error 3, so TrataErro reports it rather
        ' than the Select finding nothing.
        If oStack.Count = 0 Then Err.Raise(3)

        ' Case n jumps to the label of the step after step n. Case 11 leads into the directly
        ' called packs, and Case 13 ends with success.
        Select Case oStack.Pop()
            Case 1
                GoTo BNF_IMP_ESTRUT
            Case 2
                GoTo FICHAFINANC_DETALHE_BENEF
            Case 3
                GoTo FICHAFINANC_DETALHE_BENEF_CORE
            Case 4
                GoTo SAU_EXAME_AUDIOMETRICO
            Case 5
                GoTo SAU_EXAME_AUDIOMETRICO_2
            Case 6
                GoTo MEATOTOS
            Case 7
                GoTo INTEXAUD
            Case 8
                GoTo BNF_BENEFICIO_PLANO
            Case 9
                GoTo BNF_PLANO_VALOR_TEMP
            Case 10
                GoTo ESPMEDIC
            Case 11
                GoTo fSvcPack0754
            Case 12
                GoTo DB_VERSAO2
            Case 13
                GoTo SetandoVersao
        End Select

    End Function

    ''' <summary>
    ''' Same scheme as fSvcPack27 with a shorter list. Here fSvcPack754 and fSvcPack764 run only
    ''' after the version row is written, reached through Case 7.
    ''' </summary>
    Public Function fSvcPack28() As String

        ' *************************************************
        ' DESCRICAO: Serviço Pack corresponde a atualização 28
        ' *************************************************

        Dim mSql As String
        Dim mTabela As String
        Dim iForca As Short
        Dim iStep As Double
        Dim mNomeTab As String = ""
        Dim iPosTabela, iPosParentese As Short
        Dim mCmdAtualizacao As String
        Dim sTexto As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        Dim oStack As New Stack(Of Integer)
        On Error GoTo TrataErro

        mSql = ""
        mCmdAtualizacao = ""
        mTabela = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #28"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iStep = 10
        iForca = 0

        oProg.CR_SetProgresso("Verificação", iStep * 1)

        VB6Methods.DoEvents6()

        'VERIFICA SE HA NECESSIDADE DE DEFINICAO DE TABLESPACES
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mCmdAtualizacao = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack28 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'GRATIFICACAO

        If fSeJaExisteColuna("GRATIFICACAO", "gtfDenominacao") Then
            mCmdAtualizacao = "Alterando GRATIFICACAO"
            ' Runs on every call while gtfDenominacao exists, redeclaring it through mAlt with
            ' type code 10 and size 100; GRATIF_VALOR below does the same for gvlDenominacao.
            mSql = "ALTER TABLE GRATIFICACAO" & mAlt & mAP
            mSql = mSql & "gtfDenominacao " & fTpDado(10, 100, False, 2)
            mSql = mSql & mFP
            With oStack
                .Push(1)
                GoTo ProximoCmdSql
            End With
        End If

GRATIF_VALOR:

        If fSeJaExisteColuna("GRATIF_VALOR", "gvlDenominacao") Then
            mCmdAtualizacao = "Alterando GRATIF_VALOR"
            mSql = "ALTER TABLE GRATIF_VALOR" & mAlt & mAP
            mSql = mSql & "gvlDenominacao " & fTpDado(10, 100, False, 2)
            mSql = mSql & mFP
            With oStack
                .Push(2)
                GoTo ProximoCmdSql
            End With
        End If

RGL_HISTORICO_SINDICATO:

        If Not fSeJaExisteTabela("RGL_HISTORICO_SINDICATO") Then

            mCmdAtualizacao = "Criando RGL_HISTORICO_SINDICATO"

            mSql = "CREATE " & mTableComplemento & " TABLE RGL_HISTORICO_SINDICATO ("
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "DataAlteracao " & fTpDado(8, 0, True, 0)
            mSql = mSql & "CodSindicato " & fTpDado(10, 3, True, 0)
            mSql = mSql & "Observacao " & fTpDado(10, 250, False, 0)

            mSql = mSql + "Constraint PK_HIST_SINDICATO "
            ' Composite key of person, change date and union code, so one person can hold several
            ' rows that differ in date or union.
            mSql = mSql + "Primary Key(CodPessoa,DataAlteracao,CodSindicato)"

            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If

            With oStack
                .Push(3)
                GoTo ProximoCmdSql
            End With
        End If

SAU_CAD_RISCO:

        ' This update and the next one set the column to NULL in every row, once: a database that
        ' already holds this pack's version row keeps the values entered since.
        If fSeJaExisteMatricula("SELECT * FROM DB_VERSAO WHERE dbvVersao = '7770SP28'") Then GoTo DB_VERSAO
        ' With no WHERE clause, each run of this step touches every row of the table.
        mSql = "UPDATE SAU_CAD_RISCO SET "
        mSql = mSql + "srsCodAgenteInsPerPen = NULL"
        With oStack
            .Push(4)
            GoTo ProximoCmdSql
        End With

SAU_CAD_RISCO_2:

        mSql = "UPDATE SAU_CAD_RISCO SET "
        mSql = mSql + "srsCodAgenteAposEsp = NULL"
        With oStack
            .Push(5)
            GoTo ProximoCmdSql
        End With

DB_VERSAO:

        'ALTERACAO DA VERSAO 

        mCmdAtualizacao = "Alterando DB_VERSAO"

        ' This row is what the SAU_CAD_RISCO check looks for, so once it is written later runs
        ' skip the two NULL updates.
        mSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7770SP28'"

        With oStack
            .Push(6)
            GoTo ProximoCmdSql
        End With

DB_VERSAO2:
        mSql = "INSERT INTO DB_VERSAO VALUES("
        mSql = mSql & "'7770SP28'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"

        With oStack
            .Push(7)
            GoTo ProximoCmdSql
        End With

ProximoCmdSql:

        GoTo Atualizacao

' Reached from Case 7 after the version insert. A message from either pack is returned even though
' the version row already exists.
fSvcPack0754:
        fSvcPack28 = fSvcPack754()
        If fSvcPack28 <> "" Then GoTo ProximoFinal
fSvcPack0764:
        fSvcPack28 = fSvcPack764()
        If fSvcPack28 <> "" Then GoTo ProximoFinal

        ' Forced to 100 whatever count Atualizacao reached.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack28 = ""

ProximoFinal:

        oProg.CR_Termina()
        Exit Function

TrataErro:

        sTexto = "(" & Err.Number & ")-" & Err.Description & vbCrLf
        sTexto = sTexto & "Processo: " & mCmdAtualizacao & vbCrLf
        sTexto = sTexto & mSql
        If VB6Methods.MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack28 = sTexto
        Resume ProximoFinal


Atualizacao:

        AtualizaPostgres(mSql)
        mHdlADO.Execute(mSql)

        If mClasseBD = 0 Then
            iPosTabela = InStr(mSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosTabela Then
                iPosParentese = InStr(mSql, "(")
                mNomeTab = Trim(Mid(mSql, iPosTabela + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPosTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mNomeTab)
            End If
        End If

        iForca = iForca + 1

        iPosTabela = oProg.CR_SetProgresso(mCmdAtualizacao, If(iForca * iStep > 100, 100, iForca * iStep))

        VB6Methods.DoEvents6()

        GoTo ProximoCmd

ProximoCmd:

        If oStack.Count = 0 Then Err.Raise(3)

        ' Case 3 leads to the version check rather than straight to the updates, and Case 7 leaves
        ' the executor for the directly called packs.
        Select Case oStack.Pop()
            Case 1
                GoTo GRATIF_VALOR
            Case 2
                GoTo RGL_HISTORICO_SINDICATO
            Case 3
                GoTo SAU_CAD_RISCO
            Case 4
                GoTo SAU_CAD_RISCO_2
            Case 5
                GoTo DB_VERSAO
            Case 6
                GoTo DB_VERSAO2
            Case 7
                GoTo fSvcPack0754
        End Select

    End Function

End Module
