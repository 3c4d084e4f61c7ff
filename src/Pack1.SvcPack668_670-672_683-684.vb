' Applies a series of numbered schema updates (668, 670, 671, 672, 683 and 684) to the application
' database, one public function per update, each returning an empty string when it finishes or an
' error text when the user aborts. Every function follows the same path: it sets up the shared
' progress window oProg, asks for tablespaces when mClasseBD is 1 and either global is empty, gets
' SQL fragments from InicializaVariaveis, and then builds one statement in sSql for each change
' not yet present. For each statement it jumps to its local AtualizaBanco block, which runs
' AtualizaPostgres and mHdlADO.Execute, advances the bar and jumps back to the VoltaN label popped
' from wPilhaRetorno, emulating a subroutine call inside the function. Any error goes to Erro,
' where the user chooses between continuing and aborting.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80.GlobalChecagens
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Module Pack1


    '
    '   Alterar a tabela TRN_CURSO
    '   add coluna "crsValidade"
    '
    Public Function fSvcPack668() As String

        ' Failures anywhere below, including inside the AtualizaBanco block, land in Erro, which
        ' either resumes at the next statement or leaves through INFO.
        On Error GoTo Erro

        ' Holds the number of the VoltaN label to return to after AtualizaBanco; each GoTo
        ' AtualizaBanco in this module is preceded by exactly one Push, so the Pop there finds its
        ' id.
        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #668"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' wContador counts executed statements and wPercPasso is the percent each one is worth;
        ' with one possible statement the bar reads 50 at Verificação, 1 × 50 = 50 after the
        ' ALTER, then 100 at Setando Versão.
        wPercPasso = 50
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        ' Lets the progress window repaint before the possible modal tablespace dialog and the
        ' database work.
        VB6Methods.DoEvents6()

        ' The tablespace names are globals, so once both gsTSDADOS and gsTSINDEX hold a value,
        ' later updates skip the dialog.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            ' gfTSStatus is read after the modal dialog closes; when it is False no SQL runs, and
            ' CR_Termina is called here because this exit bypasses INFO.
            If gfTSStatus = False Then
                fSvcPack668 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        ' The existence check lets the update run again safely: when crsValidade is already there,
        ' nothing executes and control goes straight to Setando Versão.
        If Not fSeJaExisteColuna("TRN_CURSO", "crsValidade") Then
            wProcesso = "Alterando TRN_CURSO"
            ' wInc and wAP follow the table name and wFP closes the column list, so the exact
            ' ALTER syntax comes from InicializaVariaveis.
            sSql = "ALTER TABLE TRN_CURSO" & wInc &
                   wAP

            sSql = sSql & "crsValidade " & fTpDado(4, 0, False, 4)

            sSql = sSql & wFP

            ' AtualizaBanco pops this id and jumps to Volta1, so execution continues after the If
            ' whether or not the statement ran.
            wPilhaRetorno.Push(1)
            GoTo AtualizaBanco
