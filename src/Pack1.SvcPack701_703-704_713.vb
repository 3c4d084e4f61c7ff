' Applies the schema changes for service packs 7.01, 7.03, 7.04 and 7.13. Each function first sets
' up the oProg progress window. It then asks for tablespaces when mClasseBD is 1 and none are set,
' and builds SQL statements, most of them guarded by existence checks. Every statement goes
' through the function's own ProxComando block, which executes it, updates progress and jumps
' back. A Stack(Of Integer) holds the number of the Ponto label to return to. The function returns
' an empty string on success, or the error text when the user declines to continue after a
' failure.
Imports ADODB
Imports System.Drawing.Image
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports CRRotinas
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Adds the hafCidPendInd and hafCidPendData columns to HIST_AFASTAMENTO in one ALTER
    ''' statement, unless hafCidPendInd already exists, then sets progress to 100 and returns an
    ''' empty string.
    ''' </summary>
    Public Function fSvcPack713() As String
        'Sistema
        'Ponto de Observação referente a Tarefa 7967
        Dim cstt As New Stack(Of Integer)
        On Error GoTo ErrP

        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim sAux As String = ""
        ' Progress added per executed statement. Its value times the number of statements that can
        ' run here should come to 100.
        Dim lTstamp As Double
        Dim iQtdPrg As Short


        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = ""

        ' The progress window is configured before the first CR_SetProgresso call below, and it is
        ' closed by CR_Termina on every exit path, including the early tablespace return.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 713"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Only one statement can run in this function, so the single executed command takes the
        ' bar to 1 * 100 = 100.
        lTstamp = 100 'Valor referente a 100%
        iQtdPrg = 0
        'Inicio do processamento
        oProg.CR_SetProgresso("Verificação", lTstamp * 1)
        VB6Methods.DoEvents6()

        'Atividades que SEMPRE devem ser observadas - Utilizar oProg.CR_SetProgresso
        'para mostrar na barra de progresso o que esta sendo executado no momento
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            ' The dialog is shown modally, so execution stops here until it closes. The outcome is
            ' then read from gfTSStatus; when it is false, nothing is changed and the tablespace
            ' message is returned.
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        ' The ALTER statements below are built from sInc, sAP and sFP as set here, so this
        ' must run before the first of them.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Pontos de Observação

        'Implementar as ações do svcPack da versão 7.13
        '-----------------------------------------------
        'ATIVIDADES REF. À TAREFA 7967
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafCidPendInd") Then
            sProcesso = "Alterando HIST_AFASTAMENTO"
            sSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            sSQL = sSQL & "hafCidPendInd " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafCidPendData " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            ' Pushes 1 so that, after execution, ProxComando's Select Case jumps to Ponto1.
            cstt.Push(1) : GoTo ProxComando
        End If

Ponto1:
        '-----------------------------------------------

        'Acerto da versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack713 = ""
' Reached both after success and when the user answers No in ErrP. In the No case the return value
' has already been set to the error text.
Fim:
        oProg.CR_Termina()
        Exit Function
ErrP:
        ' The message carries the step name and the SQL text, so sProcesso and sSQL must be set
        ' before each command runs.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' When the failure was in mHdlADO.Execute, Resume Next carries on with the rest of
            ' ProxComando. Progress still advances and the pushed label is still popped, so the
            ' next step runs as if the statement had succeeded.
            Resume Next
        Else
            ' Returning the message tells the caller the update stopped. Resume Fim then closes
            ' the progress window.
            fSvcPack713 = sAux
            Resume Fim
        End If

' Every statement in this function goes through this block. sSQL and sProcesso must be set and a
' label number pushed before jumping here.
ProxComando:
        'Executar o comando caso seja Postgres
        AtualizaPostgres(sSQL)

        'Executar o comando
        mHdlADO.Execute(sSQL)

        'Se no Access - DAR PERMISSÃO PARA NULA
        If mClasseBD = 0 Then
            ' Only CREATE statements hold this phrase. For ALTER, DELETE or INSERT text, InStr
            ' returns 0 and the null-string permission step is skipped.
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSQL, "(")
                ' The table name is the text between the end of the CREATE phrase and the first
                ' "(", trimmed. For a statement that starts with the CRITAPRV create text, this
                ' yields "CRITAPRV". This works because the column list's "(" is the first one in
                ' the text.
                sTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' The count rises only for statements that actually ran. Steps skipped by an existence
        ' check add nothing to the bar.
        iQtdPrg += 1 'Incrementar a cada ponto de processamento
        ' The return value of CR_SetProgresso lands in iPos1, which is recomputed before its next
        ' use.
        iPos1 = oProg.CR_SetProgresso(sProcesso, iQtdPrg * lTstamp)
        VB6Methods.DoEvents6()

        ' An empty stack means the block was reached without a pushed return label. Error 3 is
        ' raised so that ErrP reports it.
        If cstt.Count = 0 Then
            Err.Raise(3)
        End If

        ' Each pushed number needs a matching Case and Ponto label, otherwise control falls out of
        ' the Select and past the end of the function.
        Select Case cstt.Pop
            Case 1 : GoTo Ponto1
        End Select

    End Function

    ''' <summary>
    ''' For service pack 7.01, creates TRN_FORNECEDOR, TRN_FORNECEDOR_PORTFOLIO, TRN_CURSO_EXTERNO,
    ''' CRITAPRV and PUBLALVO where they are missing. It adds two columns to TRN_CURSO and rewrites
    ''' the CRITAPRV and PUBLALVO rows of CARACTERISTICA_HEADER, chaining ten possible steps through
    ''' ProxComando with labels Ponto1 to Ponto10.
    ''' </summary>
    Public Function fSvcPack701() As String
        'Sistema
        'Ponto de Observação referente a Tarefa 7867
        Dim cstt As New Stack(Of Integer)
        On Error GoTo ErrP

        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim sAux As String = ""
        Dim lTstamp As Double
        Dim iQtdPrg As Short


        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 701"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Up to ten statements can run, so each adds 10. For example, after the fourth executed
        ' statement the bar shows 4 * 10 = 40.
        lTstamp = 100 / 10 'Valor referente a 100%
        iQtdPrg = 0
        'Inicio do processamento
        oProg.CR_SetProgresso("Verificação", lTstamp * 1)
        VB6Methods.DoEvents6()

        'Atividades que SEMPRE devem ser observadas - Utilizar oProg.CR_SetProgresso
        'para mostrar na barra de progresso o que esta sendo executado no momento
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Pontos de Observação

        'Implementar as ações do svcPack da versão 7.01
        '-----------------------------------------------
        'IMPLEMENTAÇÕES REFERENTE À TAREFA 7867
        'CRIAÇÃO DE TABELAS...
        If Not fSeJaExisteTabela("TRN_FORNECEDOR") Then
            sProcesso = "Criando TRN_FORNECEDOR"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_FORNECEDOR ("
            sSQL = sSQL & "frnCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "frnCodPrestador " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "frnRazaoSocial " & fTpDado(10, 40, False, 0)
            sSQL = sSQL & "frnCGCCompleto " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "frnInscrEstadual " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "frnInscrMunicipal " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "frnEndRua " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "frnEndNumero " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "frnEndComplem " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "frnEndBairro " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "frnEndCidade " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "frnEndEstado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "frnEndCEP " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "frnTelefone " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "frnFax " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "frnHabilitado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_TRNFORN "
            sSQL = sSQL & "Primary Key(frnCodEmpresa, frnCodPrestador)"
            ' With mClasseBD 1, the primary key index goes to gsTSINDEX and the table to
            ' gsTSDADOS, which is why the tablespace prompt above must succeed first. Both
            ' branches close the column list with ")".
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            cstt.Push(1) : GoTo ProxComando
        End If

Ponto1:
        If Not fSeJaExisteTabela("TRN_FORNECEDOR_PORTFOLIO") Then
            sProcesso = "Criando TRN_FORNECEDOR_PORTFOLIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_FORNECEDOR_PORTFOLIO ("
            sSQL = sSQL & "prtCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "prtCodPrestador " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "prtCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "prtTituloCurso " & fTpDado(10, 40, False, 0)
            sSQL = sSQL & "prtCargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "prtDescricao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao7 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao8 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao9 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao10 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtDescricao11 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtObservacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtObservacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtObservacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtObservacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "prtHabilitado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_TRNFPORT "
            ' The key is company plus course, so prtCodPrestador is not part of it even though it
            ' is built the same way as the key columns.
            sSQL = sSQL & "Primary Key(prtCodEmpresa, prtCodCurso)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            cstt.Push(2) : GoTo ProxComando
        End If

Ponto2:
        If Not fSeJaExisteTabela("TRN_CURSO_EXTERNO") Then
            sProcesso = "Criando TRN_CURSO_EXTERNO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_EXTERNO ("
            sSQL = sSQL & "creCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "creCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "creCodPrestador " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "creCodCursoExterno " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "Constraint PK_TRNCUREX "
            sSQL = sSQL & "Primary Key(creCodEmpresa, creCodCurso)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            cstt.Push(3) : GoTo ProxComando
        End If

Ponto3:
        ' Both TRN_CURSO columns are added together. Testing crsCriterioAprov alone decides for
        ' the pair.
        If Not fSeJaExisteColuna("TRN_CURSO", "crsCriterioAprov") Then
            sProcesso = "Alterando TRN_CURSO"
            sSQL = "ALTER TABLE TRN_CURSO" & sInc & sAP
            sSQL = sSQL & "crsPublicoAlvo " & fTpDado(10, 10, False, 3)
            sSQL = sSQL & "crsCriterioAprov " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            cstt.Push(4) : GoTo ProxComando
        End If

Ponto4:
        If Not fSeJaExisteTabela("CRITAPRV") Then
            sProcesso = "Criando CRITAPRV"
            sSQL = "CREATE " & mTableComplemento & " TABLE CRITAPRV ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_CRITAPRV "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            cstt.Push(5) : GoTo ProxComando
        End If

Ponto5:
        ' The DELETE and INSERT run every time, with no existence check. Deleting first leaves
        ' exactly one CRITAPRV header row afterwards, whether or not it existed before.
        sProcesso = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CRITAPRV'"
        cstt.Push(6) : GoTo ProxComando

Ponto6:
        ' sProcesso keeps the value set at Ponto5, so progress and any error message for this
        ' INSERT show "Atualizando Características...". The VALUES list is positional and depends
        ' on the column order of CARACTERISTICA_HEADER.
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CRITAPRV','Critério de Aprovação',1,NULL)"
        cstt.Push(7) : GoTo ProxComando

Ponto7:
        If Not fSeJaExisteTabela("PUBLALVO") Then
            sProcesso = "Criando PUBLALVO"
            sSQL = "CREATE " & mTableComplemento & " TABLE PUBLALVO ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_PUBLALVO "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            cstt.Push(8) : GoTo ProxComando
        End If

Ponto8:
        ' Same delete-then-insert pair as Ponto5 and Ponto6, for the PUBLALVO header row.
        sProcesso = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='PUBLALVO'"
        cstt.Push(9) : GoTo ProxComando

Ponto9:
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('PUBLALVO','Público Alvo',1,NULL)"
        cstt.Push(10) : GoTo ProxComando

' When steps were skipped because their objects already existed, the bar is short of 100 here.
' This call sets it to 100 regardless.
Ponto10:
        'Acerto da versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack701 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
ErrP:
        sAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack701 = sAux
            Resume Fim
        End If

ProxComando:
        'Executar o comando caso seja Postgres
        AtualizaPostgres(sSQL)

        'Executar o comando
        mHdlADO.Execute(sSQL)

        'Se no Access - DAR PERMISSÃO PARA NULA
        If mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iQtdPrg += 1 'Incrementar a cada ponto de processamento
        iPos1 = oProg.CR_SetProgresso(sProcesso, iQtdPrg * lTstamp)
        VB6Methods.DoEvents6()

        ' Same guard as in fSvcPack713: an empty stack raises error 3 into ErrP.
        If cstt.Count = 0 Then
            Err.Raise(3)
        End If

        ' Cases 1 to 10 must stay in step with the Push calls above. Adding a step needs a new
        ' number, a new Ponto label and a new Case.
        Select Case cstt.Pop
            Case 1 : GoTo Ponto1
            Case 2 : GoTo Ponto2
            Case 3 : GoTo Ponto3
            Case 4 : GoTo Ponto4
            Case 5 : GoTo Ponto5
            Case 6 : GoTo Ponto6
            Case 7 : GoTo Ponto7
            Case 8 : GoTo Ponto8
            Case 9 : GoTo Ponto9
            Case 10 : GoTo Ponto10
        End Select
    End Function

    ''' <summary>
    ''' For service pack 7.03, adds scnCodCNES to SAU_CONVOCACAO when it is missing, using the same
    ''' single-step ProxComando pattern as fSvcPack713.
    ''' </summary>
    Public Function fSvcPack703() As String
        'Sistema
        'Ponto de Observação referente a Tarefa 6206
        Dim cstt As New Stack(Of Integer)
        On Error GoTo ErrP

        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim sAux As String = ""
        Dim lTstamp As Double
        Dim iQtdPrg As Short


        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 703"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' A single possible statement, so one execution moves the bar to 100.
        lTstamp = 100 'Valor referente a 100%
        iQtdPrg = 0
        'Inicio do processamento
        oProg.CR_SetProgresso("Verificação", lTstamp * 1)
        VB6Methods.DoEvents6()

        'Atividades que SEMPRE devem ser observadas - Utilizar oProg.CR_SetProgresso
        'para mostrar na barra de progresso o que esta sendo executado no momento
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Pontos de Observação

        'Implementar as ações do svcPack da versão 7.03
        '-----------------------------------------------
        'IMPLEMENTAÇÕES PARA A TAREFA 6206...
        'Inclusão da coluna scnCodCNES em SAU_CONVOCACAO
        If Not fSeJaExisteColuna("SAU_CONVOCACAO", "scnCodCNES") Then
            sProcesso = "Alterando SAU_CONVOCACAO"
            sSQL = "ALTER TABLE SAU_CONVOCACAO" & sInc & sAP
            sSQL = sSQL & "scnCodCNES " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            ' Label 1 is the only return target, matching the single Case in the Select below.
            cstt.Push(1) : GoTo ProxComando
        End If

Ponto1:
        '-----------------------------------------------

        'Acerto da versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack703 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
ErrP:
        ' The dialog shows the error number, description, step name and the statement text, so the
        ' user can see which statement failed.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack703 = sAux
            Resume Fim
        End If

ProxComando:
        'Executar o comando caso seja Postgres
        AtualizaPostgres(sSQL)

        'Executar o comando
        mHdlADO.Execute(sSQL)

        'Se no Access - DAR PERMISSÃO PARA NULA
        If mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSQL, "(")
                ' Only a CREATE statement would produce a table name here. The ALTER this function
                ' builds never matches.
                sTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        iQtdPrg += 1 'Incrementar a cada ponto de processamento
        iPos1 = oProg.CR_SetProgresso(sProcesso, iQtdPrg * lTstamp)
        VB6Methods.DoEvents6()

        If cstt.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case cstt.Pop
            Case 1 : GoTo Ponto1
        End Select
    End Function

    ''' <summary>
    ''' For service pack 7.04, adds sinEstabilDirSindic to SINDICATO when it is missing. The flow
    ''' matches fSvcPack703, differing only in table, column and data type arguments.
    ''' </summary>
    Public Function fSvcPack704() As String
        'Sistema
        'Ponto de Observação referente a Tarefa 5581
        Dim cstt As New Stack(Of Integer)
        On Error GoTo ErrP

        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim sTabela As String = ""
        Dim sAux As String = ""
        Dim lTstamp As Double
        Dim iQtdPrg As Short


        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 704"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' As in the other single-step functions, one executed statement fills the bar: 1 * 100 =
        ' 100.
        lTstamp = 100 'Valor referente a 100%
        iQtdPrg = 0
        'Inicio do processamento
        oProg.CR_SetProgresso("Verificação", lTstamp * 1)
        VB6Methods.DoEvents6()

        'Atividades que SEMPRE devem ser observadas - Utilizar oProg.CR_SetProgresso
        'para mostrar na barra de progresso o que esta sendo executado no momento
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Pontos de Observação

        'Implementar as ações do svcPack da versão 7.04
        '-----------------------------------------------
        'IMPLEMENTAÇÕES PARA A TAREFA 5581...
        'Inclusão da coluna sinEstabilDirSindic em SINDICATO
        If Not fSeJaExisteColuna("SINDICATO", "sinEstabilDirSindic") Then
            sProcesso = "Alterando SINDICATO"
            sSQL = "ALTER TABLE SINDICATO" & sInc & sAP
            sSQL = sSQL & "sinEstabilDirSindic " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            cstt.Push(1) : GoTo ProxComando
        End If

Ponto1:
        '-----------------------------------------------

        'Acerto da versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack704 = ""
Fim:
        oProg.CR_Termina()
        Exit Function
ErrP:
        ' Both sProcesso and sSQL still hold the values of the failing step, because ProxComando
        ' does not clear them.
        sAux = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sAux & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack704 = sAux
            Resume Fim
        End If

ProxComando:
        'Executar o comando caso seja Postgres
        AtualizaPostgres(sSQL)

        'Executar o comando
        mHdlADO.Execute(sSQL)

        'Se no Access - DAR PERMISSÃO PARA NULA
        If mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

        ' Counts only statements that reached this point, including ones whose failure the user
        ' chose to continue past.
        iQtdPrg += 1 'Incrementar a cada ponto de processamento
        iPos1 = oProg.CR_SetProgresso(sProcesso, iQtdPrg * lTstamp)
        VB6Methods.DoEvents6()

        If cstt.Count = 0 Then
            Err.Raise(3)
        End If

        ' A popped value other than 1 matches no Case, and control falls out of the Select to the
        ' end of the function.
        Select Case cstt.Pop
            Case 1 : GoTo Ponto1
        End Select
    End Function

End Module
