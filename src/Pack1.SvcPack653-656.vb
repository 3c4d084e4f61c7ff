' Brings the database schema up to levels 653 through 656, with one function per level that the
' caller runs in turn. Each function checks whether a table or column already exists and builds a
' CREATE, ALTER or DROP statement only for what is missing or must be replaced. It then jumps to a
' shared Update block that runs the statement and moves the progress window forward. A Stack of
' integer markers acts as a return address, so Update knows which check to go back to. Each
' function returns an empty string on success, or a message when the user stops after an error or
' the tablespaces are not given.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Module Pack1

	''' <summary>
	''' Adds IdJobId to CES_CARGO, creates CES_JOBID, and adds pesGpid and pesSapid to PESSOA_PESS.
	''' Each of the three steps runs only when its object is missing.
	''' </summary>
	Public Function fSvcPack653() As String

      On Error GoTo ERRO
		Dim mSQL As String = ""
		Dim mFase As String = ""
		Dim mNomeTabela As String = ""
		Dim mAux As Short
		Dim mInd As Short
        Dim mMens As String = ""
      Dim mTotalProgresso As Double
      Dim mProgresso As Short
      Dim mAP As String = ""
      Dim mFP As String = ""
      Dim mInc As String = ""
      Dim mAlt As String = ""
      ' Holds the marker of the step that jumped to Update, so the Select Case at the end of
      ' Update can jump back to the following check.
      Dim oPilha As New Stack(Of Int32)

      ' Sets up the progress window so that the user cannot interrupt it while the schema changes
      ' run.
      With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 653"
            .CR_iTituloProcesso = "Atualizando tabelas..."
      End With
      mTotalProgresso = 100 / 3
      mProgresso = 0
      oProg.CR_SetProgresso("Verificação", mTotalProgresso * 1)
      VB6Methods.DoEvents6()
		
		' When either tablespace name is blank under class 1, the SPTablespace form is shown
		' modally to ask for it. If it reports failure, the function returns before any statement
		' runs, and calls CR_Termina itself because Finaliza is not reached on this path.
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			mFase = "Solicitação Tablespaces"
			SPTablespace.Show(1, Nothing)
			If gfTSStatus = False Then
				fSvcPack653 = "Tablespaces não informadas!"
				oProg.CR_Termina()
				Exit Function
			End If
		End If

      ' Fills the fragments that wrap the column list of each ALTER TABLE below: mInc and mAP come
      ' after the table name, and mFP closes the list.
      InicializaVariaveis(mAlt, mInc, mAP, mFP)

      If (fSeJaExisteColuna("CES_CARGO", "IdJobId") = False) Then
          mFase = "Alterando CES_CARGO"
          mSQL = "ALTER TABLE CES_CARGO" & mInc & mAP
          ' No separator is added between column definitions, so whatever separator a column needs
          ' must come back inside fTpDado's result.
          mSQL = mSQL & "IdJobId " & fTpDado(3, 0, False, 4)
          mSQL = mSQL & mFP
          ' Marker 1 tells Update to come back to Init01. Pushing happens before the jump, so the
          ' marker is on the stack when Update pops it.
          oPilha.Push(1)
          GoTo Update
      End If

' Reached in two ways: by falling through when CES_CARGO already has the column, or by popping
' marker 1 after the ALTER has run.
Init01:
      If fSeJaExisteTabela("CES_JOBID") = False Then
          mFase = "Criando CES_JOBID"
          mSQL = "CREATE " & mTableComplemento & " TABLE CES_JOBID ("
          mSQL = mSQL & "CodigoJobId " & fTpDado(4, 0, True, 0)
          mSQL = mSQL & "Denominacao " & fTpDado(10, 70, False, 0)
          mSQL = mSQL & "ExtraHourControl " & fTpDado(3, 0, False, 0)
          mSQL = mSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Descricao3 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Descricao4 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Descricao5 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Descricao6 " & fTpDado(10, 250, False, 0)
          mSQL = mSQL & "Constraint " & "PK_JOBID "
          mSQL = mSQL & "Primary Key(CodigoJobId)"
          ' Under class 1, tablespace clauses place the primary-key index and the table data. The
          ' closing parenthesis of the column list goes before the data tablespace clause.
          If mClasseBD = 1 Then
              mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
              mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
          Else
              mSQL = mSQL & ")"
          End If
          oPilha.Push(2)
          GoTo Update
      End If

