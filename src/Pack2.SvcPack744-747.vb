' Schema upgrade steps 744 to 747: each function checks the database for a table or column, and
' for each one missing it builds a CREATE TABLE or ALTER TABLE statement in mTabela. It then runs
' the statement through mHdlADO, advances the oProg progress window and moves on to the next
' check. All four share one control pattern: a step pushes a code onto mPilhaRetorno and jumps to
' ExecutaComandosSQL, which executes the statement and pops the code to pick the label of the next
' check. A run returns an empty string after Finalizacao, or the error or tablespace message when
' it stops early, and oProg.CR_Termina is called on each of those exits. The checks make a second
' run skip work already done, apart from the DIRF_OCORR step in 744.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports CRLibFAD80
Imports VBLibrary.VB6Methods


Partial Module Pack2
	
	''' <summary>
	''' Runs up to five DDL steps in a fixed order: it creates FICHAFINANC_DETALHE_BENEF_CORE, adds
	''' three columns to FICHAFINANC_DETALHE_BENEF, creates DIRF_DETALHE, adds drfVrPgAdv to
	''' DIRF_RRA and changes dfoOcorrencia on DIRF_OCORR. Each step is checked on its own, so a run
	''' that stopped partway redoes only what is still missing.
	''' </summary>
	Public Function fSvcPack744() As String
		' Holds the code of the step that jumped to ExecutaComandosSQL. The code is popped there
		' to choose the label where checking resumes, so each pushed value must have a matching
		' Case.
		Dim mPilhaRetorno As Stack(Of Int32) = New Stack(Of Int32)
		' Any runtime error goes to ErrorHandler, including a failed Execute and the error 3
		' raised below, and there the user chooses whether to go on or abort.
		On Error GoTo ErrorHandler
		
		Dim mNomeTabela As String = ""
		
		Dim n, mPosTabela As Short
		Dim mTabela As String = ""
		Dim mTitulo As String = ""
		Dim TextoErro As String = ""
		Dim mAtualiza As Short
		Dim mPercAtualiza As Double
		Dim mInc As String = ""
		Dim mAP As String = ""
		Dim mFP As String = ""
		Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 744"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
		' Each executed statement adds 20 to the bar, and the check phase also starts at 20. The
		' divisor 5 equals the number of steps, so adding a step means changing it and adding a
		' Case for the new code.
		mPercAtualiza = 100 / 5
		mAtualiza = 0
		oProg.CR_SetProgresso("Verificação", CShort(mPercAtualiza * 1))
		DoEvents6()
		
		' The tablespace names are requested only when mClasseBD is 1, the only case whose CREATE
		' statements use them. If gfTSStatus is False after the modal dialog, no DDL runs and the
		' message is returned.
		If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
			mTitulo = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				fSvcPack744 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		' Fills the ALTER fragments used below: mInc or mAlt follow the table name,
		' mAP comes next, and mFP closes the statement.
		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Columns are joined with no separator here, so the text that keeps one definition apart
        ' from the next comes from fTpDado, and the constraint clause follows the last column
        ' directly. The columns passed True as the third argument are exactly the primary-key
        ' columns.
        If Not fSeJaExisteTabela("FICHAFINANC_DETALHE_BENEF_CORE") Then
            mTitulo = "Criando FICHAFINANC_DETALHE_BENEF_CORE"
            mTabela = "CREATE " & mTableComplemento & " TABLE FICHAFINANC_DETALHE_BENEF_CORE ("
            mTabela = mTabela & "finCodPessoa " & fTpDado(4, 0, True, 0)
            mTabela = mTabela & "finNroDependente " & fTpDado(3, 0, True, 0)
            mTabela = mTabela & "finTipoFolha " & fTpDado(10, 4, True, 0)
            mTabela = mTabela & "finTipoFolhaSecund " & fTpDado(10, 4, True, 0)
            mTabela = mTabela & "finDataCompet " & fTpDado(4, 0, True, 0)
            mTabela = mTabela & "finDtInicVigencia " & fTpDado(8, 0, True, 0)
            mTabela = mTabela & "finCaracFolha " & fTpDado(3, 0, True, 0)
            mTabela = mTabela & "finCodigoRubrica " & fTpDado(3, 0, True, 0)
            mTabela = mTabela & "finTpEvento " & fTpDado(3, 0, True, 0)
            mTabela = mTabela & "finNroSeq " & fTpDado(3, 0, True, 0)
            mTabela = mTabela & "finTpInscrPrest " & fTpDado(3, 0, False, 0)
            mTabela = mTabela & "finNrInscrPrest " & fTpDado(10, 20, False, 0)
            mTabela = mTabela & "finNomePrest " & fTpDado(10, 80, False, 0)
            mTabela = mTabela & "finVlrReembAnoAtu " & fTpDado(7, 0, False, 0)
            mTabela = mTabela & "finVlrReembAnoAnt " & fTpDado(7, 0, False, 0)
            mTabela = mTabela & "finVlrCoParticipacao " & fTpDado(7, 0, False, 0)
            mTabela = mTabela & "Constraint PK_FFDETBENCORE "
            mTabela = mTabela & "Primary Key(finCodPessoa,finNroDependente,finDataCompet,finTipoFolha,finTipoFolhaSecund,finDtInicVigencia,finCaracFolha,finCodigoRubrica,finTpEvento,finNroSeq)"
            ' With mClasseBD 1, the primary-key index and the table are placed in the tablespaces
            ' chosen above; otherwise only the column list is closed.
            If mClasseBD = 1 Then
                mTabela = mTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                mTabela = mTabela & ") TABLESPACE " & gsTSDADOS
            Else
                mTabela = mTabela & ")"
            End If
            ' Code 1 resumes at label 40, the FICHAFINANC_DETALHE_BENEF check, once the statement
            ' has run.
            mPilhaRetorno.Push(1)
            GoTo ExecutaComandosSQL
        End If
