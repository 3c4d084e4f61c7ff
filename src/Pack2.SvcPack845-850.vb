' Applies numbered schema updates 845 to 850, one function each, returning an empty string on
' success or an error text. Every function titles the shared oProg progress window, asks for
' tablespaces through SPTablespace when mClasseBD is 1 and gsTSDADOS or gsTSINDEX is empty, and
' ends by deleting and reinserting its own row for version '7770' in SIS_CONTROLE_SERVICO. Before
' that, all but fSvcPack847 run an ALTER or CREATE only when the column or table is absent.
' fSvcPack845 and fSvcPack849 route statements through a local Executa_SQL block, the others
' through Executa, and fSvcPack847 chains earlier updates, 845 and 846 among them.
Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Adds the Habilitado column to RGL_GRUPO_HORARIO when it is absent, then rewrites the control
    ''' row for 845; a rerun skips the ALTER, but the DELETE and INSERT run on every call.
    ''' </summary>
    Public Function fSvcPack845() As String
        ' PilhaRetorno takes the place of GoSub. Each caller pushes a code for where to continue, jumps to
        ' Executa_SQL, and the pop there sends control back. Every GoTo Executa_SQL needs a push
        ' first, or the pop raises error 3.
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #845"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        ' The 100 is split into three shares, one for each statement this step can run: ALTER,
        ' DELETE and INSERT. With the column missing, progress reads 33.33 at Verificação, stays
        ' 33.33 after the ALTER (iCont 1), then goes to 66.67 and 100. With the column present it
        ' reads 33.33 and 66.67, and StatusAtualização sets 100.
        vPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        ' Tablespace names are asked for only when mClasseBD is 1 and one of the two globals is
        ' still empty; gfTSStatus is read once SPTablespace closes.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' Return bypasses FIM, so the progress window is closed here; no SQL has been sent
                ' yet and no control row is written.
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Fills sAlt, sInc, sAP and sFP by reference. ALTER TABLE puts sInc and sAP
        ' between the table name and the column, and sFP after the column.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'ALTER TABLE RGL_GRUPO_HORARIO
        If Not fSeJaExisteColuna("RGL_GRUPO_HORARIO", "Habilitado") Then
            ' sProcesso names the current action in the progress window and in the error text built
            ' by Trata_Erro.
            sProcesso = "Alterando RGL_GRUPO_HORARIO"
            vSQL = "ALTER TABLE RGL_GRUPO_HORARIO" & sInc & sAP
            vSQL = vSQL & "Habilitado " & fTpDado(3, 0, False, 4)
            vSQL = vSQL & sFP
            PilhaRetorno.Push(1)
            GoTo Executa_SQL
        End If

' Reached whether or not the ALTER was needed. Deleting before inserting keeps a rerun from adding
' a second row for '7770' and 845.
Atualiza_Servico:
        'Apagar registros inseridos por engano nesta versao de fix
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 845"
        PilhaRetorno.Push(2)
        GoTo Executa_SQL

Proximo_Servico:
        ' No column list is given, so the three values (version, service number, date) must follow
        ' the table's column order.
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 845
        ' Today's date is formatted as day/month/year text, passed with mClasseBD to
        ' CR_fFormatDataEdit, and its result is appended as the third value.
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        PilhaRetorno.Push(3)
        GoTo Executa_SQL

StatusAtualização:
        ' Reached only through the pop of code 3 after the INSERT; setting the result to an empty
        ' string marks success.
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack845 = ""

' The success path and Trata_Erro's Resume FIM both end here, so the progress window closes on
' either outcome.
FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        ' The message joins the error number, its description, the current sProcesso and vSQL.
        ' Since vSQL is reassigned before each statement runs, it holds the statement that was
        ' running at the moment of failure.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        ' Yes resumes at the statement after the failing one. If mHdlADO.Execute fails, control
        ' goes on to the progress update and the pop, so the chain still reaches its next label.
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        ' No returns the error text. Jumping to FIM skips StatusAtualização, so the result is not
        ' reset to an empty string.
        fSvcPack845 = sErro
        Resume FIM

