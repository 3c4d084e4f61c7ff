' Applies two numbered schema updates, 857 and 858, and records each as done in
' SIS_CONTROLE_SERVICO. Both functions follow the same shape. They set up the oProg progress
' window, ask for tablespaces when mClasseBD is 1 and a name is blank, run each SQL statement
' through Executa, write the control row, and close the window at Trata_Saida. fSvcPack857 adds
' columns and four lookup tables behind existence checks, and calls three other updates partway
' through; fSvcPack858 issues no DDL of its own and only chains other updates, 857 among them.
' Each function returns "" on success or a message otherwise, and each stops its chain at the
' first non-empty result, so its control row is written only after every chained update has
' returned "".
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Returns "" when the update finished, or a message saying why it stopped: the tablespace
    ''' prompt was declined, a chained update failed, or the operator chose not to continue after an
    ''' error.
    ''' </summary>
    Public Function fSvcPack857() As String

        ' Any runtime error jumps to Trata_Erro. vProcesso and vCmd are set before each Executa
        ' call so that handler can show which step and which statement failed.
        On Error GoTo Trata_Erro

        Dim vCmd As String
        Dim vProcesso As String
        Dim vCont As Short

        Dim vMens As String

        Dim vTabAux As String
        Dim vProgresso As Double

        Dim vAlt As String
        Dim vInc As String
        Dim vAP As String

        Dim vFP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #857"
            .CR_iTituloProcesso = "Atualizando tabelas..."

        End With

        ' The counter starts at zero for this update and is handed to every Executa call together
        ' with vProgresso.
        vCont = 0

        ' One share per statement this update can run; the check shows the first share.
        vProgresso = 100 / 18
        oProg.CR_SetProgresso("Verificação", vProgresso * 1)
        VB6Methods.DoEvents6()

        '************** Tabelas Cadastrais **************
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"

            ' The form is shown modally (style 1), and gfTSStatus read afterwards decides whether
            ' the update goes on.
            SPTablespace.Show(1, Nothing)

            ' False ends the update before any SQL runs. The window is closed here because Return
            ' bypasses Trata_Saida, which would otherwise close it.
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If

        End If

        ' vInc, vAP and vFP, set up here, wrap the column list of each ALTER TABLE below.
        Call InicializaVariaveis(vAlt, vInc, vAP, vFP)

        '********************************************************************************************
        '************************ NOVAS COLUNAS DE TABELAS EXISTENTES *******************************
        '********************************************************************************************
        'ira adicionar
        If fSeJaExisteColuna("PESSOA_PESS", "pesAdminTrabConosco") = False Then
            ' The existence check lets this update run again without adding the column a second
            ' time.
            vProcesso = "Alterando PESSOA_PESS"

            vCmd = "ALTER TABLE PESSOA_PESS"
            vCmd = vCmd & vInc
            vCmd = vCmd & vAP
            vCmd = vCmd & "pesAdminTrabConosco "
            vCmd = vCmd & fTpDado(3, 0, False, 4)
            vCmd = vCmd & vFP

            ' The pieces are joined with no spacing added between table name, vInc, vAP, column
            ' and vFP, so those fragments and the column name's trailing space supply the
            ' separators.
            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)
        End If

        ' These steps run here in this order. A message returned by one of them ends this step.
        fSvcPack857 = fSvcPack602()

        If fSvcPack857 = "" Then fSvcPack857 = fSvcPack769()

        If fSvcPack857 = "" Then fSvcPack857 = fSvcPack865()
        ' A message here skips the idiom columns, the lookup tables and the control row, and goes
        ' straight to Trata_Saida so the window still closes. For example, a message from
        ' fSvcPack769 means fSvcPack865 is never called.
        If fSvcPack857 <> "" Then GoTo Trata_Saida

        '********************************************************************************************
        '************************ NOVAS COLUNAS DE TABELAS EXISTENTES *******************************
        '********************************************************************************************
        'ira adicionar
        If fSeJaExisteColuna("CST_IDIOMAS", "NivelEntende") = False Then
            ' Only NivelEntende is tested. When it exists, the whole four-column ALTER is skipped,
            ' so the four columns are treated as added together, and a table holding only some of
            ' them is not completed here.
            vProcesso = "Alterando CST_IDIOMAS"

            vCmd = "ALTER TABLE CST_IDIOMAS"
            vCmd = vCmd & vInc
            vCmd = vCmd & vAP
            vCmd = vCmd & "NivelEntende "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelLe "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelEscreve "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelFala "
            vCmd = vCmd & fTpDado(10, 8, False, 4)
            vCmd = vCmd & vFP

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)
        End If

        ' The same four columns go into WEB_CST_IDIOMAS and then HIST_WEB_CST_IDIOMAS. Each table
        ' has its own check, so one table already altered does not block the others.
        If fSeJaExisteColuna("WEB_CST_IDIOMAS", "NivelEntende") = False Then
            vProcesso = "Alterando WEB_CST_IDIOMAS"

            vCmd = "ALTER TABLE WEB_CST_IDIOMAS"
            vCmd = vCmd & vInc
            vCmd = vCmd & vAP
            vCmd = vCmd & "NivelEntende "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelLe "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelEscreve "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelFala "
            vCmd = vCmd & fTpDado(10, 8, False, 4)
            vCmd = vCmd & vFP

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)
        End If

        If fSeJaExisteColuna("HIST_WEB_CST_IDIOMAS", "NivelEntende") = False Then
            vProcesso = "Alterando HIST_WEB_CST_IDIOMAS"

            vCmd = "ALTER TABLE HIST_WEB_CST_IDIOMAS"
            vCmd = vCmd & vInc
            vCmd = vCmd & vAP
            vCmd = vCmd & "NivelEntende "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelLe "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelEscreve "
            vCmd = vCmd & fTpDado(10, 8, False, 3)
            vCmd = vCmd & "NivelFala "
            vCmd = vCmd & fTpDado(10, 8, False, 4)
            vCmd = vCmd & vFP

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)
        End If

        '******************************************************************************
        '************************ CRIAÇÂO DA TABELA NVLIDMEN **************
        '******************************************************************************
        If fSeJaExisteTabela("NVLIDMEN") = False Then
            ' With mClasseBD 1 the text ends "Primary Key(cadCodDetAssunto) USING INDEX TABLESPACE
            ' <gsTSINDEX>) TABLESPACE <gsTSDADOS>"; for any other class it ends "Primary
            ' Key(cadCodDetAssunto))". The column list's closing parenthesis is added in both
            ' branches.
            vProcesso = "Criando NVLIDMEN"

            vCmd = "CREATE " & mTableComplemento & " TABLE " & "NVLIDMEN" & " ("
            vCmd = vCmd & "cadCodDetAssunto "
            vCmd = vCmd & fTpDado(10, 10, True, 0)
            vCmd = vCmd & "cadDenominacao "
            vCmd = vCmd & fTpDado(10, 50, False, 0)
            vCmd = vCmd & "cadReserva "
            vCmd = vCmd & fTpDado(10, 250, False, 0)
            vCmd = vCmd & "Constraint PK_" & "NVLIDMEN" & " "
            vCmd = vCmd & "Primary Key(" & "cadCodDetAssunto" & ")"

            ' Only this class needs tablespace names, which is why the prompt at the start is
            ' limited to mClasseBD 1.
            If mClasseBD = 1 Then
                vCmd = vCmd & " USING INDEX TABLESPACE "
                vCmd = vCmd & gsTSINDEX
                vCmd = vCmd & ") TABLESPACE "
                vCmd = vCmd & gsTSDADOS

            Else
                vCmd = vCmd & ")"
            End If

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        End If

        vProcesso = "Atualizando Características..."

        ' This runs whether or not the table was just created. Deleting before inserting leaves
        ' one CARACTERISTICA_HEADER row for NVLIDMEN each time the update is rerun.
        vCmd = "DELETE FROM " & "CARACTERISTICA_HEADER" & " WHERE " & "cahCodAssunto" & "=" & "'" & "NVLIDMEN" & "'"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        ' VALUES has no column list, so the four values (code, description, 1, NULL) must match
        ' the table's column count and order.
        vCmd = "INSERT INTO " & "CARACTERISTICA_HEADER" & " VALUES " & "(" & "'" & "NVLIDMEN" & "','" & "Nível Entendimento do Idioma" & "',1,NULL)"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)


        '******************************************************************************
        '************************ CRIAÇÂO DA TABELA NVLIDMLE **************
        '******************************************************************************
        If fSeJaExisteTabela("NVLIDMLE") = False Then
            ' Same pattern as NVLIDMEN: a guarded create, then the header row replaced with this
            ' table's own description.
            vProcesso = "Criando NVLIDMLE"

            vCmd = "CREATE " & mTableComplemento & " TABLE " & "NVLIDMLE" & " ("
            vCmd = vCmd & "cadCodDetAssunto "
            vCmd = vCmd & fTpDado(10, 10, True, 0)
            vCmd = vCmd & "cadDenominacao "
            vCmd = vCmd & fTpDado(10, 50, False, 0)
            vCmd = vCmd & "cadReserva "
            vCmd = vCmd & fTpDado(10, 250, False, 0)
            vCmd = vCmd & "Constraint PK_" & "NVLIDMLE" & " "
            vCmd = vCmd & "Primary Key(" & "cadCodDetAssunto" & ")"

            If mClasseBD = 1 Then
                vCmd = vCmd & " USING INDEX TABLESPACE "
                vCmd = vCmd & gsTSINDEX
                vCmd = vCmd & ") TABLESPACE "
                vCmd = vCmd & gsTSDADOS

            Else
                vCmd = vCmd & ")"
            End If

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        End If

        vProcesso = "Atualizando Características..."

        vCmd = "DELETE FROM " & "CARACTERISTICA_HEADER" & " WHERE " & "cahCodAssunto" & "=" & "'" & "NVLIDMLE" & "'"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        vCmd = "INSERT INTO " & "CARACTERISTICA_HEADER" & " VALUES " & "(" & "'" & "NVLIDMLE" & "','" & "Nível Leitura do Idioma" & "',1,NULL)"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)


        '******************************************************************************
        '************************ CRIAÇÂO DA TABELA NVLIDMES **************
        '******************************************************************************
        If fSeJaExisteTabela("NVLIDMES") = False Then
            ' Third lookup table, same create, delete and insert steps with the writing-level
            ' description.
            vProcesso = "Criando NVLIDMES"

            vCmd = "CREATE " & mTableComplemento & " TABLE " & "NVLIDMES" & " ("
            vCmd = vCmd & "cadCodDetAssunto "
            vCmd = vCmd & fTpDado(10, 10, True, 0)
            vCmd = vCmd & "cadDenominacao "
            vCmd = vCmd & fTpDado(10, 50, False, 0)
            vCmd = vCmd & "cadReserva "
            vCmd = vCmd & fTpDado(10, 250, False, 0)
            vCmd = vCmd & "Constraint PK_" & "NVLIDMES" & " "
            vCmd = vCmd & "Primary Key(" & "cadCodDetAssunto" & ")"

            If mClasseBD = 1 Then
                vCmd = vCmd & " USING INDEX TABLESPACE "
                vCmd = vCmd & gsTSINDEX
                vCmd = vCmd & ") TABLESPACE "
                vCmd = vCmd & gsTSDADOS

            Else
                vCmd = vCmd & ")"
            End If

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        End If

        vProcesso = "Atualizando Características..."

        vCmd = "DELETE FROM " & "CARACTERISTICA_HEADER" & " WHERE " & "cahCodAssunto" & "=" & "'" & "NVLIDMES" & "'"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        vCmd = "INSERT INTO " & "CARACTERISTICA_HEADER" & " VALUES " & "(" & "'" & "NVLIDMES" & "','" & "Nível Escrita do Idioma" & "',1,NULL)"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)


        '******************************************************************************
        '************************ CRIAÇÂO DA TABELA NVLIDMFA **************
        '******************************************************************************
        If fSeJaExisteTabela("NVLIDMFA") = False Then
            ' Last of the four lookup tables. Like the others, its header row is rewritten even
            ' when the table already exists.
            vProcesso = "Criando NVLIDMFA"

            vCmd = "CREATE " & mTableComplemento & " TABLE " & "NVLIDMFA" & " ("
            vCmd = vCmd & "cadCodDetAssunto "
            vCmd = vCmd & fTpDado(10, 10, True, 0)
            vCmd = vCmd & "cadDenominacao "
            vCmd = vCmd & fTpDado(10, 50, False, 0)
            vCmd = vCmd & "cadReserva "
            vCmd = vCmd & fTpDado(10, 250, False, 0)
            vCmd = vCmd & "Constraint PK_" & "NVLIDMFA" & " "
            vCmd = vCmd & "Primary Key(" & "cadCodDetAssunto" & ")"

            If mClasseBD = 1 Then
                vCmd = vCmd & " USING INDEX TABLESPACE "
                vCmd = vCmd & gsTSINDEX
                vCmd = vCmd & ") TABLESPACE "
                vCmd = vCmd & gsTSDADOS

            Else
                vCmd = vCmd & ")"
            End If

            Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        End If

        vProcesso = "Atualizando Características..."

        vCmd = "DELETE FROM " & "CARACTERISTICA_HEADER" & " WHERE " & "cahCodAssunto" & "=" & "'" & "NVLIDMFA" & "'"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        vCmd = "INSERT INTO " & "CARACTERISTICA_HEADER" & " VALUES " & "(" & "'" & "NVLIDMFA" & "','" & "Nível Fala do Idioma" & "',1,NULL)"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        '********************************************************************************************
        '************************ FIM-NOVAS TABELAS **********************
        '********************************************************************************************

        vCmd = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 857"
        ' Deleting any earlier row for version '7770' and service 857 before inserting keeps one
        ' completion record across reruns. This pair is reached only after every chained update
        ' returned "".
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        vCmd = "INSERT INTO SIS_CONTROLE_SERVICO"
        vCmd = vCmd & " VALUES "
        vCmd = vCmd & "("
        vCmd = vCmd & "'" & "7770" & "'"
        vCmd = vCmd & "," & 857
        ' Today is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit. Its
        ' result is appended with no quotes added here, so any quoting the database needs must
        ' come from that result.
        vCmd = vCmd & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") 'Date
        vCmd = vCmd & ")"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        ' Sets the bar straight to 100, whatever share it had reached.
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Success is the empty string, which callers such as fSvcPack858 test for.
        fSvcPack857 = ""

Trata_Saida:

        ' Success, a chained failure and a declined error all pass through here, so the progress
        ' window is closed on each of those paths.
        oProg.CR_Termina()


        Exit Function

Trata_Erro:
        ' The message holds "(number)-description", the step name from vProcesso and the failing
        ' SQL, on separate lines.
        vMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
           "Processo: " & vProcesso & vbCrLf & _
           vCmd
        If VB6Methods.MsgBox6(vMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Yes resumes at the statement after the failing one. That statement is skipped, and
            ' later steps, including the control row, still run.
            Resume Next
        End If
        ' No ends the update with the message as its result, which fSvcPack858 treats as a failure
        ' and stops on.
        fSvcPack857 = vMens
        Resume Trata_Saida


    End Function

    ''' <summary>
    ''' Returns "" once 855, 857, 853, 854, 604, 860 and 821 have all returned "" and its own
    ''' control row is written; otherwise returns the first message received.
    ''' </summary>
    Public Function fSvcPack858() As String

        On Error GoTo Trata_Erro

        Dim vCmd As String
        Dim vProcesso As String
        Dim vCont As Short

        Dim vMens As String

        Dim vTabAux As String
        Dim vProgresso As Double

        Dim vAlt As String
        Dim vInc As String
        Dim vAP As String

        Dim vFP As String

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #858"
            .CR_iTituloProcesso = "Atualizando tabelas..."

        End With

        vCont = 0

        ' Two shares in all, so the check moves the bar to 50.
        vProgresso = 100 / 2
        oProg.CR_SetProgresso("Verificação", vProgresso * 1)
        VB6Methods.DoEvents6()

        '************** Tabelas Cadastrais **************
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"

            ' Same prompt as in fSvcPack857. Once the names are set here, fSvcPack857 tests the
            ' same globals and will not prompt again.
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If

        End If

        Call InicializaVariaveis(vAlt, vInc, vAP, vFP)

        '********************************************************************************************
        '************************ NOVAS TABELAS **********************
        '********************************************************************************************

        fSvcPack858 = fSvcPack855()
        ' A failure in fSvcPack855 skips the rest of the chain and the control row for 858.
        If fSvcPack858 <> "" Then GoTo Trata_Saida
        ' With fSvcPack855 just above, these steps run in the listed order, and fSvcPack857 in
        ' turn runs 602, 769 and 865. A message returned by one of them ends 858 before it records
        ' itself.
        fSvcPack858 = fSvcPack857()
        If fSvcPack858 = "" Then fSvcPack858 = fSvcPack853()
        If fSvcPack858 = "" Then fSvcPack858 = fSvcPack854()
        If fSvcPack858 = "" Then fSvcPack858 = fSvcPack604()
        If fSvcPack858 = "" Then fSvcPack858 = fSvcPack860()
        If fSvcPack858 = "" Then fSvcPack858 = fSvcPack821()
        ' Any message jumps past the 858 record, so a failed chain leaves no row saying 858 ran.
        ' fSvcPack857, if it completed, has already written its own row.
        If fSvcPack858 <> "" Then GoTo Trata_Saida


        '********************************************************************************************
        '************************ FIM-NOVAS TABELAS **********************
        '********************************************************************************************

        vCmd = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 858"
        ' Same delete-then-insert as for 857, keyed on service 858, so reruns leave one row.
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        vCmd = "INSERT INTO SIS_CONTROLE_SERVICO"
        vCmd = vCmd & " VALUES "
        vCmd = vCmd & "("
        vCmd = vCmd & "'" & "7770" & "'"
        vCmd = vCmd & "," & 858
        ' The date is built the same way as in fSvcPack857, with the value appended unquoted after
        ' CR_fFormatDataEdit.
        vCmd = vCmd & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") 'Date
        vCmd = vCmd & ")"
        Call Executa(vCmd, vTabAux, vCont, vProcesso, vProgresso, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack858 = ""

Trata_Saida:

        ' Reached on success, after a chained failure and after a declined error, so the window
        ' closes on each of these paths.
        oProg.CR_Termina()


        Exit Function

Trata_Erro:
        vMens = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
           "Processo: " & vProcesso & vbCrLf & _
           vCmd
        ' Yes skips the failing statement and carries on. Otherwise the message becomes the result
        ' and control goes to Trata_Saida.
        If VB6Methods.MsgBox6(vMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack858 = vMens
        Resume Trata_Saida


    End Function

End Module