40: 
		' Only finVlrReembAnoAtu is tested, yet all three columns are added by one statement, so
		' the presence of that first column decides the whole step.
		If Not fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finVlrReembAnoAtu") Then
			mTitulo = "Alterando FICHAFINANC_DETALHE_BENEF"
			mTabela = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & mInc & mAP
			mTabela = mTabela & "finVlrReembAnoAtu " & fTpDado(7, 0, False, 3)
			mTabela = mTabela & "finVlrReembAnoAnt " & fTpDado(7, 0, False, 3)
			mTabela = mTabela & "finVlrCoParticipacao " & fTpDado(7, 0, False, 4)
			mTabela = mTabela & mFP
            mPilhaRetorno.Push(2)
            GoTo ExecutaComandosSQL
        End If
50: 
		' Built like the first CREATE; the seven columns passed True form PK_DIRFDET.
		If Not fSeJaExisteTabela("DIRF_DETALHE") Then
			mTitulo = "Criando DIRF_DETALHE"
			mTabela = "CREATE " & mTableComplemento & " TABLE DIRF_DETALHE ("
			mTabela = mTabela & "drfCodEmpresa " & fTpDado(10, 3, True, 0)
			mTabela = mTabela & "drfNroFilial " & fTpDado(3, 0, True, 0)
			mTabela = mTabela & "drfCodRetencao " & fTpDado(10, 10, True, 0)
			mTabela = mTabela & "drfTipoPessoa " & fTpDado(3, 0, False, 0)
			mTabela = mTabela & "drfIdentificacao " & fTpDado(10, 14, True, 0)
			mTabela = mTabela & "drfCodPessoa " & fTpDado(4, 0, False, 0)
			mTabela = mTabela & "drfNroMatrExterno " & fTpDado(4, 0, False, 0)
			mTabela = mTabela & "drfNomeBenef " & fTpDado(10, 70, False, 0)
			mTabela = mTabela & "drfTpDet " & fTpDado(3, 0, True, 0)
			mTabela = mTabela & "drfNrRRA " & fTpDado(3, 0, True, 0)
			mTabela = mTabela & "drfNrOcr " & fTpDado(3, 0, True, 0)
			mTabela = mTabela & "drfDepCPF " & fTpDado(10, 20, False, 0)
            mTabela = mTabela & "drfDepDtNascto " & fTpDado(8, 0, False, 0)
            mTabela = mTabela & "drfDepNome " & fTpDado(10, 80, False, 0)
            mTabela = mTabela & "drfDepRelacao " & fTpDado(10, 2, False, 0)
            ' drfRTPA01 to drfRTPA14 are fourteen optional columns built alike, and none of them
            ' is part of the key.
            mTabela = mTabela & "drfRTPA01 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA02 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA03 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA04 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA05 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA06 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA07 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA08 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA09 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA10 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA11 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA12 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA13 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "drfRTPA14 " & fTpDado(7, 0, False, 0)
			mTabela = mTabela & "Constraint PK_DIRFDET "
			mTabela = mTabela & "Primary Key(drfCodEmpresa, drfNroFilial, drfCodRetencao, drfIdentificacao, drfTpDet,drfNrRRA,drfNrOcr)"
			If mClasseBD = 1 Then
				mTabela = mTabela & " USING INDEX TABLESPACE " & gsTSINDEX
				mTabela = mTabela & ") TABLESPACE " & gsTSDADOS
			Else
				mTabela = mTabela & ")"
			End If
            mPilhaRetorno.Push(3)
            GoTo ExecutaComandosSQL
        End If