Volta1:

        End If

        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Also reached when the user chose to continue past an error, in which case the function
        ' still returns an empty string.
        fSvcPack668 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        ' Combines the error number, its description, the step in wProcesso and the SQL text, so
        ' the dialog shows which statement failed.
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        ' Yes resumes at the statement after the failing one; if mHdlADO.Execute failed, control
        ' goes on to the permission check, the progress update and the Pop, returning to its
        ' VoltaN label as if the statement had succeeded.
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack668 = wMsgErro
        ' No turns the message into the return value and leaves through INFO, so the progress
        ' window is still closed.
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        ' Statements run one at a time on the shared ADO connection, each with its own chance to
        ' fail and be resumed.
        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            ' Only a CREATE TABLE statement matches the marker, so ALTER statements skip the
            ' permission step.
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        If wPilhaRetorno.Count = 0 Then
            ' Control can arrive here without a pending id only if something jumps to
            ' AtualizaBanco without a Push; VB error 3 is then raised and reported through Erro.
            Err.Raise(3)
        End If

        ' Every id pushed in the function needs a matching Case; an id without one falls through
        ' to Exit Function, skipping the rest of the update and CR_Termina.
        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1

        End Select

        Exit Function

    End Function

    ' Criar tabela CES_TIPO_APROVADOR
    ' Alterar a tabela RGL_LOG_APROVACAO

    Public Function fSvcPack670() As String

        On Error GoTo Erro

        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 670"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Up to four statements run, each worth 25 percent: 25, 50, 75, 100. Skipped steps leave
        ' the bar short, e.g. if the table and column both exist, only the DELETE and INSERT run
        ' and it ends at 50.
        wPercPasso = 100 / 4
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            If gfTSStatus = False Then
                fSvcPack670 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        '   CREATE TABLE CES_TIPO_APROVADOR (
        If Not fSeJaExisteTabela("CES_TIPO_APROVADOR") Then
            wProcesso = "Criando CES_TIPO_APROVADOR"
            ' The same "CREATE " & mTableComplemento & " TABLE" text is searched for in
            ' AtualizaBanco to extract the table name, so both concatenations must stay identical.
            sSql = "CREATE " & mTableComplemento & " TABLE CES_TIPO_APROVADOR ("
            ' Each fTpDado call appends one column definition; the four key columns pass True as
            ' the third argument and TipoAprovador passes False.
            sSql = sSql & "CodUsuario " & fTpDado(10, 15, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSql = sSql & "TipoAprovador " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Constraint PK_TIPOAPR "
            ' The primary key spans the first four columns, so each combination of them can hold
            ' only one TipoAprovador row.
            sSql = sSql & "Primary Key(CodUsuario, CodEmpresa, NroFilial, CodLotacao)"

            ' When mClasseBD is 1, the key index goes to gsTSINDEX and the table to gsTSDADOS, the
            ' values collected earlier; otherwise only the closing parenthesis is added.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            wPilhaRetorno.Push(1)
            GoTo AtualizaBanco
Volta1:

        End If

        '   Alterar a tabela RGL_LOG_APROVACAO
        If Not fSeJaExisteColuna("RGL_LOG_APROVACAO", "UsuarioAprovador03") Then
            ' Only UsuarioAprovador03 is checked, yet the statement adds nine columns, so a table
            ' that has that column but lacks any of the others is left unchanged.
            wProcesso = "Alterando RGL_LOG_APROVACAO"
            sSql = "ALTER TABLE RGL_LOG_APROVACAO" & wInc &
                   wAP
            ' Every column but the last passes 3 as the fourth fTpDado argument, and AvalDesemp3
            ' passes 4, the value each single-column change in this module uses for its only
            ' column.
            sSql = sSql & "UsuarioAprovador03 " & fTpDado(10, 15, False, 3)
            sSql = sSql & "LogPessoal0 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "LogPessoal1 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "LogPessoal2 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "LogPessoal3 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "AvalDesemp0 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "AvalDesemp1 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "AvalDesemp2 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "AvalDesemp3 " & fTpDado(10, 250, False, 4)

            sSql = sSql & wFP

            wPilhaRetorno.Push(2)
            GoTo AtualizaBanco
Volta2:

        End If

        ' The DELETE and INSERT have no existence check and run on every execution of this update.
        wProcesso = "Atualizando Características..."
        ' Deleting first means running the update again leaves one NVLIDIOM header rather than a
        ' second copy.
        sSql = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='NVLIDIOM'"

        wPilhaRetorno.Push(3)
        GoTo AtualizaBanco
Volta3:

        ' With no column list, the four values must match the number and order of
        ' CARACTERISTICA_HEADER's columns.
        sSql = "INSERT INTO CARACTERISTICA_HEADER VALUES ('NVLIDIOM','Nível do Idioma',1,NULL)"

        wPilhaRetorno.Push(4)
        GoTo AtualizaBanco
Volta4:

        ' There is no Setando Versão call in this function, so the bar finishes at 25 times the
        ' number of statements that ran.
        fSvcPack670 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        ' Choosing Yes after the DELETE fails still runs the INSERT, because Resume Next continues
        ' through AtualizaBanco and returns to Volta3.
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack670 = wMsgErro
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                ' Takes the text between the end of the marker and the first parenthesis: for "…
                ' TABLE CES_TIPO_APROVADOR (" that is " CES_TIPO_APROVADOR ", trimmed to the table
                ' name. The length i2 - i1 - Len(marker) requires the first "(" to come after the
                ' marker.
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        If wPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Ids 1 and 2 are pushed only when their table or column is missing, while 3 and 4 are
        ' always pushed, so every path reaches Volta4.
        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1
            Case 2
                GoTo Volta2
            Case 3
                GoTo Volta3
            Case 4
                GoTo Volta4

        End Select

        Exit Function

    End Function

    '  Alterar a tabela CRL_OUTRA_EXPERIENCIA
    '  add coluna "Status"

    Public Function fSvcPack671() As String

        On Error GoTo Erro

        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 671"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With one statement worth 100, the bar already reads 100 at Verificação and stays there
        ' through the ALTER.
        wPercPasso = 100
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            If gfTSStatus = False Then
                fSvcPack671 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        '   Alterar a tabela CRL_OUTRA_EXPERIENCIA
        If Not fSeJaExisteColuna("CRL_OUTRA_EXPERIENCIA", "Status") Then
            ' wProcesso labels both the progress bar and any error message, so it is set before
            ' the SQL is built.
            wProcesso = "Alterando CRL_OUTRA_EXPERIENCIA"
            sSql = "ALTER TABLE CRL_OUTRA_EXPERIENCIA" & wInc &
                   wAP

            sSql = sSql & "Status " & fTpDado(3, 0, False, 4)

            sSql = sSql & wFP

            ' Volta1 sits inside the If, so control returns there and then continues to Setando
            ' Versão.
            wPilhaRetorno.Push(1)
            GoTo AtualizaBanco
Volta1:

        End If

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack671 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        ' If Yes is chosen after a failed ALTER, the function still reaches Setando Versão and
        ' returns an empty string, even though the column was not added.
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack671 = wMsgErro
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                ' For this ALTER-only update the marker is never found, so this extraction does
                ' not run.
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        If wPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Only id 1 is ever pushed here, so a single Case is enough.
        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1

        End Select

        Exit Function

    End Function

    '   Alterar a tabela FIN_SERIEPAGTO
    '   add coluna "CodAlternativo" varchar(50)

    Public Function fSvcPack672() As String

        On Error GoTo Erro

        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 672"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' A single possible statement, so each executed statement moves the bar by the full 100.
        wPercPasso = 100
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            If gfTSStatus = False Then
                fSvcPack672 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        '   Alterar a tabela FIN_SERIEPAGTO
        If Not fSeJaExisteColuna("FIN_SERIEPAGTO", "CodAlternativo") Then
            ' Set before the SQL is built so that an error in fTpDado or Execute reports this
            ' step.
            wProcesso = "Alterando FIN_SERIEPAGTO"
            sSql = "ALTER TABLE FIN_SERIEPAGTO" & wInc &
                   wAP

            ' Uses fTpDado(10, 50, False, 4), the same arguments as CodAlternativo on
            ' FIN_FORNECFIN in update 683, so both tables get the same column definition.
            sSql = sSql & "CodAlternativo " & fTpDado(10, 50, False, 4)

            sSql = sSql & wFP

            wPilhaRetorno.Push(1)
            GoTo AtualizaBanco
Volta1:

        End If

        ' Runs whether CodAlternativo was added now or already existed.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack672 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack672 = wMsgErro
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        ' AtualizaPostgres receives the same sSql just before it is executed.
        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        ' The same guard as in the other updates: an empty stack raises error 3 instead of jumping
        ' to an unknown label.
        If wPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1

        End Select

        Exit Function

    End Function

    '   Alterar a tabela FIN_FORNECFIN
    '   add coluna "CodAlternativo" varchar(50)

    Public Function fSvcPack683() As String

        On Error GoTo Erro

        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 683"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With one statement at 100 percent, the bar reads full from Verificação onward.
        wPercPasso = 100
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            If gfTSStatus = False Then
                fSvcPack683 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        '   Alterar a tabela FIN_FORNECFIN
        If Not fSeJaExisteColuna("FIN_FORNECFIN", "CodAlternativo") Then
            ' The column name matches the one added to FIN_SERIEPAGTO in update 672; each table is
            ' checked on its own, so either update can run first.
            wProcesso = "Alterando FIN_FORNECFIN"
            sSql = "ALTER TABLE FIN_FORNECFIN" & wInc &
                   wAP

            sSql = sSql & "CodAlternativo " & fTpDado(10, 50, False, 4)

            sSql = sSql & wFP

            wPilhaRetorno.Push(1)
            ' After the Execute, AtualizaBanco pops 1 and returns to Volta1 just below.
            GoTo AtualizaBanco
Volta1:

        End If

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack683 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack683 = wMsgErro
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        ' If this ALTER fails and the user chooses No, the error text becomes the return value and
        ' CR_Termina still runs through INFO.
        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        If wPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1

        End Select

        Exit Function

    End Function

    '   Alterar a tabela 	SAU_CIPA_ATIVIDADES
    '   add coluna "csaCodPessoa" integer NULL
    '
    Public Function fSvcPack684() As String

        On Error GoTo Erro

        Dim wPilhaRetorno As New Stack(Of Integer)
        Dim sSql As String = ""

        Dim i1 As Short
        Dim i2 As Short

        Dim wAlt As String = ""

        Dim wNomeTabela As String = ""
        Dim wMsgErro As String = ""
        Dim wProcesso As String = ""

        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        Dim wContador As Short
        Dim wPercPasso As Double

        ' Processo inicial, ativando a barra de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 684"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' As in 671 to 683, one statement is worth the whole bar.
        wPercPasso = 100
        wContador = 0

        ' Barra de progresso em 1%
        oProg.CR_SetProgresso("Verificação", wPercPasso * 1)

        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            wProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) ' Oracle necessita passar as Tablespaces

            If gfTSStatus = False Then
                fSvcPack684 = "Tablespaces não informadas!"
                Call oProg.CR_Termina()
                Exit Function
            End If
        End If

        '   Inicializando as variáveis
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        '   Alterar a tabela SAU_CIPA_ATIVIDADES
        If Not fSeJaExisteColuna("SAU_CIPA_ATIVIDADES", "csaCodPessoa") Then
            wProcesso = "Alterando SAU_CIPA_ATIVIDADES"
            ' The fragments are joined here in the same order as the other updates: table name,
            ' wInc, wAP, column definitions, wFP.
            sSql = "ALTER TABLE SAU_CIPA_ATIVIDADES" & wInc & wAP

            ' csaCodPessoa uses fTpDado(4, 0, False, 4), the same arguments as crsValidade in
            ' update 668, so both columns get the same definition.
            sSql = sSql & "csaCodPessoa " & fTpDado(4, 0, False, 4)

            sSql = sSql & wFP

            wPilhaRetorno.Push(1)
            GoTo AtualizaBanco
