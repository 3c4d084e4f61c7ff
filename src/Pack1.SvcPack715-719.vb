' Applies five schema update steps, each one a function that returns an empty string on success or
' an error message. Each pack checks whether its table or column exists, builds a DDL command
' fitted to the database class in mClasseBD, and jumps to a shared executor label that runs the
' command and advances the progress window. Before jumping, the pack pushes a code onto a local
' stack, and the executor pops that code to choose where to continue. On Oracle, each pack first
' makes sure the data and index tablespace names are known. fSvcPack717 runs no DDL of its own and
' calls fSvcPack621 and then fSvcPack697 in order.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ' Database classes (mClasseBD): 0 Access, 1 Oracle, 2 SQL Server.
    Private Const ClAccess As Short = 0
    Private Const ClOracle As Short = 1
    ''' <summary>
    ''' Only fSvcPack719 tests for this class, and it uses it to append extended-property statements
    ''' to its CREATE TABLE.
    ''' </summary>
    Private Const ClSQLServer As Short = 2
    ' fTpDado's last argument (pVirg): 3 nullability and separator, 4 nullability only (last column).
    Private Const DepoisColuna As Short = 3
    ''' <summary>
    ''' DepoisColuna goes on every ALTER column that has another column after it; FinalTabela goes
    ''' on the last column, right before sFP closes the command.
    ''' </summary>
    Private Const FinalTabela As Short = 4

    '-----------------------------------------------------------
    ' ATUALIZA PARA VERSAO 7.1.5
    '-----------------------------------------------------------
    Function fSvcPack715() As String
        ' Any runtime error, including one raised by Execute, lands in trata, which asks the user
        ' whether to go on past the failing statement.
        On Error GoTo trata

        ' Output da funcao
        fSvcPack715 = ""

        ' Declaracao de variaveis locais
        Dim sComando As String
        Dim intPos1 As Short, intPos2 As Short
        Dim sInc As String
        Dim sTexto As String
        Dim sTextoTabelas As String
        Dim sComTabela As String
        Dim iRetProgresso As Short
        Dim progresso As Double
        Dim contador As Short
        Dim fim As Boolean
        Dim sAP As String, sFP As String


        ' Declaracao para controle de execucao dos comando
        Dim scmdStack As New Stack(Of Integer)

        ' Barra de progressso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 715"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed command sets the bar to contador * progresso, so after the single command
        ' of a pack contador is 1 and the value is CShort(1 * 100) = 100.
        progresso = 100.0
        contador = 0
        oProg.CR_SetProgresso("Verificação", CShort(progresso * (1)))
        DoEvents6()

        ' Procedimento para possibilitar o usuario informar Tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTextoTabelas = "Solicitação Tablespaces"
            ' Show with 1 opens the dialog modally, so gfTSStatus is read only after the user
            ' closes it.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack715 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' ###########################################################################
        ' Inicio criacao - atualizacao
        ' ###########################################################################

        InicializaVariaveis(sTexto, sInc, sAP, sFP)

        '--------------------------------------------------------------
        ' Atualiza TIPO_PESSOA
        '--------------------------------------------------------------
        If fSeJaExisteColuna("TIPO_PESSOA", "tppImpCurriculo") = False Then

            ' Mostrando tabela sendo atualizada
            sTextoTabelas = "Alterando TIPO_PESSOA"

            ' sInc, sAP and sFP are set by InicializaVariaveis and wrap
            ' the column text, so that call must come before any command is built.
            sComando = "ALTER TABLE TIPO_PESSOA" & sInc & sAP

            ' This is the only column in the ALTER, so it takes FinalTabela and sFP follows it
            ' directly.
            sComando = sComando & "tppImpCurriculo " & fTpDado(TpCampo.Logico, 0, False, FinalTabela)
            ' Finaliza script sql
            sComando = sComando & sFP

            ' Executa SQL
            scmdStack.Push(1)
            ' Pushing 1 before the jump tells the executor to come back to Atualizadb. A jump with
            ' nothing pushed ends in error 3.
            GoTo comandosql

        End If

        ' FINALIZA A VERSÃO
Atualizadb:
        ' Control reaches this point either from the executor or directly when the column already
        ' exists, so running the pack again skips the ALTER.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack715 = ""