60: 
		If Not fSeJaExisteColuna("DIRF_RRA", "drfVrPgAdv") Then
			mTitulo = "Alterando DIRF_RRA"
			mTabela = "ALTER TABLE DIRF_RRA" & mInc & mAP
			mTabela = mTabela & "drfVrPgAdv " & fTpDado(7, 0, False, 4)
			mTabela = mTabela & mFP
            ' Code 4 resumes at label 70, the last check.
            mPilhaRetorno.Push(4)
            GoTo ExecutaComandosSQL
        End If
70: 
		' Unlike the other steps, this one runs when the column already exists and uses
		' mAlt instead of mInc, so it acts on the existing column and repeats on
		' every run. As the last step it falls straight into ExecutaComandosSQL without a GoTo;
		' otherwise the upgrade ends.
		If fSeJaExisteColuna("DIRF_OCORR", "dfoOcorrencia") Then
			mTitulo = "Alterando DIRF_OCORR"
			mTabela = "ALTER TABLE DIRF_OCORR" & mAlt & mAP
			mTabela = mTabela & "dfoOcorrencia " & fTpDado(10, 100, False, 2)
			mTabela = mTabela & mFP
            ' Code 5 sends ExecutaComandosSQL straight to Finalizacao after this statement.
            mPilhaRetorno.Push(5)
        Else
            GoTo Finalizacao
        End If
' Shared execution block reached by every step that has a statement to run; it returns to the
' checks through the popped code.
ExecutaComandosSQL: 
		
		Call AtualizaPostgres(mTabela)
		' If Execute fails and the user answers Yes, Resume Next continues on the following line.
		' The step is then counted in the progress and its code is still popped, so the run goes
		' on with the next check.
		mHdlADO.Execute(mTabela)
		
		'COLOCA EM STRING NULA
		If mClasseBD = 0 Then
			' Only CREATE statements match, so new tables reach sSetPermiteStrNula and ALTER steps
			' never do. The text passed starts right after the CREATE prefix, whatever its
			' length.
			n = InStr(mTabela, "CREATE " & mTableComplemento & " TABLE")
			If n Then
				mPosTabela = InStr(mTabela, "(")
				' For a statement starting "CREATE … TABLE DIRF_DETALHE (", n is 1, the length
				' passed to Mid stops just before the first "(", and Trim drops the spaces on
				' either side, which leaves DIRF_DETALHE. The first "(" is always the one after
				' the table name, because none of these table names contains one.
				mNomeTabela = Trim(Mid(mTabela, n + Len("CREATE " & mTableComplemento & " TABLE"), mPosTabela - n - Len("CREATE " & mTableComplemento & " TABLE")))
				Call sSetPermiteStrNula(mNomeTabela)
			End If
		End If
		
		mAtualiza = mAtualiza + 1
		
		' Progress is mAtualiza * mPercAtualiza (100 / 5). For example, it is 20 after the first
		' statement and 60 after the third.
		n = oProg.CR_SetProgresso(mTitulo, CShort(mAtualiza * mPercAtualiza))
		DoEvents6()
		
		' Every path into this block pushes a code first, so an empty stack means control arrived
		' some other way; raising error 3 turns that into a failure handled by ErrorHandler.
		If mPilhaRetorno.Count = 0 Then
			Err.Raise(3)
		End If
		' Each target label is the check just after the step that pushed the code, so steps run in
		' order and each runs at most once per call.
		Select Case mPilhaRetorno.Pop()
			Case 1
				GoTo 40
			Case 2
				GoTo 50
			Case 3
				GoTo 60
			Case 4
				GoTo 70
			Case 5
				GoTo Finalizacao
		End Select
		Exit Function
