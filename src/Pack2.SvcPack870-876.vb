' Each function applies one numbered schema update, from 870 to 876, and all of them follow the
' same order. Each one resets its locals, sets up the shared progress window oProg, and asks for
' tablespace names when database class 1 has none. It then changes tables or columns, but only
' where an existence check says the change is still missing, and finally rewrites its own row in
' SIS_CONTROLE_SERVICO. SQL text is built by concatenation: fTpDado supplies each column's type
' fragment, and sInc, sAlt, sAP and sFP wrap the column list of an ALTER. Every statement goes
' through Executa with the same sTabAux, nCont, sProcesso and nPerc. An empty return means the
' function ran to its end; any other text is a message for the caller.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Drops pesEmailCorporativo from PESSOA_PESS if it is present and adds pesEmailPessoal if it
    ''' is absent, so a second run changes nothing but the control row. The return is "" at the end,
    ''' "Tablespaces não informadas!" when the dialog reports no tablespaces, or the error message
    ''' when the user stops after a failure.
    ''' </summary>
    Function fSvcPack870() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        ' Any runtime error below, including one raised inside Executa or the existence checks,
        ' jumps to Upgrade_Error, where the user decides between skipping the failed statement and
        ' aborting.
        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        ' The window title carries the update number, so the user can tell which of the
        ' consecutive updates is running or failed.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #870"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' With 4 steps, nPerc is 25 and the first progress call shows 25. The same nPerc is passed
        ' unchanged to every Executa call below.
        nPerc = 100 / 4
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        ' Lets pending window messages run so the progress text is drawn before the dialog or the
        ' first statement blocks.
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Only class 1 prompts, and only when either tablespace global is empty. Those globals
            ' are appended directly into CREATE TABLE text for class 1, so empty names would give
            ' a broken statement.
            sProcesso = "Solicitação Tablespaces"
            ' Shown modally; the outcome is read from gfTSStatus after the dialog closes.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack870 = "Tablespaces não informadas!"
                ' Exit Function bypasses Upgrade_Sair, so the progress window has to be closed
                ' here as well.
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' After this call, sInc, sAlt, sAP and sFP are used as the fragments placed around each
        ' ALTER column list. The empty values set above are what remains if the call does not set
        ' them.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The drop runs only while the column still exists, so repeating the update skips it
        ' instead of failing.
        If fSeJaExisteColuna("PESSOA_PESS", "pesEmailCorporativo") = True Then
            sProcesso = "Alterando PESSOA_PESS"
            Select Case mClasseBD
                ' Classes 1 and 4 get the parenthesised DROP form; every other class gets DROP
                ' COLUMN.
                Case 1, 4
                    sSQL = "ALTER TABLE PESSOA_PESS DROP (pesEmailCorporativo)"
                Case Else
                    sSQL = "ALTER TABLE PESSOA_PESS DROP COLUMN pesEmailCorporativo"
            End Select
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        If fSeJaExisteColuna("PESSOA_PESS", "pesEmailPessoal") = False Then
            sProcesso = "Alterando PESSOA_PESS"
            sSQL = "ALTER TABLE PESSOA_PESS"
            ' An ALTER is assembled as table name, sInc, sAP, the column list,
            ' then sFP. The order must stay as written.
            sSQL = sSQL & sInc & sAP
            ' This is the only column in this ALTER, so the fourth fTpDado argument is 4, the
            ' value used for the final column of every ALTER list in this module.
            sSQL = sSQL & "pesEmailPessoal " & fTpDado(10, 70, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If


        ' Deleting the row for this version and service number before inserting keeps a single
        ' control row even when the update is run again.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 870"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "870"
        ' Today is formatted as dd/mm/yyyy and then converted for mClasseBD. The result is
        ' appended without quotes, so whatever literal form the database needs must come from
        ' CR_fFormatDataEdit itself.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        ' Jumps straight to 100 whatever nPerc steps were reached.
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result tells the caller the update completed.
        fSvcPack870 = ""
' Shared exit point: both the normal path and an aborted error reach it, so the progress window is
' always closed through here.
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        ' The message shows the last sProcesso and sSQL that were set, which can belong to an
        ' earlier step if the error came from code that does not update them.
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes at the statement after the one that failed, so the remaining steps and the
        ' control row still run and the function can return "". No stores the message as the
        ' result, and Resume Upgrade_Sair clears the error before closing the window.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack870 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Adds ccoTerceiro and ccoTipoLancamento to CONTA_CONTABIL in a single ALTER, then records
    ''' service 871. It uses the same prompt, progress and error handling as fSvcPack870.
    ''' </summary>
    Function fSvcPack871() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #871"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' Three steps: nPerc = 100 / 3 ≈ 33.33, so the first progress call shows about 33.
        nPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack871 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Both columns are added together, but the check looks at ccoTerceiro alone. If
        ' ccoTerceiro already exists, the whole ALTER is skipped.
        If fSeJaExisteColuna("CONTA_CONTABIL", "ccoTerceiro") = False Then
            sProcesso = "Alterando CONTA_CONTABIL"
            sSQL = "ALTER TABLE CONTA_CONTABIL"
            sSQL = sSQL & sInc & sAP
            ' Inside a multi-column ALTER, the fourth fTpDado argument is 3 for each column except
            ' the last and 4 for the last. Here that gives 3 for ccoTerceiro and 4 for
            ' ccoTipoLancamento.
            sSQL = sSQL & "ccoTerceiro " & fTpDado(10, 20, False, 3)
            sSQL = sSQL & "ccoTipoLancamento " & fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' Uses the same delete-then-insert control-row step as every update here, keyed by version
        ' '7770' and this function's service number.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 871"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "871"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Reaching this line means every step either succeeded or was skipped by the user's choice
        ' to continue.
        fSvcPack871 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Choosing Yes after a failed ALTER still lets the control row for 871 be written further
        ' on.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack871 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Adds CodSolicitante to REM_SOLICITACAO_RESCISAO, then records service 872. If the table does
    ''' not exist, the change is skipped without a message and the control row is still written.
    ''' </summary>
    Function fSvcPack872() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #872"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' nPerc = 100 / 3 ≈ 33.33, the same split as fSvcPack871.
        nPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack872 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The table check comes first, so the column check and the ALTER run only on databases
        ' that already have this table.
        If fSeJaExisteTabela("REM_SOLICITACAO_RESCISAO") Then
            If fSeJaExisteColuna("REM_SOLICITACAO_RESCISAO", "CodSolicitante") = False Then
                sProcesso = "Alterando REM_SOLICITACAO_RESCISAO"
                sSQL = "ALTER TABLE REM_SOLICITACAO_RESCISAO"
                sSQL = sSQL & sInc & sAP
                ' Single-column ALTER, so the fourth argument is 4, as for the final column of
                ' every ALTER list in this module.
                sSQL = sSQL & "CodSolicitante " & fTpDado(4, 0, False, 4)
                sSQL = sSQL & sFP
                Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
            End If
        End If

        ' Runs whether or not the column step ran, so service 872 is recorded even when the table
        ' is absent.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 872"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "872"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' "" marks completion for the caller.
        fSvcPack872 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' A Yes answer continues at the statement after the one that failed, which here can be the
        ' control-row delete or insert.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack872 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Adds TipoGrafico and four metric columns to ADC_GRUPO_TENDENCIA_AVALIACAO in one ALTER, then
    ''' records service 873.
    ''' </summary>
    Function fSvcPack873() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #873"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' nPerc = 100 / 3 ≈ 33.33 for the first progress call.
        nPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack873 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' All five columns are gated on TipoGrafico alone. Once TipoGrafico exists, none of the
        ' others are added by this function.
        If fSeJaExisteColuna("ADC_GRUPO_TENDENCIA_AVALIACAO", "TipoGrafico") = False Then
            sProcesso = "Alterando ADC_GRUPO_TENDENCIA_AVALIACAO"
            sSQL = "ALTER TABLE ADC_GRUPO_TENDENCIA_AVALIACAO"
            sSQL = sSQL & sInc & sAP
            sSQL = sSQL & "TipoGrafico " & fTpDado(3, 0, False, 3)
            ' The fourth-argument pattern across the five columns is 3, 3, 3, 3, 4: only
            ' MetricaQ4, the last column in the list, gets 4.
            sSQL = sSQL & "MetricaQ1 " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "MetricaQ2 " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "MetricaQ3 " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "MetricaQ4 " & fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' The control row for 873 is rewritten whether the ALTER ran or was skipped.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 873"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "873"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Empty result: the update reached its end.
        fSvcPack873 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes at the statement after the one that failed; No returns the message through
        ' Upgrade_Sair.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack873 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Creates ATAB_TESTE if it is missing, adds Reserva to it, has a second guarded ALTER for the
    ''' same column, then records service 874.
    ''' </summary>
    Function fSvcPack874() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #874"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' Five steps: nPerc = 100 / 5 = 20, so the first progress call shows 20.
        nPerc = 100 / 5
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack874 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Creation is skipped when the table exists, so repeated runs fall straight through to the
        ' column checks.
        If fSeJaExisteTabela("ATAB_TESTE") = False Then
            sProcesso = "Criando ATAB_TESTE"
            ' mTableComplemento sits between CREATE and TABLE. Inside CREATE TABLE, the fourth
            ' fTpDado argument is 0 for each column, and the third is True only for Codigo, the
            ' primary key column.
            sSQL = "CREATE " & mTableComplemento & " TABLE ATAB_TESTE ("
            sSQL = sSQL & "Codigo " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Habilitado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ATAB_TESTE "
            sSQL = sSQL & "Primary Key(Codigo)"
            ' Class 1 example: the text ends with "Primary Key(Codigo) USING INDEX TABLESPACE "
            ' plus gsTSINDEX, then ") TABLESPACE " plus gsTSDADOS. Every other class just closes
            ' the column list with ")".
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If


        ' Adds Reserva with fTpDado(10, 20, False, 4) when the column is missing, including when
        ' the table was created just above without it.
        If fSeJaExisteColuna("ATAB_TESTE", "Reserva") = False Then
            sProcesso = "Alterando ATAB_TESTE"
            sSQL = "ALTER TABLE ATAB_TESTE"
            sSQL = sSQL & sInc & sAP
            sSQL = sSQL & "Reserva " & fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' Repeats the same existence test, so after a successful first ALTER this block finds
        ' Reserva present and is skipped. It differs by using sAlt instead of sInc, 30 instead of
        ' 20 as the second argument, and 2 as the fourth.
        If fSeJaExisteColuna("ATAB_TESTE", "Reserva") = False Then
            sProcesso = "Alterando ATAB_TESTE"
            sSQL = "ALTER TABLE ATAB_TESTE"
            sSQL = sSQL & sAlt & sAP
            sSQL = sSQL & "Reserva " & fTpDado(10, 30, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If


        ' Records service 874 after both Reserva blocks, whichever of them ran.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 874"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "874"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Empty result: the update reached its end.
        fSvcPack874 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes continues at the statement after the one that failed, so a failed CREATE still lets
        ' the Reserva checks and the control row run.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack874 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Creates EML_EMAIL_ASSINATURA, adds a signature-code column to three e-mail tables, then
    ''' records service 875.
    ''' </summary>
    Function fSvcPack875() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #875"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' Six steps: nPerc = 100 / 6 ≈ 16.67 for the first progress call.
        nPerc = 100 / 6
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack875 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Created only when missing. Only Id gets True as the third argument, matching the primary
        ' key declared below.
        If fSeJaExisteTabela("EML_EMAIL_ASSINATURA") = False Then
            sProcesso = "Criando EML_EMAIL_ASSINATURA"
            sSQL = "CREATE " & mTableComplemento & " TABLE EML_EMAIL_ASSINATURA ("
            sSQL = sSQL & "Id " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Descricao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Imagem " & fTpDado(1, 0, False, 0)
            sSQL = sSQL & "LinkHrefImagem " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_EMAIL_ASSINATURA "
            sSQL = sSQL & "Primary Key(Id)"
            ' Same class-dependent ending as the ATAB_TESTE creation: tablespace clauses for class
            ' 1, a plain closing parenthesis otherwise.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If


        ' Each of the three ALTERs has its own check, so a run that stopped partway adds only the
        ' columns still missing next time.
        If fSeJaExisteColuna("EML_CADASTRO_EMAIL", "CodAssinatura") = False Then
            sProcesso = "Alterando EML_CADASTRO_EMAIL"
            sSQL = "ALTER TABLE EML_CADASTRO_EMAIL"
            sSQL = sSQL & sInc & sAP
            sSQL = sSQL & "CodAssinatura " & fTpDado(4, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' This table and its HIST_ counterpart both take the column eeeCodAssinatura, with the
        ' same fTpDado arguments as CodAssinatura above.
        If fSeJaExisteColuna("EML_EMAIL_ENVIO", "eeeCodAssinatura") = False Then
            sProcesso = "Alterando EML_EMAIL_ENVIO"
            sSQL = "ALTER TABLE EML_EMAIL_ENVIO"
            sSQL = sSQL & sInc & sAP
            sSQL = sSQL & "eeeCodAssinatura " & fTpDado(4, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' The history table gets the same column definition as EML_EMAIL_ENVIO.
        If fSeJaExisteColuna("HIST_EML_EMAIL_ENVIO", "eeeCodAssinatura") = False Then
            sProcesso = "Alterando HIST_EML_EMAIL_ENVIO"
            sSQL = "ALTER TABLE HIST_EML_EMAIL_ENVIO"
            sSQL = sSQL & sInc & sAP
            sSQL = sSQL & "eeeCodAssinatura " & fTpDado(4, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' Control row for 875, written after all four schema steps.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 875"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "875"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Empty result: the update reached its end.
        fSvcPack875 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Yes continues at the statement after the one that failed, so one failed ALTER does
            ' not block the other tables.
            Resume Next
        End If
        fSvcPack875 = sMensagem
        Resume Upgrade_Sair
    End Function

    ''' <summary>
    ''' Adds Observacao3 to HIST_WEB_CES_QL_VAGA when it is missing, then records service 876, with
    ''' the same prompt, progress and error handling as the other updates.
    ''' </summary>
    Function fSvcPack876() As String
        Dim sSQL As String
        Dim sTabAux As String
        Dim sMensagem As String
        Dim sProcesso As String
        Dim nPerc As Double
        Dim nCont As Short
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        On Error GoTo Upgrade_Error

        sSQL = ""
        sTabAux = ""
        sProcesso = ""
        sMensagem = ""
        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #876"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        nCont = 0
        ' nPerc = 100 / 3 ≈ 33.33 for the first progress call.
        nPerc = 100 / 3
        oProg.CR_SetProgresso("Verificação", nPerc * 1)
        VB6Methods.DoEvents6()
        'Seleciona Tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack876 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only the column's existence is checked, not the table's. If the table is missing, the
        ' ALTER fails and reaches the error prompt.
        If fSeJaExisteColuna("HIST_WEB_CES_QL_VAGA", "Observacao3") = False Then
            sProcesso = "Alterando HIST_WEB_CES_QL_VAGA"
            sSQL = "ALTER TABLE HIST_WEB_CES_QL_VAGA"
            sSQL = sSQL & sInc & sAP
            ' Single-column ALTER: 250 as the second argument and 4 as the final-column marker.
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        End If

        ' Control row for 876, keyed by version '7770'.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 876"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'" & "7770" & "'"
        sSQL = sSQL & "," & "876"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        Executa(sSQL, sTabAux, nCont, sProcesso, nPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Empty result: the update reached its end.
        fSvcPack876 = ""
Upgrade_Sair:
        oProg.CR_Termina()
        Exit Function
Upgrade_Error:
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes after the failed statement; No stores the message as the result and closes
        ' the progress window through Upgrade_Sair.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack876 = sMensagem
        Resume Upgrade_Sair
    End Function

End Module