Volta1:

        End If

        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack684 = ""

        '   Concluindo função
INFO:
        Call oProg.CR_Termina()
        Exit Function

        ' Tratamento de erro
Erro:
        wMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " &
            wProcesso & vbCrLf & sSql
        If VB6Methods.MsgBox6(wMsgErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack684 = wMsgErro
        Resume INFO

        '   Execução de comandos SQL - Desvio de fluxo.....
AtualizaBanco:

        '   Atualização do Banco....

        ' Nome da Tabela para acertar permissões - varrendo sSql
        Call AtualizaPostgres(sSql)

        ' When this ALTER runs, the permission step below is skipped because sSql holds no CREATE
        ' TABLE text.
        mHdlADO.Execute(sSql)

        ' Acerto de Permissões
        If mClasseBD = 0 Then
            '   Verificação da existencia das tabelas
            i1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If i1 <> 0 Then
                i2 = InStr(sSql, "(")
                wNomeTabela = Trim(Mid(sSql, i1 + Len("CREATE " & mTableComplemento & " TABLE"), i2 - i1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(wNomeTabela)
            End If
        End If

        wContador = wContador + 1
        i1 = oProg.CR_SetProgresso(wProcesso, wContador * wPercPasso)

        VB6Methods.DoEvents6()

        If wPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Popping 1 returns to Volta1; no other id is pushed in this function.
        Select Case (wPilhaRetorno.Pop())

            Case 1
                GoTo Volta1

        End Select

        ' Reached only if a popped id has no Case; it returns without calling CR_Termina.
        Exit Function

    End Function

End Module