' Common tail for every statement: send it, count it, show progress, then pop the code the caller
' pushed to decide where to go next.
Executa_SQL:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        ' The table-name step applies only when mClasseBD is 0, and only to statements holding the
        ' CREATE ... TABLE marker.
        If mClasseBD = 0 Then
            iPos1 = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(vSQL, "(")
                ' Takes the text between the marker and the first '('. For 'CREATE X TABLE T_A('
                ' the marker is 14 characters, iPos1 is 1 and iPos2 is 19, so Mid starts at 15 and
                ' takes 19 - 1 - 14 = 4 characters, ' T_A', which Trim turns into 'T_A'.
                sTabela = Trim(Mid(vSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont = iCont + 1
        ' iCont counts statements sent so far, and iPos1 is reused here only to receive the value
        ' CR_SetProgresso returns.
        iPos1 = oProg.CR_SetProgresso(sProcesso, iCont * vPerc)
        VB6Methods.DoEvents6()
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Each code names the label that follows the statement that pushed it: 1 after the ALTER,
        ' 2 after the DELETE, 3 after the INSERT. Every push is popped right away, so the stack
        ' never holds more than one entry.
        Select Case PilhaRetorno.Pop()
            Case 1 : GoTo Atualiza_Servico
            Case 2 : GoTo Proximo_Servico
            Case 3 : GoTo StatusAtualização
        End Select
    End Function
    ''' <summary>
    ''' Creates WEB_PESSOA_ESTCIVIL and HIST_WEB_PESSOA_ESTCIVIL when they are absent, sending each
    ''' statement through Executa, then rewrites the control row for 846.
    ''' </summary>
    Public Function fSvcPack846() As String
        'create Table WEB_PESSOA_ESTCIVIL
        'create Table HIST_WEB_PESSOA_ESTCIVIL
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #846"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        ' Four shares of 25, for the two CREATEs, the DELETE and the INSERT.
        vPerc = 100 / 4
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The existence check makes the step safe to rerun; a table already present is left as it
        ' is, with no check of its columns.
        If Not fSeJaExisteTabela("WEB_PESSOA_ESTCIVIL") Then
            sProcesso = "Criando WEB_PESSOA_ESTCIVIL"
            vSQL = "CREATE " & mTableComplemento & " TABLE WEB_PESSOA_ESTCIVIL("
            vSQL = vSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "EstadoCivil " & fTpDado(10, 2, False, 0)
            vSQL = vSQL & "wpdDocAnexo " & fTpDado(10, 250, False, 0)
            ' No comma is added here between definitions or before Constraint; each fTpDado result
            ' is joined as is.
            vSQL = vSQL & "Constraint PK_WEBPESESTCIV "
            vSQL = vSQL & "Primary Key(CodPessoa)"
            ' With mClasseBD 1 the key index goes to gsTSINDEX and the table to gsTSDADOS, and the
            ' column list is closed before TABLESPACE; otherwise the list simply closes.
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)
        End If

        If Not fSeJaExisteTabela("HIST_WEB_PESSOA_ESTCIVIL") Then
            sProcesso = "Criando HIST_WEB_PESSOA_ESTCIVIL"
            vSQL = "CREATE " & mTableComplemento & " TABLE HIST_WEB_PESSOA_ESTCIVIL("
            vSQL = vSQL & "NroSolic " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "EstadoCivil " & fTpDado(10, 2, False, 0)
            vSQL = vSQL & "DataEnvio " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "CodPessoaAprov " & fTpDado(4, 0, False, 0)
            vSQL = vSQL & "DataAprov " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "Status " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "Constraint PK_HWEBPESESTCIV "
            ' The key is composite, so one CodPessoa can have several rows, one per NroSolic.
            vSQL = vSQL & "Primary Key(NroSolic, CodPessoa)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)
        End If

' Reached by fall-through whether or not either table was created.
Atualiza_Servico:
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 846"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

Proximo_Servico:
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 846
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

StatusAtualização:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack846 = ""

FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        fSvcPack846 = sErro
        Resume FIM

        Resume
    End Function
    ''' <summary>
    ''' Consolidates earlier updates under number 847. It changes no tables of its own, so its only
    ''' statements are the DELETE and INSERT of its control row.
    ''' </summary>
    Public Function fSvcPack847() As String
        'Consolidação
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #847"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        ' Two shares of 50, for the DELETE and the INSERT.
        vPerc = 100 / 2
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' Runs the earlier steps in this order. Each one shows its own progress, asks on its own
        ' errors and records its own number. The first one that returns a message ends this step
        ' with it.
        fSvcPack847 = fSvcPack819()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack820()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack821()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack825()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack827()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack828()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack830()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack835()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack836()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack838()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack839()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack840()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack843()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack845()
        If fSvcPack847 = "" Then fSvcPack847 = fSvcPack846()
        ' Jumping to FIM skips StatusAtualização, which would otherwise overwrite the sub-step's
        ' message with an empty string.
        If fSvcPack847 <> "" Then GoTo FIM
' The row for 847 is written only after every step above returned "".
Atualiza_Servico:
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 847"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

Proximo_Servico:
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 847
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

StatusAtualização:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        ' Reached after all listed steps returned an empty string and both statements here went
        ' through, or when the user chose to continue past an error in this function.
        fSvcPack847 = ""

FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        fSvcPack847 = sErro
        Resume FIM

        Resume
    End Function
    ''' <summary>
    ''' Adds AdmAtualizacoes to SIS_USUARIO when it is absent and rewrites the control row for 848.
    ''' </summary>
    Public Function fSvcPack848() As String
        'ALTER TABLE SIS_USUARIO
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #848"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        ' Three shares of 33.33, for the ALTER, the DELETE and the INSERT.
        vPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'ALTER TABLE SIS_USUARIO
        If Not fSeJaExisteColuna("SIS_USUARIO", "AdmAtualizacoes") Then
            sProcesso = "Alterando SIS_USUARIO"
            vSQL = "ALTER TABLE SIS_USUARIO" & sInc & sAP
            vSQL = vSQL & "AdmAtualizacoes " & fTpDado(3, 0, False, 4)
            vSQL = vSQL & sFP
            Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)
        End If

' Runs on every call, so a rerun gives the control row a fresh date even when the column already
' exists.
Atualiza_Servico:
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 848"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

Proximo_Servico:
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 848
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

StatusAtualização:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack848 = ""

FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        fSvcPack848 = sErro
        Resume FIM

        Resume
    End Function
    ''' <summary>
    ''' Follows the same flow as fSvcPack845, for NroConvenioFornecedor on BANCO_CONTA_DEBITO: the
    ''' return stack and Executa_SQL drive the ALTER, DELETE and INSERT, and control leaves only
    ''' through FIM.
    ''' </summary>
    Public Function fSvcPack849() As String
        'ALTER TABLE BANCO_CONTA_DEBITO
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #849"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        vPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'ALTER TABLE BANCO_CONTA_DEBITO
        If Not fSeJaExisteColuna("BANCO_CONTA_DEBITO", "NroConvenioFornecedor") Then
            sProcesso = "Alterando BANCO_CONTA_DEBITO"
            vSQL = "ALTER TABLE BANCO_CONTA_DEBITO" & sInc & sAP
            vSQL = vSQL & "NroConvenioFornecedor " & fTpDado(10, 20, False, 4)
            vSQL = vSQL & sFP
            ' Code 1 brings the pop back to Atualiza_Servico, the same place the If falls through
            ' to when the column already exists.
            PilhaRetorno.Push(1)
            GoTo Executa_SQL
        End If

Atualiza_Servico:
        'Apagar registros inseridos por engano nesta versao de fix
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 849"
        PilhaRetorno.Push(2)
        GoTo Executa_SQL

Proximo_Servico:
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 849
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        ' The last push; its pop leads to StatusAtualização, which then falls through into FIM.
        PilhaRetorno.Push(3)
        GoTo Executa_SQL

StatusAtualização:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack849 = ""

FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        fSvcPack849 = sErro
        Resume FIM

' Mirrors the block in fSvcPack845 but uses this function's own stack, counters and vSQL.
Executa_SQL:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        If mClasseBD = 0 Then
            iPos1 = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(vSQL, "(")
                sTabela = Trim(Mid(vSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont = iCont + 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, iCont * vPerc)
        VB6Methods.DoEvents6()
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case PilhaRetorno.Pop()
            Case 1 : GoTo Atualiza_Servico
            Case 2 : GoTo Proximo_Servico
            Case 3 : GoTo StatusAtualização
        End Select
    End Function
    ''' <summary>
    ''' Adds StepFixo to CES_TABSAL_HEADER, fills it for existing rows, then rewrites the control
    ''' row for 850.
    ''' </summary>
    Public Function fSvcPack850() As String
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo Trata_Erro
        Dim vSQL As String = ""
        Dim sProcesso As String = ""
        Dim iCont As Short
        Dim sErro As String = ""
        Dim vPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #850"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0
        ' Four shares of 25, for the ALTER, the UPDATE, the DELETE and the INSERT.
        vPerc = 100 / 4
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                Call oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteColuna("CES_TABSAL_HEADER", "StepFixo") Then
            sProcesso = "Alterando CES_TABSAL_HEADER"
            vSQL = "ALTER TABLE CES_TABSAL_HEADER" & sInc & sAP
            vSQL = vSQL & "StepFixo " & fTpDado(3, 0, False, 4)
            vSQL = vSQL & sFP
            Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)
            ' Sits inside the existence check, so rows get StepFixo = 1 only when the column is
            ' first added, and a rerun leaves values changed later untouched. With no WHERE
            ' clause, every row present at that moment is set.
            vSQL = "UPDATE CES_TABSAL_HEADER set StepFixo = 1"
            Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)
        End If

Atualiza_Servico:
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 850"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

Proximo_Servico:
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL = vSQL & " VALUES "
        vSQL = vSQL & "("
        vSQL = vSQL & "'7770'"                                                         'versao
        vSQL = vSQL & "," & 850
        vSQL = vSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        vSQL = vSQL & ")"
        Executa(vSQL, sErro, iCont, sProcesso, vPerc, 0)

StatusAtualização:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack850 = ""

FIM:
        Call oProg.CR_Termina()
        Exit Function

Trata_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & sProcesso & vbNewLine & _
                vSQL
        If vbYes = VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") Then
            Resume Next
        End If
        fSvcPack850 = sErro
        Resume FIM

        Resume
    End Function

End Module
