' Four routines that each apply one numbered schema pack to the connected database and then record
' it in SIS_CONTROLE_SERVICO. Each one builds a single SQL statement at a time in sSql, pushes the
' number of the step to return to onto Pilha, and jumps to its own ExecutaSql block. That block
' runs the statement, advances the progress window in oProg and pops the number to jump back,
' acting as a subroutine call inside one method. Schema changes sit behind existence checks so a
' rerun skips them, while the version row is deleted and reinserted on every run. A runtime error
' goes to TrataErro, where the user chooses to continue or to stop with the message as the return
' value.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' fTpDado type codes.
    Private Enum eTipoCampo
        ''' <summary>
        ''' The explicit numbers are what fTpDado receives as its type code. Editing one changes
        ''' every column built with that member.
        ''' </summary>
        Inteiro = 3
        Longo = 4
        numerico = 7
        Data = 8
        Texto = 10
    End Enum

    ''' <summary>
    ''' Returns an empty string when every step finishes. It returns the tablespace message when the
    ''' Oracle prompt is not confirmed, or sMsg when the user stops in TrataErro.
    ''' </summary>
    Public Function fSvcPack840() As String

        '##SUMMARY Alterações Tabela: PESSOA_CANDIDATO CPF Web

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim nProg As Short

        Dim sNomeTabela As String = ""

        '### Posição na pilha dos Fontes que serão executados ###
        Dim Pilha As New Stack(Of Integer)


        Dim nPosIni As Short
        Dim sMsg As String = ""

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim iVezes As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #840"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '### Zerando o Progresso ###
        nProg = 0
        ' There are at most three statements (the ALTER, the DELETE and the INSERT), so each
        ' executed one adds about 33.33 points. When the column already exists only two run, and
        ' the bar reaches 66.67 before Passo_3 sets it to 100.
        iVezes = 100 / 3
        oProg.CR_SetProgresso("Verificação", iVezes * 1)
        DoEvents6()

        '### Verificando se deve informar tablespaces para Oracle ###
        If mClasseBD = eClasseBD.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Both tablespace globals must be set before Oracle DDL is built, because the CREATE
            ' statements in this module append gsTSINDEX and gsTSDADOS as they stand. The form is
            ' shown modally and reports through gfTSStatus. A false status ends the pack before
            ' any SQL runs.
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        '### Zerando as variaveis sAlt, sInc, sAP e sFP #####################################################################################################
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only the first of the four new columns is tested, so the ALTER adds all of them or none.
        ' The sInc, sAP and sFP pieces spliced in below come from the InicializaVariaveis call
        ' above, so that call must stay ahead of this block.
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaPossuiTelefone") Then
            ' sProcesso names the current step for the progress bar and for the error text. It is
            ' set only on schema steps, so the DELETE and INSERT steps report under whatever name
            ' was set last.
            sProcesso = "Alterando PESSOA_CANDIDATO"

            sSql = "ALTER TABLE " & "PESSOA_CANDIDATO" & sInc & sAP
            ' Every column but the last passes 3 as the last argument to fTpDado. The last column
            ' passes 4 and is followed by sFP. Keep that shape when adding columns.
            sSql = sSql & "pcaPossuiTelefone " & fTpDado(eTipoCampo.Inteiro, 0, False, 3) ' -------------------------------------------- Possui Telefone
            sSql = sSql & "pcaPossuiComputador " & fTpDado(eTipoCampo.Inteiro, 0, False, 3) ' ------------------------------------------ Possui Computador
            sSql = sSql & "pcaPossuiOutro " & fTpDado(eTipoCampo.Inteiro, 0, False, 3) '-------------------------------------------------- Possui Outro
            sSql = sSql & "pcaTxPossuiOutro " & fTpDado(eTipoCampo.Texto, 250, False, 4) & sFP ' ------------------------Texto que descreve a infra outro

            sSql = sSql
            ' ExecutaSql pops this 1 and jumps back to Passo_1. When the column already exists the
            ' branch is skipped, and Passo_1 is reached by falling through with nothing pushed.
            Pilha.Push(1) : GoTo ExecutaSql
        End If
Passo_1:        '------------------------------------------------------------------------------------------------------------------
        ' Deleting the row for this version and service number first keeps a rerun from adding a
        ' second row.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 840"
        Pilha.Push(2) : GoTo ExecutaSql
Passo_2:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",840"
        ' The INSERT has no column list, so its three values must follow the table's column order.
        ' Today's date, as day/month/year text, goes with mClasseBD to oLib.CR_fFormatDataEdit,
        ' and its result is spliced in as the third value.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Pilha.Push(3) : GoTo ExecutaSql