Init02:
      ' Only pesGpid is checked. If it exists, pesSapid is not checked, and neither column is
      ' added.
      If (fSeJaExisteColuna("PESSOA_PESS", "pesGpid") = False) Then
          mFase = "Alterando PESSOA_PESS"
          mSQL = "ALTER TABLE PESSOA_PESS" & mInc & mAP
          mSQL = mSQL & "pesGpid " & fTpDado(10, 50, False, 3)
          mSQL = mSQL & "pesSapid " & fTpDado(10, 50, False, 4)
          mSQL = mSQL & mFP
          oPilha.Push(3)
      Else
          ' The last check found nothing to do, so Update is skipped and the function goes
          ' straight to the finish.
          GoTo FimProcesso
      End If

      GoTo Update

' Reached by popping marker 3 after Update, or directly when the last object already exists.
FimProcesso:
        'Sempre Setar próxima versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack653 = ""

' Shared by success and by the user declining to continue, so the progress window is closed on
' both paths.
Finaliza:
        oProg.CR_Termina()

        Exit Function

ERRO:
        mMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & mFase & vbCrLf & _
            mSQL
        ' Resume Next continues at the statement after the failing one. For a failed Execute, that
        ' is the nulls check, so progress still advances and the stack still pops, and the next
        ' step runs. Answering No returns the message through Finaliza, so CR_Termina still
        ' runs.
        If VB6Methods.MsgBox6(mMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            ' A non-empty return value carries the error number, the step name and the failing
            ' SQL.
            fSvcPack653 = mMens
            Resume Finaliza
        End If

' Works like a subroutine. Every step sets mSQL and mFase, pushes one marker, and jumps here; the
' marker at the end chooses where to go back to.
Update:
      'Controle a partir daqui

      AtualizaPostgres(mSQL)
      mHdlADO.Execute(mSQL)
      ' Only class 0 runs the null adjustment, and only for CREATE statements. For ALTER and DROP
      ' statements, InStr returns 0 and the block is skipped.
      If (mClasseBD = 0) Then
          'colocando nulos
          mAux = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
          If (mAux <> 0) Then
              ' The first "(" is the one that opens the column list, as long as the table name and
              ' mTableComplemento contain none. For example, with a 20-character prefix starting
              ' at 1 and "(" at 32, Mid takes 11 characters from position 21, giving " CES_JOBID
              ' ", which Trim turns into CES_JOBID.
              mInd = InStr(mSQL, "(")
              ' The start is taken from the length of the CREATE prefix, so the slice begins right
              ' after it whatever mTableComplemento holds.
              ' mAux and mInd are Short, so a statement longer than 32767 characters would
              ' overflow them.
              mNomeTabela = Trim(Mid(mSQL, mAux + Len("CREATE " & mTableComplemento & " TABLE"), mInd - mAux - Len("CREATE " & mTableComplemento & " TABLE")))
              sSetPermiteStrNula(mNomeTabela)
          End If
      End If

      mProgresso = mProgresso + 1
      ' The value grows by a third per executed step: about 33, 67 and 100 after three steps.
      ' Skipped steps add nothing.
      mAux = oProg.CR_SetProgresso(mFase, mProgresso * mTotalProgresso)
      VB6Methods.DoEvents6()


      ' Every step pushes exactly one marker before it jumps here, so one entry is waiting at this
      ' point. An empty stack means Update was reached some other way, and the raised error sends
      ' that case to the handler.
      If (oPilha.Count = 0) Then
          Err.Raise(3)
      End If

      ' Marker 1 leads to Init01, marker 2 to Init02, and marker 3 to the finish. The order of the
      ' pushes therefore sets the order of the steps.
      Select Case oPilha.Pop
          Case 1
             GoTo Init01
          Case 2
             GoTo Init02
          Case 3
             GoTo FimProcesso
      End Select

	End Function

   ''' <summary>
   ''' Replaces RUBRICA_VINC_BENEFS with a new layout and creates CST_VISAVALE_REL when that table
   ''' is missing. Error handling and progress work the same way as in fSvcPack653.
   ''' </summary>
   Function fSvcPack654() As String

      On Error GoTo ERRO
        Dim mSQL As String = ""
        Dim mFase As String = ""
        Dim mNomeTabela As String = ""
        Dim mAux As Short
        Dim mInd As Short
        Dim mMens As String = ""
        Dim mTotalProgresso As Double
        Dim mProgresso As Short
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim oPilha As New Stack(Of Int32)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 654"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mTotalProgresso = 100 / 3
        mProgresso = 0
        oProg.CR_SetProgresso("Verificação", mTotalProgresso * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mFase = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack654 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' If the table exists, it is dropped first, so any rows in it are discarded. The step at
        ' init01 then creates it again with the composite key defined below.
        If (fSeJaExisteTabela("RUBRICA_VINC_BENEFS")) Then
            mFase = "Removendo RUBRICA_VINC_BENEFS"
            mSQL = "DROP TABLE RUBRICA_VINC_BENEFS"
            oPilha.Push(1)
            GoTo Update
        End If

init01:
        ' After a successful drop this check finds the table gone, so the table is always
        ' recreated. If the drop failed and the user chose to continue, the table still exists, so
        ' creation is skipped and control falls into init02.
        If (fSeJaExisteTabela("RUBRICA_VINC_BENEFS") = False) Then
            mFase = "Criando RUBRICA_VINC_BENEFS"
            mSQL = "CREATE " & mTableComplemento & " TABLE RUBRICA_VINC_BENEFS ("
            mSQL = mSQL & "rvbCodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "rvbCodBeneficio " & fTpDado(10, 5, True, 0)
            mSQL = mSQL & "rvbCodRubrica " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "Constraint " & "RVINCBEN "
            mSQL = mSQL & "Primary Key(rvbCodEmpresa, rvbCodBeneficio)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            oPilha.Push(2)
            GoTo Update
        End If

init02:
        If (fSeJaExisteTabela("CST_VISAVALE_REL") = False) Then
            mFase = "Criando CST_VISAVALE_REL"
            mSQL = "CREATE " & mTableComplemento & " TABLE CST_VISAVALE_REL ("
            mSQL = mSQL & "bvrCodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "bvrDataCompet " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "bvrTipoVale " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "bvrValor " & fTpDado(7, 0, True, 0)
            mSQL = mSQL & "bvrQtdeVale " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Constraint " & "VISAVREL "
            ' bvrValor is part of the primary key, so one person and competence date can hold
            ' several rows that differ in value.
            mSQL = mSQL & "Primary Key(bvrCodPessoa, bvrDataCompet, bvrValor)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            oPilha.Push(3)
        Else
            ' If CST_VISAVALE_REL already exists, nothing is pushed and Update is skipped.
            GoTo FimProcesso
        End If

        GoTo Update

FimProcesso:
        'Sempre Setar próxima versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack654 = ""

Finaliza:
        oProg.CR_Termina()


        Exit Function

ERRO:
        mMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & mFase & vbCrLf & _
            mSQL
        If VB6Methods.MsgBox6(mMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack654 = mMens
            Resume Finaliza
        End If

Update:
        'Controle a partir daqui

        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        If (mClasseBD = 0) Then
            'colocando nulos
            mAux = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If (mAux <> 0) Then
                mInd = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mAux + Len("CREATE " & mTableComplemento & " TABLE"), mInd - mAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mProgresso = mProgresso + 1
        mAux = oProg.CR_SetProgresso(mFase, mProgresso * mTotalProgresso)
        VB6Methods.DoEvents6()


        ' With at most three pushes and one pop on each pass, the stack is never deeper than one
        ' entry here.
        If (oPilha.Count = 0) Then
            Err.Raise(3)
        End If

        Select Case oPilha.Pop
            Case 1
                GoTo init01
            Case 2
                GoTo init02
            Case 3
                GoTo FimProcesso
        End Select

    End Function

  ''' <summary>
  ''' Creates WEB_PESSOA_FOTO1, keyed by CodPessoa, when it is missing. There is only one step, so
  ''' the stack only ever holds marker 1.
  ''' </summary>
  Function fSvcPack655() As String

      On Error GoTo ERRO
        Dim mSQL As String = ""
        Dim mFase As String = ""
        Dim mNomeTabela As String = ""
        Dim mAux As Short
        Dim mInd As Short
        Dim mMens As String = ""
        Dim mTotalProgresso As Double
        Dim mProgresso As Short
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim oPilha As New Stack(Of Int32)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 655"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With a single step, the whole range is one unit. The bar starts at 100 for
        ' "Verificação", and the one Update pass also sets it to 1 × 100.
        mTotalProgresso = 100
        mProgresso = 0
        oProg.CR_SetProgresso("Verificação", mTotalProgresso * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mFase = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack655 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        If (fSeJaExisteTabela("WEB_PESSOA_FOTO1") = False) Then
            mFase = "Criando WEB_PESSOA_FOTO1"
            mSQL = "CREATE " & mTableComplemento & " TABLE WEB_PESSOA_FOTO1 ("
            mSQL = mSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "Foto " & fTpDado(1, 0, False, 0)
            mSQL = mSQL & "Constraint " & "PK_WPESSFOTO "
            mSQL = mSQL & "Primary Key(CodPessoa)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            ' When the table already exists, nothing is pushed and control falls straight into
            ' FimProcesso below.
            oPilha.Push(1)
            GoTo Update
        End If

FimProcesso:
        'Sempre Setar próxima versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack655 = ""

Finaliza:
        oProg.CR_Termina()


        Exit Function

ERRO:
        mMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & mFase & vbCrLf & _
            mSQL
        If VB6Methods.MsgBox6(mMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack655 = mMens
            Resume Finaliza
        End If

Update:
        'Controle a partir daqui

        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        If (mClasseBD = 0) Then
            'colocando nulos
            mAux = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If (mAux <> 0) Then
                mInd = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mAux + Len("CREATE " & mTableComplemento & " TABLE"), mInd - mAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mProgresso = mProgresso + 1
        mAux = oProg.CR_SetProgresso(mFase, mProgresso * mTotalProgresso)
        VB6Methods.DoEvents6()


        If (oPilha.Count = 0) Then
            Err.Raise(3)
        End If

        ' Only marker 1 is ever pushed, and it leads to the finish.
        Select Case oPilha.Pop
            Case 1
                GoTo FimProcesso
        End Select

    End Function

  ''' <summary>
  ''' Creates CAD_ATIV_CTRL, CAD_ATIV_EXEC and CAD_ATIV_EXEC_LOG, each only when missing. The three
  ''' steps are chained through markers 1 to 3 in the same way as in fSvcPack653.
  ''' </summary>
  Function fSvcPack656() As String

      On Error GoTo ERRO
        Dim mSQL As String = ""
        Dim mFase As String = ""
        Dim mNomeTabela As String = ""
        Dim mAux As Short
        Dim mInd As Short
        Dim mMens As String = ""
        Dim mTotalProgresso As Double
        Dim mProgresso As Short
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim oPilha As New Stack(Of Int32)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 656"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mTotalProgresso = 100 / 3
        mProgresso = 0
        oProg.CR_SetProgresso("Verificação", mTotalProgresso * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mFase = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack656 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        If (fSeJaExisteTabela("CAD_ATIV_CTRL") = False) Then
            mFase = "Criando CAD_ATIV_CTRL"
            mSQL = "CREATE " & mTableComplemento & " TABLE CAD_ATIV_CTRL ("
            mSQL = mSQL & "CodAtividade " & fTpDado(10, 10, True, 0)
            mSQL = mSQL & "DenAtividade " & fTpDado(10, 100, False, 0)
            mSQL = mSQL & "CodAtivHumanus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "DiaPrevistoAtiv " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "Constraint " & "PK_COD_ATIV "
            mSQL = mSQL & "Primary Key(CodAtividade)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            oPilha.Push(1)
            GoTo Update
        End If

init01:
        ' Reached by falling through when CAD_ATIV_CTRL exists, or by popping marker 1 after
        ' creating it. Later steps run either way.
        If (fSeJaExisteTabela("CAD_ATIV_EXEC") = False) Then
            mFase = "Criando CAD_ATIV_EXEC"
            mSQL = "CREATE " & mTableComplemento & " TABLE CAD_ATIV_EXEC ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "Competencia " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "TipoControle " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "CodAtividade " & fTpDado(10, 10, True, 0)
            mSQL = mSQL & "DataPrevista " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "AtivRealizada " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "DataRealizacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "CodUsuario " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "Constraint " & "PK_CAD_ATIV_EXE "
            ' The key is a company, competence, control type and activity. This allows one
            ' execution row per activity in each period and control type.
            mSQL = mSQL & "Primary Key(CodEmpresa, Competencia, TipoControle, CodAtividade)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            oPilha.Push(2)
            GoTo Update
        End If

init02:
        ' The log table repeats the execution columns and adds DataOperacao and HoraOperacao to
        ' the key. Because of this, each operation on the same activity gets its own row instead
        ' of replacing the previous one.
        If (fSeJaExisteTabela("CAD_ATIV_EXEC_LOG") = False) Then
            mFase = "Criando CAD_ATIV_EXEC_LOG"
            mSQL = "CREATE " & mTableComplemento & " TABLE CAD_ATIV_EXEC_LOG ("
            mSQL = mSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSQL = mSQL & "Competencia " & fTpDado(4, 0, True, 0)
            mSQL = mSQL & "TipoControle " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "CodAtividade " & fTpDado(10, 10, True, 0)
            mSQL = mSQL & "DataPrevista " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "DataOperacao " & fTpDado(8, 0, True, 0)
            mSQL = mSQL & "HoraOperacao " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "AtivRealizada " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "DataRealizacao " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "CodUsuario " & fTpDado(10, 15, False, 0)
            mSQL = mSQL & "Constraint " & "PK_CAD_ATIV_LOG "
            mSQL = mSQL & "Primary Key(CodEmpresa, Competencia, TipoControle, CodAtividade, DataOperacao, HoraOperacao)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            oPilha.Push(3)
        Else
            GoTo FimProcesso
        End If

        GoTo Update

' No final progress call is made here, so the bar keeps the value set by the last Update pass, or
' the initial third if nothing ran.
FimProcesso:
        fSvcPack656 = ""

Finaliza:
        oProg.CR_Termina()


        Exit Function

ERRO:
        mMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & mFase & vbCrLf & _
            mSQL
        If VB6Methods.MsgBox6(mMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack656 = mMens
            Resume Finaliza
        End If

Update:
        'Controle a partir daqui

        AtualizaPostgres(mSQL)
        mHdlADO.Execute(mSQL)
        If (mClasseBD = 0) Then
            'colocando nulos
            mAux = InStr(mSQL, "CREATE " & mTableComplemento & " TABLE")
            If (mAux <> 0) Then
                mInd = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mAux + Len("CREATE " & mTableComplemento & " TABLE"), mInd - mAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        mProgresso = mProgresso + 1
        mAux = oProg.CR_SetProgresso(mFase, mProgresso * mTotalProgresso)
        VB6Methods.DoEvents6()


        If (oPilha.Count = 0) Then
            Err.Raise(3)
        End If

        ' Marker 1 leads to init01, marker 2 to init02, and marker 3 to FimProcesso, mirroring the
        ' pushes of the three table checks above.
        Select Case oPilha.Pop
            Case 1
                GoTo init01
            Case 2
                GoTo init02
            Case 3
                GoTo FimProcesso
        End Select

    End Function

End Module