ErrorHandler: 
		' The message carries the error number and text, the title of the current step and the
		' last statement built. mTabela can still hold the previous step's statement when the
		' error came from a check before a new statement was built.
		TextoErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTitulo & vbNewLine & mTabela
		' Yes resumes right after the failing statement. No stores the message as the result and
		' leaves through Termina, bypassing Finalizacao.
		If MsgBox6(TextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
		fSvcPack744 = TextoErro
        Resume Termina
' Reached when the last check finds nothing to do or when the last step's code is popped. The
' empty return marks completion, as opposed to the message returned on abort.
Finalizacao: 
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack744 = ""
Termina:
		' Runs on both the completion path and the abort path, so the progress window is closed
		' either way.
		oProg.CR_Termina()
	End Function

	''' <summary>
	''' Single step: creates WEB_RUBRICA with a two-column key when it is missing, and otherwise
	''' goes straight to Finalizacao.
	''' </summary>
	Public Function fSvcPack745() As String
		Dim mPilhaRetorno As Stack(Of Int32) = New Stack(Of Int32)
		On Error GoTo ErrorHandler
		
		Dim mNomeTabela As String = ""
		
		Dim n, mPosTabela As Short
		Dim mTabela As String = ""
		Dim mTitulo As String = ""
		Dim TextoErro As String = ""
		Dim mAtualiza As Short
		Dim mPercAtualiza As Double
		Dim mInc As String = ""
		Dim mAP As String = ""
		Dim mFP As String = ""
		Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 745"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
		' With one step the divisor is 1, so the bar shows 100 both for the check phase and after
		' the statement.
		mPercAtualiza = 100
		mAtualiza = 0
		oProg.CR_SetProgresso("Verificação", CShort(mPercAtualiza * 1))
		DoEvents6()
		
		If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
			mTitulo = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				fSvcPack745 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

		' The title is set before the check, so a failure inside fSeJaExisteTabela is also
		' reported under this step.
		mTitulo = "Criando WEB_RUBRICA"

		If Not fSeJaExisteTabela("WEB_RUBRICA") Then
			mTabela = "CREATE " & mTableComplemento & " TABLE WEB_RUBRICA ("
			mTabela = mTabela & "wruCodEmpresa " & fTpDado(10, 3, True, 0)
			mTabela = mTabela & "wruCodRubrica " & fTpDado(4, 0, True, 0)
			mTabela = mTabela & "CONSTRAINT PK_WRUB "
			mTabela = mTabela & "Primary Key(wruCodEmpresa, wruCodRubrica)"
			If mClasseBD = 1 Then
				mTabela = mTabela & " USING INDEX TABLESPACE " & gsTSINDEX
				mTabela = mTabela & ") TABLESPACE " & gsTSDADOS
			Else
				mTabela = mTabela & ")"
			End If
            mPilhaRetorno.Push(1)
            ' Code 1 returns to label 20, which ends the run through Finalizacao.
            GoTo ExecutaComandosSQL
        End If
20: 
		' Without this jump, the code would fall into ExecutaComandosSQL with an empty statement
		' and an empty stack.
		GoTo Finalizacao

ExecutaComandosSQL: 
		
		Call AtualizaPostgres(mTabela)
        mHdlADO.Execute(mTabela)

        'COLOCA EM STRING NULA
        If mClasseBD = 0 Then
            n = InStr(mTabela, "CREATE " & mTableComplemento & " TABLE")
            If n Then
                mPosTabela = InStr(mTabela, "(")
                mNomeTabela = Trim(Mid(mTabela, n + Len("CREATE " & mTableComplemento & " TABLE"), mPosTabela - n - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mAtualiza = mAtualiza + 1

        n = oProg.CR_SetProgresso(mTitulo, CShort(mAtualiza * mPercAtualiza))
        DoEvents6()

        If mPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case mPilhaRetorno.Pop()
            Case 1
                GoTo 20
        End Select
        Exit Function
ErrorHandler:
        TextoErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTitulo & vbNewLine & mTabela
        If MsgBox6(TextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack745 = TextoErro
        Resume Termina
Finalizacao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack745 = ""
Termina:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Adds a DocAnexo column, built with the same fTpDado arguments, to WEB_PESSOA_ENDERECO,
    ''' WEB_PESSOA_DADO, CRL_FORMACAO_ESCOLAR and CRL_CURSO. Each table is checked separately, so a
    ''' partial earlier run only redoes the tables still lacking the column.
    ''' </summary>
    Public Function fSvcPack746() As String
        Dim mPilhaRetorno As Stack(Of Int32) = New Stack(Of Int32)
        On Error GoTo ErrorHandler

        Dim mNomeTabela As String = ""

        Dim n, mPosTabela As Short
        Dim mTabela As String = ""
        Dim mTitulo As String = ""
        Dim TextoErro As String = ""
        Dim mAtualiza As Short
        Dim mPercAtualiza As Double
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 746"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Four steps at 25 each, and progress counts only statements that run. For example, if
        ' only CRL_CURSO lacks its column, the bar reads 25 in the check phase, 25 after that one
        ' statement and 100 at Finalizacao.
        mPercAtualiza = 100 / 4
        mAtualiza = 0
        oProg.CR_SetProgresso("Verificação", CShort(mPercAtualiza * 1))
        DoEvents6()

        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            mTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack746 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        If Not fSeJaExisteColuna("WEB_PESSOA_ENDERECO", "wpeDocAnexo") Then
            mTitulo = "Alterando WEB_PESSOA_ENDERECO"
            mTabela = "ALTER TABLE WEB_PESSOA_ENDERECO" & mInc & mAP
            mTabela = mTabela & "wpeDocAnexo " & fTpDado(10, 250, False, 2)
            mTabela = mTabela & mFP
            mPilhaRetorno.Push(1)
            GoTo ExecutaComandosSQL
        End If
20:
        If Not fSeJaExisteColuna("WEB_PESSOA_DADO", "wpdDocAnexo") Then
            mTitulo = "Alterando WEB_PESSOA_DADO"
            mTabela = "ALTER TABLE WEB_PESSOA_DADO" & mInc & mAP
            mTabela = mTabela & "wpdDocAnexo " & fTpDado(10, 250, False, 2)
            mTabela = mTabela & mFP
            mPilhaRetorno.Push(2)
            GoTo ExecutaComandosSQL
        End If
40:
        If Not fSeJaExisteColuna("CRL_FORMACAO_ESCOLAR", "cfeDocAnexo") Then
            mTitulo = "Alterando CRL_FORMACAO_ESCOLAR"
            mTabela = "ALTER TABLE CRL_FORMACAO_ESCOLAR" & mInc & mAP
            mTabela = mTabela & "cfeDocAnexo " & fTpDado(10, 250, False, 2)
            mTabela = mTabela & mFP
            mPilhaRetorno.Push(3)
            GoTo ExecutaComandosSQL
        End If
50:
        ' The last step falls into ExecutaComandosSQL without a GoTo, and when the column already
        ' exists the run ends here.
        If Not fSeJaExisteColuna("CRL_CURSO", "curDocAnexo") Then
            mTitulo = "Alterando CRL_CURSO"
            mTabela = "ALTER TABLE CRL_CURSO" & mInc & mAP
            mTabela = mTabela & "curDocAnexo " & fTpDado(10, 250, False, 2)
            mTabela = mTabela & mFP
            mPilhaRetorno.Push(4)
        Else
            GoTo Finalizacao
        End If

ExecutaComandosSQL:

        Call AtualizaPostgres(mTabela)
        mHdlADO.Execute(mTabela)
        'COLOCA EM STRING NULA
        If mClasseBD = 0 Then
            n = InStr(mTabela, "CREATE " & mTableComplemento & " TABLE")
            If n Then
                mPosTabela = InStr(mTabela, "(")
                mNomeTabela = Trim(Mid(mTabela, n + Len("CREATE " & mTableComplemento & " TABLE"), mPosTabela - n - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mAtualiza = mAtualiza + 1

        n = oProg.CR_SetProgresso(mTitulo, CShort(mAtualiza * mPercAtualiza))
        DoEvents6()

        If mPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case mPilhaRetorno.Pop()
            Case 1
                GoTo 20
            Case 2
                GoTo 40
            Case 3
                GoTo 50
            Case 4
                GoTo Finalizacao
        End Select
        Exit Function
ErrorHandler:
        TextoErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTitulo & vbNewLine & mTabela
        ' Answering Yes after a failed ALTER still reaches the pop, so the next table's check
        ' runs; answering No returns the message and leaves the remaining tables unchecked.
        If MsgBox6(TextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack746 = TextoErro
        Resume Termina
Finalizacao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack746 = ""
Termina:
        oProg.CR_Termina()
    End Function

	''' <summary>
	''' Adds depDtCasamento, depDtTutela and depDtAdocao to DEPENDENTE in one ALTER statement when
	''' depDtCasamento is missing; the other two columns are not tested.
	''' </summary>
	Public Function fSvcPack747() As String
		Dim mPilhaRetorno As Stack(Of Int32) = New Stack(Of Int32)
		On Error GoTo ErrorHandler
		
		Dim mNomeTabela As String = ""
		
		Dim n, mPosTabela As Short
		Dim mTabela As String = ""
		Dim mTitulo As String = ""
		Dim TextoErro As String = ""
		Dim mAtualiza As Short
		Dim mPercAtualiza As Double
		Dim mInc As String = ""
		Dim mAP As String = ""
		Dim mFP As String = ""
		Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 747"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
		mPercAtualiza = 100
		mAtualiza = 0
		oProg.CR_SetProgresso("Verificação", CShort(mPercAtualiza * 1))
		DoEvents6()
		
		If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
			mTitulo = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			
			If Not gfTSStatus Then
				fSvcPack747 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

		Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

		If Not fSeJaExisteColuna("DEPENDENTE", "depDtCasamento") Then
			mTitulo = "Alterando DEPENDENTE"
			mTabela = "ALTER TABLE DEPENDENTE" & mInc & mAP
			mTabela = mTabela & "depDtCasamento " & fTpDado(8, 0, False, 3)
			mTabela = mTabela & "depDtTutela " & fTpDado(8, 0, False, 3)
			mTabela = mTabela & "depDtAdocao " & fTpDado(8, 0, False, 4)
			mTabela = mTabela & mFP
            mPilhaRetorno.Push(1)
            GoTo ExecutaComandosSQL
        End If
20: 
        ' Both the path after the statement and the path where the column exists end here, so
        ' ExecutaComandosSQL is reached only through the GoTo above.
        GoTo Finalizacao

ExecutaComandosSQL: 
		
		Call AtualizaPostgres(mTabela)
        mHdlADO.Execute(mTabela)

        'COLOCA EM STRING NULA
        If mClasseBD = 0 Then
            n = InStr(mTabela, "CREATE " & mTableComplemento & " TABLE")
            If n Then
                mPosTabela = InStr(mTabela, "(")
                mNomeTabela = Trim(Mid(mTabela, n + Len("CREATE " & mTableComplemento & " TABLE"), mPosTabela - n - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mAtualiza = mAtualiza + 1

        n = oProg.CR_SetProgresso(mTitulo, CShort(mAtualiza * mPercAtualiza))
        DoEvents6()

        If mPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case mPilhaRetorno.Pop()
            Case 1
                GoTo 20
        End Select
        Exit Function
ErrorHandler:
		TextoErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & mTitulo & vbNewLine & mTabela
		' With a single step, answering Yes after a failed ALTER leads to the pop, label 20 and
		' Finalizacao, so the function then returns an empty string even though the statement did
		' not run.
		If MsgBox6(TextoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
		fSvcPack747 = TextoErro
        Resume Termina
Finalizacao:
		oProg.CR_SetProgresso("Setando Versão", 100)
		fSvcPack747 = ""
Termina:
		oProg.CR_Termina()
	End Function

    
End Module