Passo_3:        '---------------------------------------------------------------------------------------------
        ' Forces the bar to 100 however many steps actually ran.
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack840 = ""
FechaProg:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' sSql holds the last text assigned. If the error came from a check such as
        ' fSeJaExisteColuna, the message can show a statement that has not run yet, or the
        ' previous one.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the failing one. When Execute fails,
            ' that is the Access check in ExecutaSql, so the step still counts toward progress and
            ' the pop still returns to the pending label.
            Resume Next
        Else
            fSvcPack840 = sMsg
            ' Resume FechaProg closes the progress window and leaves with sMsg, so the remaining
            ' steps are skipped, including the version row if it has not been written yet.
            Resume FechaProg
        End If

ExecutaSql:     '###################################################################################
        ' Each statement goes to AtualizaPostgres and then to mHdlADO.Execute. An error from
        ' either one is caught by TrataErro.
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = eClasseBD.Access Then
            ' Only CREATE TABLE statements reach this branch. The slice starts right after the
            ' CREATE prefix and ends before the first parenthesis, which must come right after the
            ' table name.
            nPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                Dim nPosPar As Short
                nPosPar = InStr(sSql, "(")
                ' Worked example: with the prefix found at position 1 and L its length, Mid starts
                ' at L + 1 and takes nPosPar - 1 - L characters. That covers the text between the
                ' prefix and the first parenthesis, and Trim leaves the bare table name, such as
                ' HIST_PER_DESC_PJUR for the CREATE in fSvcPack844.
                sNomeTabela = Trim(Mid(sSql, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosPar - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nProg = nProg + 1
        ' nProg counts executed statements, and the bar moves to iVezes times that count.
        ' CR_SetProgresso's result lands in nPosIni, which is reassigned before it is read again.
        nPosIni = oProg.CR_SetProgresso(sProcesso, iVezes * nProg)
        DoEvents6()

        ' An empty stack means ExecutaSql was reached without a push. Raising error 3 sends
        ' control to TrataErro instead of popping.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Each pushed number needs a Case here that names its label. A number with no Case drops
        ' out of the Select to End Function without passing through FechaProg.
        Select Case Pilha.Pop
            Case 1 : GoTo Passo_1
            Case 2 : GoTo Passo_2
            Case 3 : GoTo Passo_3
        End Select

    End Function

    ''' <summary>
    ''' Removes competency items with a blank code and competencies that are left without items,
    ''' adds Edicao, then records service 841. Its return values follow the same three outcomes as
    ''' fSvcPack840.
    ''' </summary>
    Public Function fSvcPack841() As String

        '##SUMMARY Remover itens ADC_COMPETENCIA_ITEM/ADC_COMPETENCIA com CodCompetência vazio

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim nProg As Short

        Dim sNomeTabela As String = ""

        '### Posição na pilha dos Fontes que serão executados ###
        Dim Pilha As New Stack(Of Integer)


        Dim nPosIni As Short
        Dim sMsg As String = ""

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim iVezes As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #841"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '### Zerando o Progresso ###
        nProg = 0
        ' There are at most six statements of about 16.67 points each. If Edicao already exists
        ' only five run, the bar reaches 83.33, and Passo_6 then sets 100.
        iVezes = 100 / 6
        oProg.CR_SetProgresso("Verificação", iVezes * 1)
        DoEvents6()

        '### Verificando se deve informar tablespaces para Oracle ###
        If mClasseBD = eClasseBD.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        '### Zerando as variaveis sAlt, sInc, sAP e sFP #####################################################################################################
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Both item deletes run without an existence check. On a rerun they match nothing and
        ' simply add their progress step.
        sSql = "DELETE FROM WEB_ADC_COMPETENCIA_ITEM where codcompetencia = ''"
        Pilha.Push(1) : GoTo ExecutaSql
Passo_1:        '----------------------------------------------------------------------------------------------------------
        sSql = "DELETE FROM ADC_COMPETENCIA_ITEM where codcompetencia = ''"
        Pilha.Push(2) : GoTo ExecutaSql
Passo_2:        '---------------------------------------------------------------------------------------------
        ' This must come after the item deletes: competencies whose items were all removed there
        ' now match no item row, the LEFT JOIN leaves coditem null, and they are deleted.
        ' Competencies that never had items go too. Only ADC_COMPETENCIA_ITEM is joined, so the
        ' WEB item table has no effect here.
        sSql = "DELETE FROM ADC_COMPETENCIA WHERE CodCompetencia IN"
        sSql = sSql & " (SELECT ADC_COMPETENCIA.CodCompetencia FROM ADC_COMPETENCIA"
        sSql = sSql & " LEFT JOIN ADC_COMPETENCIA_ITEM ON"
        sSql = sSql & " (ADC_COMPETENCIA.CodCompetencia = ADC_COMPETENCIA_ITEM.CodCompetencia)"
        sSql = sSql & " where coditem is null)"
        Pilha.Push(3) : GoTo ExecutaSql
Passo_3:        '------------------------------------------------------------------------------------------------------------------
        ' A single new column, so it passes 4 to fTpDado and is followed by sFP.
        If Not fSeJaExisteColuna("ADC_COMPETENCIA", "Edicao") Then

            ' Once Edicao exists this branch is skipped on a rerun, and Passo_4 is reached by
            ' falling through.
            sProcesso = "Alterando ADC_COMPETENCIA"
            sSql = "ALTER TABLE " & "ADC_COMPETENCIA" & sInc & sAP
            sSql = sSql & "Edicao " & fTpDado(eTipoCampo.Texto, 10, False, 4) & sFP
            sSql = sSql
            Pilha.Push(4) : GoTo ExecutaSql

        End If
Passo_4:        '------------------------------------------------------------------------------------------------------------------
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 841"
        Pilha.Push(5) : GoTo ExecutaSql
Passo_5:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",841"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Pilha.Push(6) : GoTo ExecutaSql
Passo_6:        '------------------------------------------------------------------------------------------------------
        '### Setando versão no Servidor 
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack841 = ""
FechaProg:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack841 = sMsg
            Resume FechaProg
        End If

ExecutaSql:     '###################################################################################
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = eClasseBD.Access Then
            nPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                Dim nPosPar As Short
                nPosPar = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosPar - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nProg = nProg + 1
        nPosIni = oProg.CR_SetProgresso(sProcesso, iVezes * nProg)
        DoEvents6()

        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' The Case list matches the six numbers pushed above. Every other part of this tail is the
        ' same as in fSvcPack840.
        Select Case Pilha.Pop
            Case 1 : GoTo Passo_1
            Case 2 : GoTo Passo_2
            Case 3 : GoTo Passo_3
            Case 4 : GoTo Passo_4
            Case 5 : GoTo Passo_5
            Case 6 : GoTo Passo_6
        End Select

    End Function

    ''' <summary>
    ''' Adds the same three text columns (two of 70 characters, one of 20) to PESSOA_PESS, and to
    ''' the two address tables below where they exist, then records service 843.
    ''' </summary>
    Public Function fSvcPack843() As String

        '##SUMMARY Alterações Tabelas: PESSOA_PESS | WEB_PESSOA_ENDERECO | HIST_WEB_PESSOA_ENDERECO

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim nProg As Short

        Dim sNomeTabela As String = ""

        '### Posição na pilha dos Fontes que serão executados ###
        Dim Pilha As New Stack(Of Integer)


        Dim nPosIni As Short
        Dim sMsg As String = ""

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim iVezes As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #843"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '### Zerando o Progresso ###
        nProg = 0
        ' There are at most five statements of 20 points each. Each skipped ALTER leaves the bar
        ' 20 short until Passo_5 sets 100.
        iVezes = 100 / 5
        oProg.CR_SetProgresso("Verificação", iVezes * 1)
        DoEvents6()

        '### Verificando se deve informar tablespaces para Oracle ###
        If mClasseBD = eClasseBD.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        '### Zerando as variaveis sAlt, sInc, sAP e sFP #####################################################################################################
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' PESSOA_PESS is altered without a table check, unlike the two tables below.
        If Not fSeJaExisteColuna("PESSOA_PESS", "pesCEmergNome") Then
            sProcesso = "Alterando PESSOA_PESS"

            sSql = "ALTER TABLE " & "PESSOA_PESS" & sInc & sAP
            sSql = sSql & "pesCEmergNome " & fTpDado(eTipoCampo.Texto, 70, False, 3)
            sSql = sSql & "pesCEmergGrauParent " & fTpDado(eTipoCampo.Texto, 70, False, 3)
            sSql = sSql & "pesCEmergTelefone " & fTpDado(eTipoCampo.Texto, 20, False, 4) & sFP

            sSql = sSql
            Pilha.Push(1) : GoTo ExecutaSql

        End If
Passo_1:        '------------------------------------------------------------------------------------------------------------------

        ' Databases without this table skip straight to Passo_2. The history table below receives
        ' the same wpe column names as this one.
        If fSeJaExisteTabela("WEB_PESSOA_ENDERECO") Then
            If Not fSeJaExisteColuna("WEB_PESSOA_ENDERECO", "wpeCEmergNome") Then
                sProcesso = "Alterando WEB_PESSOA_ENDERECO"

                sSql = "ALTER TABLE " & "WEB_PESSOA_ENDERECO" & sInc & sAP
                sSql = sSql & "wpeCEmergNome " & fTpDado(eTipoCampo.Texto, 70, False, 3)
                sSql = sSql & "wpeCEmergGrauParent " & fTpDado(eTipoCampo.Texto, 70, False, 3)
                sSql = sSql & "wpeCEmergTelefone " & fTpDado(eTipoCampo.Texto, 20, False, 4) & sFP

                ' Each skip path falls through to the next label without pushing, so Pilha stays
                ' empty between steps.
                Pilha.Push(2) : GoTo ExecutaSql
            End If
        End If
Passo_2:        '----------------------------------------------------------------------------------------------------------------------------

        If fSeJaExisteTabela("HIST_WEB_PESSOA_ENDERECO") Then
            If Not fSeJaExisteColuna("HIST_WEB_PESSOA_ENDERECO", "wpeCEmergNome") Then
                sProcesso = "Alterando HIST_WEB_PESSOA_ENDERECO"

                sSql = "ALTER TABLE " & "HIST_WEB_PESSOA_ENDERECO" & sInc & sAP
                sSql = sSql & "wpeCEmergNome " & fTpDado(eTipoCampo.Texto, 70, False, 3)
                sSql = sSql & "wpeCEmergGrauParent " & fTpDado(eTipoCampo.Texto, 70, False, 3)
                sSql = sSql & "wpeCEmergTelefone " & fTpDado(eTipoCampo.Texto, 20, False, 4) & sFP

                Pilha.Push(3) : GoTo ExecutaSql
            End If
        End If
Passo_3:        '----------------------------------------------------------------------------------------------------------------------------
        ' Same delete-then-insert pair as the other packs, keyed by service 843.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 843"
        Pilha.Push(4) : GoTo ExecutaSql
Passo_4:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",843"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Pilha.Push(5) : GoTo ExecutaSql

Passo_5:        '------------------------------------------------------------------------------------------------------
        '### Setando versão no Servidor 
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack843 = ""
FechaProg:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        ' Choosing No here stops before the version row when the failure came from one of the
        ' ALTER steps.
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack843 = sMsg
            Resume FechaProg
        End If

ExecutaSql:     '###################################################################################
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = eClasseBD.Access Then
            nPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                Dim nPosPar As Short
                nPosPar = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosPar - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nProg = nProg + 1
        nPosIni = oProg.CR_SetProgresso(sProcesso, iVezes * nProg)
        DoEvents6()

        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Case 5 returns to Passo_5, which only sets the bar to 100 and returns.
        Select Case Pilha.Pop
            Case 1 : GoTo Passo_1
            Case 2 : GoTo Passo_2
            Case 3 : GoTo Passo_3
            Case 4 : GoTo Passo_4
            Case 5 : GoTo Passo_5

        End Select

    End Function

    ''' <summary>
    ''' Creates HIST_PER_DESC_PJUR when it is absent and records service 844. Its return values
    ''' follow the same outcomes as fSvcPack840.
    ''' </summary>
    Public Function fSvcPack844() As String

        '##SUMMARY Criar tabela: HIST_PER_DESC_PJUR

        On Error GoTo TrataErro

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sTabela As String = ""
        Dim nProg As Short

        Dim sNomeTabela As String = ""

        '### Posição na pilha dos Fontes que serão executados ###
        Dim Pilha As New Stack(Of Integer)


        Dim nPosIni As Short
        Dim sMsg As String = ""

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim iVezes As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #844"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        '### Zerando o Progresso ###
        nProg = 0
        ' There are at most three statements (CREATE, DELETE, INSERT) of about 33.33 points each.
        ' With the table already present the bar reaches 66.67 before Passo_3 sets 100.
        iVezes = 100 / 3
        oProg.CR_SetProgresso("Verificação", iVezes * 1)
        DoEvents6()

        '### Verificando se deve informar tablespaces para Oracle ###
        If mClasseBD = eClasseBD.Oracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        '### Zerando as variaveis sAlt, sInc, sAP e sFP #####################################################################################################
        InicializaVariaveis(sAlt, sInc, sAP, sFP)


        If Not fSeJaExisteTabela("HIST_PER_DESC_PJUR") Then
            sProcesso = "Criando HIST_PER_DESC_PJUR"
            ' mTableComplemento sits between CREATE and TABLE exactly as in the text ExecutaSql
            ' searches for. On Access this statement is found there, and its table name is passed
            ' to sSetPermiteStrNula.
            sSql = "CREATE " & mTableComplemento & " TABLE HIST_PER_DESC_PJUR ("
            ' The three columns passing True as the third fTpDado argument are exactly the ones
            ' named in the primary key below. The last argument is 0 throughout this CREATE,
            ' unlike the 3 and 4 used in the ALTER statements.
            sSql = sSql & "hdJCodPessoa " & fTpDado(eTipoCampo.Longo, 0, True, 0) ' --------------Código da pessoa
            sSql = sSql & "hdJDataIniPA " & fTpDado(eTipoCampo.Data, 0, True, 0) ' ---------------Data Inicial Período Aquisitivo
            sSql = sSql & "hdJDataFimPA " & fTpDado(eTipoCampo.Data, 0, False, 0) ' ---------------Data Final Período Aquisitivo
            sSql = sSql & "hdJNroPeriodo " & fTpDado(eTipoCampo.Inteiro, 0, True, 0) ' --------------Número Período
            sSql = sSql & "hdJSaldo " & fTpDado(eTipoCampo.numerico, 0, False, 0) ' -----------------Saldo
            sSql = sSql & "hdJDataIniPDesc " & fTpDado(eTipoCampo.Data, 0, False, 0) ' -------------Data Inicial Período  Descanso
            sSql = sSql & "hdJDataFimPDesc " & fTpDado(eTipoCampo.Data, 0, False, 0) ' -------------Data Final Período  Descanso
            sSql = sSql & "hdJObservacao1 " & fTpDado(eTipoCampo.Texto, 250, False, 0) ' -----------Observação 1
            sSql = sSql & "hdJObservacao2 " & fTpDado(eTipoCampo.Texto, 250, False, 0) ' -----------Observação 2
            sSql = sSql & "hdJCodEmpresa " & fTpDado(eTipoCampo.Texto, 3, False, 0) ' --------------Filial CNPJ
            sSql = sSql & "hdJNroFilial " & fTpDado(eTipoCampo.Inteiro, 0, False, 0) ' --------------Número da Filial
            sSql = sSql & "hdJCodLotacao " & fTpDado(eTipoCampo.Texto, 17, False, 0) ' -------------Lotação da Pessoa
            sSql = sSql & "Constraint PK_HIST_PDPJ "
            sSql = sSql & "Primary Key(hdJCodPessoa,hdJDataIniPA,hdJNroPeriodo)"
            ' On Oracle the key index is placed in gsTSINDEX and the table in gsTSDADOS, which the
            ' prompt at the top ensures are set. Other engines just close the column list.
            If mClasseBD = eClasseBD.Oracle Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' This CREATE statement is what triggers the Access branch in ExecutaSql.
            Pilha.Push(1) : GoTo ExecutaSql
        End If
Passo_1:
        ' Runs even when the table already existed, so a rerun only refreshes the version row.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 844"
        Pilha.Push(2) : GoTo ExecutaSql
Passo_2:
        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",844"
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        Pilha.Push(3) : GoTo ExecutaSql
Passo_3:        '---------------------------------------------------------------------------------------------
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack844 = ""
FechaProg:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        If MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack844 = sMsg
            Resume FechaProg
        End If

ExecutaSql:     '###################################################################################
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        If mClasseBD = eClasseBD.Access Then
            nPosIni = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                Dim nPosPar As Short
                nPosPar = InStr(sSql, "(")
                ' Here the first parenthesis is the one right after HIST_PER_DESC_PJUR, so the
                ' slice yields that name. The ALTER, DELETE and INSERT statements in these packs
                ' do not contain the search text.
                sNomeTabela = Trim(Mid(sSql, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosPar - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        nProg = nProg + 1
        nPosIni = oProg.CR_SetProgresso(sProcesso, iVezes * nProg)
        DoEvents6()

        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' The Case list matches the three numbers pushed in this function.
        Select Case Pilha.Pop
            Case 1 : GoTo Passo_1
            Case 2 : GoTo Passo_2
            Case 3 : GoTo Passo_3
        End Select

    End Function

End Module
