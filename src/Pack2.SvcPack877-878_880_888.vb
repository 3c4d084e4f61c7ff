' Module Pack2 holds four database update packs that share one pattern. Each sets up the shared
' progress window oProg and asks for tablespace names when they are needed. It then applies its
' schema or data changes, most of them guarded by existence checks, and finally replaces its own
' row for version '7770' in SIS_CONTROLE_SERVICO. A pack returns an empty string on success,
' otherwise a message. fSvcPack880 runs a chain of packs, including fSvcPack888, and stops at the
' first failure; fSvcPack888 runs five packs, including fSvcPack877, and ignores their results.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ''' <summary>
    ''' Creates CPA_PROC_PENDENTE and adds the Editada column to CPA_IMAGEM_PONTO when they are
    ''' missing, then records service 877. Returns "" on success, "Tablespaces não informadas!" when
    ''' the tablespace dialog is declined, or the formatted error text when the user stops after a
    ''' failure.
    ''' </summary>
    Public Function fSvcPack877() As String
        ' Every runtime error goes to TrataErro, where the user chooses between resuming at the
        ' next statement and aborting the pack.
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mProcesso As String = ""
        Dim mCont As Short
        Dim sTabAux As String = ""
        Dim mErro As String = ""
        Dim mPercent As Double

        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #877"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mCont = 0

        'Verificação-------------------------------------------------------------------------------
        mPercent = 100 / 4
        ' With four steps mPercent is 25, so the bar shows 25 at verification; the same value is
        ' passed to every Executa call.
        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        ' Tablespace names matter only when mClasseBD is 1. If either global is empty,
        ' SPTablespace is shown modally (Show with 1), and gfTSStatus then tells whether the user
        ' supplied them.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' This early Return bypasses Sair, so the progress window has to be closed here.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' The ALTER TABLE statements below are assembled from the values this leaves in mInc,
        ' mAP and mFP, so it must run before them.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'Criar tabela CPA_PROC_PENDENTE

        If Not fSeJaExisteTabela("CPA_PROC_PENDENTE") Then
            ' The existence check makes the pack rerunnable: a second run skips creation instead
            ' of failing on an existing table.
            mProcesso = "Criando CPA_PROC_PENDENTE"

            mSQL = "CREATE " & mTableComplemento & " TABLE CPA_PROC_PENDENTE ("
            ' No separators are added between fragments, so each fTpDado result is appended
            ' directly and the constraint clause follows the last one.
            mSQL = mSQL & "Competencia " & fTpDado(4, 0, True, 0) '4
            mSQL = mSQL & "CodPessoa " & fTpDado(4, 0, True, 0) '4
            mSQL = mSQL & "Indice " & fTpDado(3, 0, True, 0)
            mSQL = mSQL & "DiaPendente " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "Origem " & fTpDado(3, 0, False, 0)

            mSQL = mSQL & "Constraint PK_CPA_PROC_PENDENTE "
            mSQL = mSQL & "Primary Key(Competencia, CodPessoa, Indice)"

            ' When mClasseBD is 1, the primary key index goes to gsTSINDEX and the table to
            ' gsTSDADOS, with the closing parenthesis placed before TABLESPACE. For any other
            ' value the parenthesis simply ends the statement.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If
            Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)
        End If

        'Inclusão do Campo Editada na tabela CPA_IMAGEM_PONTO

        If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Editada") Then
            mProcesso = "Alterando CPA_IMAGEM_PONTO"
            ' The column definition is wrapped in the text that InicializaVariaveis left in mInc,
            ' mAP and mFP.
            mSQL = "ALTER TABLE CPA_IMAGEM_PONTO" & mInc & mAP
            mSQL = mSQL & "Editada " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & mFP
            Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)
        End If

        'Apaga o serviço de atualização caso exista no controle de serviços

        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 877"
        ' The INSERT below always runs, so deleting first keeps a single row for version '7770'
        ' and service 877 when the pack is run again.
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        'Insere o novo código de atualização
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        ' VALUES is positional, so the version, service number and date must follow the column
        ' order of SIS_CONTROLE_SERVICO.
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & ",877"
        ' Today's date is formatted as dd/mm/yyyy and then turned into a literal for the database
        ' type in mClasseBD by CR_fFormatDataEdit.
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string is the success value that callers test, as fSvcPack880 does with its
        ' chain.
        fSvcPack877 = ""

Sair:
        ' Both normal completion and an aborted error end here, so the progress window is closed
        ' on either path.
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Example: error 5 "Invalid call" during "Criando CPA_PROC_PENDENTE" gives "(5)-Invalid
        ' call", then "Processo: Criando CPA_PROC_PENDENTE", then the SQL text, each on its own
        ' line.
        mErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mProcesso & vbCrLf & mSQL
        If MsgBox6(mErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues with the statement after the failing one, so the remaining
            ' steps and the control row still run.
            Resume Next
        End If
        fSvcPack877 = mErro
        ' Answering No returns the message and jumps to Sair, which closes the progress window.
        Resume Sair
    End Function
    ''' <summary>
    ''' Follows the same pattern as fSvcPack877: it adds pesAdminDASH to PESSOA_PESS when missing
    ''' and records service 878.
    ''' </summary>
    Public Function fSvcPack878() As String
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mProcesso As String = ""
        Dim mCont As Short
        Dim sTabAux As String = ""
        Dim mErro As String = ""
        Dim mPercent As Double

        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #878"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mCont = 0

        'Verificação-------------------------------------------------------------------------------
        mPercent = 100 / 3
        ' With three steps mPercent is about 33.33.
        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' Must run before the ALTER TABLE below, which concatenates mInc, mAP and mFP.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'Criar campo PescaminAdminDASH

        If Not fSeJaExisteColuna("PESSOA_PESS", "pesAdminDASH") Then
            mProcesso = "Alterando PESSOA_PESS"
            ' The column is added only when fSeJaExisteColuna reports it absent, so rerunning is
            ' harmless.
            mSQL = "ALTER TABLE PESSOA_PESS" & mInc & mAP
            mSQL = mSQL & "pesAdminDASH " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & mFP
            Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)
        End If

        'Apaga o serviço de atualização caso exista no controle de serviços

        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 878"
        ' The same delete-then-insert keeps one control row for service 878.
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        'Insere o novo código de atualização
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & ",878"
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack878 = ""

Sair:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        mErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mProcesso & vbCrLf & mSQL
        If MsgBox6(mErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Continues with the statement after the failing one.
            Resume Next
        End If
        fSvcPack878 = mErro
        Resume Sair
    End Function
    ''' <summary>
    ''' Runs seven packs in order, adjusts portal menus 5004 and 4002 depending on the code from
    ''' fRetornaCst, and records service 880.
    ''' </summary>
    Public Function fSvcPack880() As String
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mProcesso As String = ""
        Dim mCont As Short
        Dim sTabAux As String = ""
        Dim mErro As String = ""
        Dim mPercent As Double

        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim msCST As String

        Dim mHdlRecEMP As ADODB.Recordset

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #880"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mCont = 0

        'Verificação-------------------------------------------------------------------------------
        mPercent = 100 / 6
        ' With six steps mPercent is about 16.67.
        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' The chain stops at the first pack that returns a non-empty string. That message becomes
        ' this function's result, and the jump to Sair skips the menu changes and the 880 control
        ' row.
        fSvcPack880 = fSvcPack821()
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack847()
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack852()
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack858()
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack868()
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack39()
        ' fSvcPack888 makes the same menu changes as the code below, so they run twice on success;
        ' both passes delete before inserting.
        If fSvcPack880 = "" Then fSvcPack880 = fSvcPack888()
        If fSvcPack880 <> "" Then GoTo Sair

        msCST = fRetornaCst()


        If msCST <> "CST0003" Then 'Apenas segunda não usa a VW_Captura

            ' For every code except CST0003, menu 5004 is removed from WEB_MENU_PORTAL and from
            ' the per-company configuration.
            mSQL = "DELETE FROM web_menu_portal WHERE wmpcodmenu = 5004 "
            Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 100)

            mSQL = "DELETE FROM WEB_MENU_PORTAL_CONFIG WHERE wmcCodMenu = 5004 "
            Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 100)

        End If

        If msCST <> "CST0129" Then 'Somente quarta usa o estágio de entrevista integrada

            Dim mSQLAux As String

            ' This block runs for every code except CST0129. Company rows for 4002 are rebuilt
            ' only when WEB_MENU_PORTAL has no 4002 entry, so if the menu exists its configuration
            ' is left alone.
            mSQL = String.Format("SELECT * FROM WEB_MENU_PORTAL WHERE wmpcodmenu = {0}", 4002)

            Dim mHdlTMP As ADODB.Recordset = mHdlADO.Execute(mSQL, , 0)

            If mHdlTMP.EOF Then

                mSQL = "SELECT empCodEmpresa FROM EMPRESA"
                mHdlRecEMP = mHdlADO.Execute(mSQL, , 0)

                Do While Not mHdlRecEMP.EOF

                    ' The delete goes into mSQLAux so that mSQL keeps the company SELECT, which is
                    ' executed again further down.
                    mSQLAux = String.Format("DELETE FROM WEB_MENU_PORTAL_CONFIG Where wmcCodEmp = '{0}' and wmcCodMenu = {1}", mHdlRecEMP.Fields("empCodEmpresa").Value, 4002)

                    Executa(mSQLAux, sTabAux, mCont, mProcesso, mPercent, 100)

                    mHdlRecEMP.MoveNext()

                Loop

                sFechaRecordset769(mHdlRecEMP)

                ' Reopens the company list after the first recordset was closed. All old 4002 rows
                ' were deleted first, so each company gets one fresh row.
                mHdlRecEMP = mHdlADO.Execute(mSQL, , 0)

                Do While Not mHdlRecEMP.EOF

                    ' The company code is embedded as a quoted literal, and wmcExibe 0 is written
                    ' for every company.
                    mSQL = String.Format("INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('{0}', {1}, 0)", mHdlRecEMP.Fields("empCodEmpresa").Value, 4002)
                    Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 100)

                    mHdlRecEMP.MoveNext()

                Loop

            End If

            ' mHdlTMP is closed only on this path, not at Sair.
            sFechaRecordset769(mHdlTMP)

        End If

        'Apaga o serviço de atualização caso exista no controle de serviços

        mSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 880"
        ' The delete-then-insert keeps one control row for service 880.
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        'Insere o novo código de atualização
        mSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL = mSQL & " VALUES "
        mSQL = mSQL & "("
        mSQL = mSQL & "'7770'"
        mSQL = mSQL & ",880"
        mSQL = mSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL = mSQL & ")"
        Executa(mSQL, sTabAux, mCont, mProcesso, mPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack880 = ""

Sair:
        ' Closes the company recordset from the insert pass; the one from the delete pass was
        ' already closed in the block above.
        sFechaRecordset769(mHdlRecEMP)
        oProg.CR_Termina()
        Exit Function

TrataErro:
        mErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mProcesso & vbCrLf & mSQL
        If MsgBox6(mErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack880 = mErro
        Resume Sair
    End Function

    ''' <summary>
    ''' Runs five packs without checking their results, applies the same menu 5004 and 4002 changes
    ''' as fSvcPack880, and records service 888. SQL text is kept in mSQL2, and the error handler
    ''' reports that variable.
    ''' </summary>
    Public Function fSvcPack888() As String
        On Error GoTo TrataErro
        Dim mSQL2 As String = ""
        Dim mProcesso As String = ""
        Dim mCont As Short
        Dim sTabAux As String = ""
        Dim mErro As String = ""
        Dim mPercent As Double

        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim msCST As String

        Dim mHdlRecEMP As ADODB.Recordset

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #888"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        mCont = 0

        'Verificação-------------------------------------------------------------------------------
        mPercent = 100 / 6
        oProg.CR_SetProgresso("Verificação", mPercent * 1)
        DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Return values are discarded, so a failed or aborted pack does not stop this one.
        ' fSvcPack877, for one, retitles the shared progress window and closes it before this code
        ' continues.
        fSvcPack869() : fSvcPack642() : fSvcPack877() : fSvcPack875() : fSvcPack761()


        msCST = fRetornaCst()


        If msCST <> "CST0003" Then 'Apenas segunda não usa a VW_Captura

            ' The same menu 5004 removal as in fSvcPack880.
            mSQL2 = "DELETE FROM web_menu_portal WHERE wmpcodmenu = 5004 "
            Executa(mSQL2, sTabAux, mCont, mProcesso, mPercent, 100)

            mSQL2 = "DELETE FROM WEB_MENU_PORTAL_CONFIG WHERE wmcCodMenu = 5004 "
            Executa(mSQL2, sTabAux, mCont, mProcesso, mPercent, 100)

        End If

        If msCST <> "CST0129" Then 'Somente quarta usa o estágio de entrevista integrada

            Dim mSQLAux As String

            mSQL2 = String.Format("SELECT * FROM WEB_MENU_PORTAL WHERE wmpCodMenu = {0}", 4002)

            Dim mHdlTMP As ADODB.Recordset = mHdlADO.Execute(mSQL2, , 0)

            If mHdlTMP.EOF Then

                mSQL2 = "SELECT empCodEmpresa FROM EMPRESA"

                ' mSQL2 keeps this SELECT through the delete loop, because the deletes use
                ' mSQLAux; the reopening of the company list below relies on that.
                mHdlRecEMP = mHdlADO.Execute(mSQL2, , 0)

                Do While Not mHdlRecEMP.EOF

                    mSQLAux = String.Format("DELETE FROM WEB_MENU_PORTAL_CONFIG Where wmcCodEmp = '{0}' and wmcCodMenu = {1}", mHdlRecEMP.Fields("empCodEmpresa").Value, 4002)

                    Executa(mSQLAux, sTabAux, mCont, mProcesso, mPercent, 100)

                    mHdlRecEMP.MoveNext()

                Loop

                sFechaRecordset769(mHdlRecEMP)

                ' Second pass over the companies, inserting one hidden 4002 config row per
                ' company.
                mHdlRecEMP = mHdlADO.Execute(mSQL2, , 0)

                Do While Not mHdlRecEMP.EOF

                    ' After the loop mSQL2 holds the last INSERT, which is what an error message
                    ' would show.
                    mSQL2 = String.Format("INSERT INTO WEB_MENU_PORTAL_CONFIG(wmcCodEmp, wmcCodMenu, wmcExibe) VALUES('{0}', {1}, 0)", mHdlRecEMP.Fields("empCodEmpresa").Value, 4002)
                    Executa(mSQL2, sTabAux, mCont, mProcesso, mPercent, 100)

                    mHdlRecEMP.MoveNext()

                Loop

            End If

            sFechaRecordset769(mHdlTMP)

        End If


        'Apaga o serviço de atualização caso exista no controle de serviços

        mSQL2 = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 888"
        ' The delete-then-insert keeps one control row for service 888.
        Executa(mSQL2, sTabAux, mCont, mProcesso, mPercent, 0)

        'Insere o novo código de atualização
        mSQL2 = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSQL2 = mSQL2 & " VALUES "
        mSQL2 = mSQL2 & "("
        mSQL2 = mSQL2 & "'7770'"
        mSQL2 = mSQL2 & ",888"
        mSQL2 = mSQL2 & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSQL2 = mSQL2 & ")"
        Executa(mSQL2, sTabAux, mCont, mProcesso, mPercent, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack888 = ""

Sair:
        ' Closes the company recordset from the insert pass before the progress window ends.
        sFechaRecordset769(mHdlRecEMP)
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Builds the same message layout as the other packs, using mSQL2 as the statement text.
        mErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mProcesso & vbCrLf & mSQL2
        If MsgBox6(mErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack888 = mErro
        Resume Sair
    End Function

End Module