Finaliza:
        ' The error path also arrives here through Resume Finaliza, so the progress window is
        ' closed on that exit too.
        oProg.CR_Termina()
        Exit Function

trata:
        ' The message joins the error number, the description, the step label and the full SQL
        ' text, so the returned string shows which command failed.
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTextoTabelas & vbNewLine & sComando
        If MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues with the statement after the failing one. If Execute fails,
            ' the code goes on to the Access check, the progress update and the stack pop.
            Resume Next
        End If
        fSvcPack715 = sTexto

        ' Resume Finaliza clears the error state before closing the progress window, and the
        ' function returns the error text set just above.
        Resume Finaliza

comandosql:
        AtualizaPostgres(sComando)
        ' The command runs on mHdlADO after AtualizaPostgres has been called with the same text.
        mHdlADO.Execute(sComando)

        If mClasseBD = ClAccess Then
            ' On Access only a CREATE TABLE command reaches sSetPermiteStrNula, and ALTER commands
            ' skip it. The table name is cut from the end of the CREATE prefix up to the first "(" and trimmed.
            intPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            ' InStr returns 0 when the CREATE prefix is absent, so only CREATE TABLE commands go
            ' on to sSetPermiteStrNula.
            If intPos1 <> 0 Then
                intPos2 = InStr(sComando, "(")
                ' Say the prefix starts at 1 with length 13 and the first "(" is at 31. Mid then
                ' takes 31 - 1 - 13 = 17 characters starting at 14, which is the text between
                ' TABLE and "(", and Trim reduces it to the bare name.
                sComTabela = Trim(Mid(sComando, intPos1 + Len("CREATE " & mTableComplemento & " TABLE"), intPos2 - intPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sComTabela)
            End If
        End If

        ' Próximo
        contador += 1
        ' CR_SetProgresso's Boolean result is stored as 1 or 0 in iRetProgresso.
        If oProg.CR_SetProgresso(sTextoTabelas, CShort(contador * (progresso))) Then
            iRetProgresso = 1
        Else
            iRetProgresso = 0
        End If

        DoEvents6()

        ' An empty stack means the executor was entered with no return target, so error 3 is
        ' raised and handled in trata.
        If scmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped code picks the continuation: 1 resumes at Atualizadb, and any other value
        ' leaves with the current return value.
        Select Case scmdStack.Pop
            ' Final da versao, trata versão
            Case 1
                GoTo Atualizadb
            Case Else
                Exit Function

        End Select


    End Function

    '-----------------------------------------------------------
    ' ATUALIZA PARA VERSAO 7.1.6
    '-----------------------------------------------------------
    Function fSvcPack716() As String
        ' Uses the same error handling, progress setup and executor as the 7.1.5 pack, but creates
        ' a table instead of adding a column.
        On Error GoTo trata

        ' Output da funcao
        fSvcPack716 = ""

        ' Declaracao de variaveis locais
        Dim sComando As String
        Dim intPos1 As Short, intPos2 As Short
        Dim sInc As String
        Dim sTexto As String
        Dim sTextoTabelas As String
        Dim sComTabela As String
        Dim iRetProgresso As Short
        Dim progresso As Double
        Dim contador As Short
        Dim fim As Boolean
        Dim sAP As String, sFP As String


        ' Declaracao para controle de execucao dos comando
        Dim scmdStack As New Stack(Of Integer)

        ' Barra de progressso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 716"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        progresso = 100.0
        contador = 0
        oProg.CR_SetProgresso("Verificação", CShort(progresso * (1)))
        DoEvents6()

        ' Procedimento para possibilitar o usuario informar Tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTextoTabelas = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack716 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' ###########################################################################
        ' Inicio criacao - atualizacao
        ' ###########################################################################

        InicializaVariaveis(sTexto, sInc, sAP, sFP)

        '--------------------------------------------------------------
        ' Criando SINDICATO_PARAM_GERAIS
        '--------------------------------------------------------------
        If fSeJaExisteTabela("SINDICATO_PARAM_GERAIS") = False Then

            ' Mostrando tabela sendo atualizada
            sTextoTabelas = "Criando SINDICATO_PARAM_GERAIS"

            ' Criando a tabela contendo as colunas iniciais para iniciar o processo, além de definir as restrições, no caso a PK
            sComando = "CREATE " & mTableComplemento & " TABLE SINDICATO_PARAM_GERAIS "

            ' CREATE TABLE commands open their own parenthesis and do not use sInc, sAP or sFP,
            ' which wrap only the ALTER column lists.
            sComando = sComando & "("
            ' The two columns given True as the third fTpDado argument are the ones the primary
            ' key lists.
            sComando = sComando & "spgCodSindicato " & fTpDado(TpCampo.Caracter, 3, True)
            sComando = sComando & "spgCodParam " & fTpDado(TpCampo.Inteiro, 0, True)
            sComando = sComando & "spgDescricao " & fTpDado(TpCampo.Caracter, 100, False)
            sComando = sComando & "spgParametro " & fTpDado(TpCampo.Caracter, 100, False)
            ' Defini restricoes - PK
            sComando = sComando & "CONSTRAINT PK_SINDPARAM "
            sComando = sComando & "PRIMARY KEY(spgCodSindicato, spgCodParam) "
            ' Caso seja Oracle, define a tablespace do indice
            If mClasseBD = ClOracle Then
                ' On Oracle the index tablespace clause follows the key inside the parentheses,
                ' and the table tablespace comes after the closing one. Both names come from the
                ' tablespace prompt or from earlier settings.
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If

            ' Executa SQL
            scmdStack.Push(1)
            ' The executor pops 1 and resumes at Atualizadb after the CREATE.
            GoTo comandosql

        End If

        ' FINALIZA A VERSÃO
Atualizadb:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack716 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

trata:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTextoTabelas & vbNewLine & sComando
        If MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack716 = sTexto

        Resume Finaliza

comandosql:

        AtualizaPostgres(sComando)

        mHdlADO.Execute(sComando)

        If mClasseBD = ClAccess Then
            ' The prefix is found here, and the first "(" comes right after
            ' "SINDICATO_PARAM_GERAIS ". The cut-out text trims to SINDICATO_PARAM_GERAIS, which
            ' is passed to sSetPermiteStrNula.
            intPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            If intPos1 <> 0 Then
                intPos2 = InStr(sComando, "(")
                sComTabela = Trim(Mid(sComando, intPos1 + Len("CREATE " & mTableComplemento & " TABLE"), intPos2 - intPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sComTabela)
            End If
        End If

        ' Próximo
        contador += 1
        If oProg.CR_SetProgresso(sTextoTabelas, CShort(contador * (progresso))) Then
            iRetProgresso = 1
        Else
            iRetProgresso = 0
        End If

        DoEvents6()

        If scmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Only 1 is ever pushed in this function, so a normal run returns to Atualizadb.
        Select Case scmdStack.Pop
            ' Final da versao, trata versão
            Case 1
                GoTo Atualizadb
            Case Else
                Exit Function

        End Select


    End Function
    '-----------------------------------------------------------
    ' ATUALIZA PARA VERSAO 7.1.7
    '-----------------------------------------------------------
    Function fSvcPack717() As String
        ' This pack declares no command stack because it never jumps to the executor, and its work
        ' is done by the two calls below.
        On Error GoTo trata

        ' Output da funcao
        fSvcPack717 = ""

        ' Declaracao de variaveis locais
        Dim sComando As String
        Dim intPos1 As Short, intPos2 As Short
        Dim sInc As String
        Dim sTexto As String
        Dim sTextoTabelas As String
        Dim sComTabela As String
        Dim iRetProgresso As Short
        Dim progresso As Double
        Dim contador As Short
        Dim fim As Boolean
        Dim sAP As String, sFP As String

        ' Barra de progressso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 717"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        progresso = 100.0
        contador = 0
        oProg.CR_SetProgresso("Verificação", CShort(progresso * (1)))
        DoEvents6()

        ' Procedimento para possibilitar o usuario informar Tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTextoTabelas = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack717 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' ###########################################################################
        ' Inicio criacao - atualizacao
        ' ###########################################################################

        InicializaVariaveis(sTexto, sInc, sAP, sFP)

        ' The string each call returns is kept; a non-empty one ends this pack with that message.
        fSvcPack717 = fSvcPack621()
        ' A non-empty message from fSvcPack621 skips fSvcPack697 and goes to Finaliza, so the
        ' caller gets that message.
        If fSvcPack717 <> "" Then GoTo Finaliza
        fSvcPack717 = fSvcPack697()
        ' fSvcPack697 runs only when fSvcPack621 returned an empty string, and its message is
        ' handled the same way.
        If fSvcPack717 <> "" Then GoTo Finaliza

        ' FINALIZA A VERSÃO
Atualizadb:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Reached only when both called packs returned an empty string.
        fSvcPack717 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

trata:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTextoTabelas & vbNewLine & sComando
        If MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack717 = sTexto

        Resume Finaliza

comandosql:

        AtualizaPostgres(sComando)

        mHdlADO.Execute(sComando)

        If mClasseBD = ClAccess Then
            intPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            If intPos1 <> 0 Then
                intPos2 = InStr(sComando, "(")
                sComTabela = Trim(Mid(sComando, intPos1 + Len("CREATE " & mTableComplemento & " TABLE"), intPos2 - intPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sComTabela)
            End If
        End If

        ' Próximo
        contador += 1
        If oProg.CR_SetProgresso(sTextoTabelas, CShort(contador * (progresso))) Then
            iRetProgresso = 1
        Else
            iRetProgresso = 0
        End If

        DoEvents6()

        ' With no return stack here, the executor ends by raising error 3, which trata handles.
        Err.Raise(3)

    End Function

    '-----------------------------------------------------------
    ' ATUALIZA PARA VERSAO 7.1.8
    '-----------------------------------------------------------
    Function fSvcPack718() As String
        ' Same flow as the 7.1.5 pack, adding two columns to PESSOA_PESS in one ALTER.
        On Error GoTo trata

        ' Output da funcao
        fSvcPack718 = ""

        ' Declaracao de variaveis locais
        Dim sComando As String
        Dim intPos1 As Short, intPos2 As Short
        Dim sInc As String
        Dim sTexto As String
        Dim sTextoTabelas As String
        Dim sComTabela As String
        Dim iRetProgresso As Short
        Dim progresso As Double
        Dim contador As Short
        Dim fim As Boolean
        Dim sAP As String, sFP As String


        ' Declaracao para controle de execucao dos comando
        Dim scmdStack As New Stack(Of Integer)

        ' Barra de progressso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 718"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        progresso = 100.0
        contador = 0
        oProg.CR_SetProgresso("Verificação", CShort(progresso * (1)))
        DoEvents6()

        ' Procedimento para possibilitar o usuario informar Tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTextoTabelas = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack718 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' ###########################################################################
        ' Inicio criacao - atualizacao
        ' ###########################################################################

        InicializaVariaveis(sTexto, sInc, sAP, sFP)

        '--------------------------------------------------------------
        ' Altera  PESSOA_PESS.
        '--------------------------------------------------------------
        If fSeJaExisteColuna("PESSOA_PESS", "pesAcessaPortal") = False Then

            ' Mostrando tabela sendo atualizada
            sTextoTabelas = "Alterando PESSOA_PESS"

            ' Only pesAcessaPortal is tested, but this single command adds both columns.
            sComando = "ALTER TABLE PESSOA_PESS" & sInc & sAP

            ' DepoisColuna because pesAcessaPontoWeb follows; the last column takes FinalTabela
            ' before sFP closes the command.
            sComando = sComando & "pesAcessaPortal " & fTpDado(TpCampo.Logico, 0, False, DepoisColuna)
            sComando = sComando & "pesAcessaPontoWeb " & fTpDado(TpCampo.Logico, 0, False, FinalTabela)

            ' Finaliza script sql
            sComando = sComando & sFP

            ' Executa SQL
            scmdStack.Push(1)
            GoTo comandosql

        End If

        ' FINALIZA A VERSÃO
Atualizadb:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack718 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

trata:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTextoTabelas & vbNewLine & sComando
        If MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack718 = sTexto

        Resume Finaliza

comandosql:
        AtualizaPostgres(sComando)
        mHdlADO.Execute(sComando)

        If mClasseBD = ClAccess Then
            ' Being an ALTER, this command never matches the CREATE prefix, so on Access
            ' sSetPermiteStrNula is not called here.
            intPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            If intPos1 <> 0 Then
                intPos2 = InStr(sComando, "(")
                sComTabela = Trim(Mid(sComando, intPos1 + Len("CREATE " & mTableComplemento & " TABLE"), intPos2 - intPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sComTabela)
            End If
        End If

        ' Próximo
        contador += 1
        If oProg.CR_SetProgresso(sTextoTabelas, CShort(contador * (progresso))) Then
            iRetProgresso = 1
        Else
            iRetProgresso = 0
        End If

        DoEvents6()

        If scmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 resumes at Atualizadb; no other code is pushed in this function.
        Select Case scmdStack.Pop
            ' Final da versao, trata versão
            Case 1
                GoTo Atualizadb
            Case Else
                Exit Function

        End Select


    End Function
    '-----------------------------------------------------------
    ' CRIA TABELAS
    '   CST_PONTO_MOVEL
    ' PRIMARY KEY
    '   CST_PONTO_MOVEL
    ' UNIQUE KEY
    ' FOREIGN KEY
    ' ALTERACOES
    ' ESPECIAL
    '-----------------------------------------------------------
    Function fSvcPack719() As String
        ' Creates CST_PONTO_MOVEL, and on SQL Server adds description properties in the same
        ' Execute call.
        On Error GoTo trata

        ' Output da funcao
        fSvcPack719 = ""

        ' Declaracao de variaveis locais
        Dim sComando As String
        Dim intPos1 As Short, intPos2 As Short
        Dim sInc As String
        Dim sTexto As String
        Dim sTextoTabelas As String
        Dim sComTabela As String
        Dim iRetProgresso As Short
        Dim progresso As Double
        Dim contador As Short
        Dim fim As Boolean
        Dim sAP As String, sFP As String


        ' Declaracao para controle de execucao dos comando
        Dim scmdStack As New Stack(Of Integer)

        ' Barra de progressso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 719"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        progresso = 100.0
        contador = 0
        oProg.CR_SetProgresso("Verificação", CShort(progresso * (1)))
        DoEvents6()

        ' Procedimento para possibilitar o usuario informar Tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTextoTabelas = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack719 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' ###########################################################################
        ' Inicio criacao - atualizacao
        ' ###########################################################################

        InicializaVariaveis(sTexto, sInc, sAP, sFP)

        '--------------------------------------------------------------
        ' Criando tabela CST_PONTO_MOVEL
        '--------------------------------------------------------------
        If fSeJaExisteTabela("CST_PONTO_MOVEL") = False Then

            ' Mostrando tabela sendo atualizada
            sTextoTabelas = "Criando CST_PONTO_MOVEL"

            ' The "(" follows the table name, which lets the Access step cut the name out of this
            ' command.
            sComando = "CREATE " & mTableComplemento & " TABLE CST_PONTO_MOVEL ("

            ' CodPes, DataProc, Tipo, Status and ID get True; only the first three make up the
            ' primary key below.
            sComando = sComando & "CodPes " & fTpDado(TpCampo.Inteiro, 0, True)
            sComando = sComando & "DataProc " & fTpDado(TpCampo.DataPura, 0, True)
            sComando = sComando & "Tipo " & fTpDado(TpCampo.Logico, 0, True)
            sComando = sComando & "Status " & fTpDado(TpCampo.Logico, 0, True)
            sComando = sComando & "Empresa " & fTpDado(TpCampo.Caracter, 3, False)
            sComando = sComando & "Filial " & fTpDado(TpCampo.Logico, 0, False)
            sComando = sComando & "ID " & fTpDado(TpCampo.Inteiro, 0, True)
            sComando = sComando & "Name " & fTpDado(TpCampo.Caracter, 70, False)
            sComando = sComando & "CPF " & fTpDado(TpCampo.Caracter, 15, False)
            sComando = sComando & "PIS " & fTpDado(TpCampo.Caracter, 15, False)
            sComando = sComando & "CTPS " & fTpDado(TpCampo.Caracter, 25, False)
            sComando = sComando & "Cell " & fTpDado(TpCampo.Caracter, 20, False)
            sComando = sComando & "Email " & fTpDado(TpCampo.Caracter, 70, False)
            sComando = sComando & "DepName " & fTpDado(TpCampo.Caracter, 70, False)
            sComando = sComando & "IvrRoute " & fTpDado(TpCampo.Logico, 0, False)
            sComando = sComando & "TelAllow " & fTpDado(TpCampo.Caracter, 20, False)
            sComando = sComando & "CarNumber " & fTpDado(TpCampo.Caracter, 70, False)
            sComando = sComando & "State " & fTpDado(TpCampo.Caracter, 2, False)
            sComando = sComando & "DtAdmissao " & fTpDado(TpCampo.DataPura, 0, False)
            sComando = sComando & "ApiKey " & fTpDado(TpCampo.Caracter, 70, False)

            ' Defini restricoes - PK
            sComando = sComando & "Constraint PK_CST_PONTO_MOVEL "
            ' No space goes before the closing parenthesis or the Oracle USING INDEX clause,
            ' because each branch below supplies its own leading text.
            sComando = sComando & "Primary Key(CodPes, DataProc, Tipo)"
            ' Caso seja Oracle, define a tablespace do indice
            If mClasseBD = ClOracle Then
                ' The Oracle tablespace clauses are placed here in the same way as in the 7.1.6
                ' table.
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If

            ' Executa SQL
            scmdStack.Push(1)
            GoTo comandosql

        End If

        ' FINALIZA A VERSÃO
Atualizadb:
        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack719 = ""

Finaliza:
        oProg.CR_Termina()
        Exit Function

trata:
        sTexto = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTextoTabelas & vbNewLine & sComando
        If MsgBox6(sTexto & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack719 = sTexto

        Resume Finaliza

comandosql:
        ' AtualizaPostgres is called with the plain CREATE command, before the SQL Server property
        ' statements are appended below.
        AtualizaPostgres(sComando)

        ' The Access case adds nothing, SQL Server appends three property statements, and other
        ' classes run the CREATE alone.
        Select Case mClasseBD

            Case ClAccess

            Case ClSQLServer

                ' Level2 is null here, so this description is attached to the table itself.
                sComando = sComando & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = 'guarda agendamentos dos domandos a ser enviados ao ""REP"" e historico', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = 'cst_ponto_movel', @level2type = null, @level2name = null "
                ' This statement adds a description to the tipo column that lists its codes 1 to
                ' 5.
                sComando = sComando & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = '1 - Admissao / 2 - alteracao cadastro regpes / 3 - transf empresa saida / 4 - transf empresa entrada / 5 - rescisão', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = 'cst_ponto_movel', @level2type = N'COLUMN', @level2name = 'tipo'; "
                ' This statement adds a description to the status column: 0 pending, 1 processed.
                sComando = sComando & "; EXEC sys.sp_addextendedproperty  @name = N'MS_Description', @value = '0 - Pendente / 1 - processado', @level0type = N'Schema', @level0name = 'dbo', @level1type = N'Table',  @level1name = 'cst_ponto_movel', @level2type = N'COLUMN', @level2name = 'status' "

        End Select


        ' On SQL Server the CREATE and the three property calls go to the server as one text, so
        ' an error in any of them reaches trata with the whole text in sComando.
        mHdlADO.Execute(sComando)

        If mClasseBD = ClAccess Then
            ' For Access the command is the plain CREATE, so the name cut between TABLE and the
            ' first "(" trims to CST_PONTO_MOVEL.
            intPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            If intPos1 <> 0 Then
                intPos2 = InStr(sComando, "(")
                sComTabela = Trim(Mid(sComando, intPos1 + Len("CREATE " & mTableComplemento & " TABLE"), intPos2 - intPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sComTabela)
            End If
        End If

        ' Próximo
        contador += 1
        ' One command makes contador 1, so the bar reaches CShort(1 * 100) = 100.
        If oProg.CR_SetProgresso(sTextoTabelas, CShort(contador * (progresso))) Then
            iRetProgresso = 1
        Else
            iRetProgresso = 0
        End If

        DoEvents6()

        If scmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1, pushed before the jump, sends control back to Atualizadb to finish the pack.
        Select Case scmdStack.Pop
            ' Final da versao, trata versão
            Case 1
                GoTo Atualizadb
            Case Else
                Exit Function

        End Select


    End Function
End Module
