Option Strict Off
Option Explicit On

Imports CRLibFAD80
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Returns "" when every missing object was created or none was needed; otherwise it returns
    ''' the message to show the caller, either the tablespace message or the error text the user
    ''' chose not to continue past.
    ''' </summary>
    Function fSvcPack589() As String

        'Atualização 589 - cria TPCUSTAC e SAU_POS_ACID_TRAB_CUSTO

        Const cT As Byte = 54
        On Error GoTo TrataErro

        Dim sSQL As String

        Dim iPos As Short, LFB As Short
        Dim sTableAnt As String
        Dim sEtapa As String

        Dim sMaquina As String, sMsgErro As String, iHdlReg As Short
        Dim iStep As Short, sPermSt As String

        Dim lAcerto As Double
        Dim sCmdDelete As String

        Dim sInc As String, sAlt As String, sAP As String, sFP As String

        Dim SvcPackPilha As New Stack(Of Integer)

        fSvcPack589 = ""

        sSQL = ""

        'Coloque os índices das atualizações nesta pilha
        '---> Se for colocado pilha.Push(1) ao final desta, o passo de atualização 1 será acionado.
        '---> Se for colocado pilha.Push(2) ao final desta, o passo de atualização 1 será acionado (primeiro) e depois o 2.
        '---> Nunca inclua atualizações abaixo do 1 na pilha.

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 589"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        lAcerto = 100 / 2
        iStep = 0

        oProg.CR_SetProgresso("Verificação", CShort(lAcerto * 1))
        ' DoEvents lets the progress window repaint before the blocking statements run.
        VB6Methods.DoEvents6()

        ' Tablespace names are needed only when mClasseBD = 1, because only then do the CREATE
        ' statements add tablespace clauses. If either name is empty the form is shown, and if
        ' gfTSStatus stays False the function returns before any step runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sEtapa = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack589 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Determina caracterísitcas da SQL
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Criando TPCUSTAC
        If fSeJaExisteTabela("TPCUSTAC") = False Then   '*** 1
            ' Each step runs only when its table is missing, so the pack can be run again. When
            ' TPCUSTAC already exists, control falls through to label 1.
            sEtapa = "Criando TPCUSTAC"

            sSQL = "CREATE " & mTableComplemento & " TABLE TPCUSTAC ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)

            sSQL = sSQL & "Constraint PK_TPCUSTAC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' The push must come before the jump, because the shared CriandoTabela block has no
            ' other way of knowing which step to return to.
            SvcPackPilha.Push(1)
            GoTo CriandoTabela
        End If

1:      'SAU_POS_ACID_TRAB_CUSTO
        If fSeJaExisteTabela("SAU_POS_ACID_TRAB_CUSTO") = False Then
            sEtapa = "Criando SAU_POS_ACID_TRAB_CUSTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_POS_ACID_TRAB_CUSTO "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataInicioAfast " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "TipoAfastamento " & fTpDado(10, 2, True, 0)
            sSQL = sSQL & "DataOcorrencia " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "CodigoCusto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "ValorCusto " & fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_SAUPACCUSTO "
            ' The key allows one cost per person, leave start, leave type, occurrence date and
            ' cost code; a second row with the same five values is rejected.
            sSQL = sSQL & "Primary Key(CodPessoa, DataInicioAfast, TipoAfastamento, DataOcorrencia, CodigoCusto)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            SvcPackPilha.Push(2)
            GoTo CriandoTabela
        End If

Vazio:
        fSvcPack589 = ""

TerminaCRProg:
        oProg.CR_Termina()

        Exit Function

' Resume Next carries on after the failing statement, so a failed Execute still updates the
' progress and pops the stack, and the next step is still tried. Answering No returns the message
' and still closes the progress window.
TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sEtapa & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack589 = sMsgErro
            Resume TerminaCRProg
        End If

CriandoTabela:

        'Atualiza postgres
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            'Puxa nome tabela
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            ' Only CREATE statements match here, and only when mClasseBD = 0. The ALTER in
            ' fSvcPack591 never contains "CREATE", so for it iPos is 0 and this block does
            ' nothing.
            If iPos <> 0 Then
                LFB = InStr(sSQL, "(")
                sTableAnt = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), LFB - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableAnt)
            End If
        End If

SvcPack:
        iStep = iStep + 1
        ' With lAcerto = 100 / 2, the first executed step reports 50 and a second step in the same
        ' function reports 100.
        iPos = oProg.CR_SetProgresso(sEtapa, CShort(iStep * lAcerto))
        VB6Methods.DoEvents6()

        'Se tiver atualização a fazer, irá repetir o arquivo de atualização na
        'linha de atualização equivalente
        If SvcPackPilha.Count = 0 Then
            ' Every jump into the shared block is preceded by a Push, so on the paths shown the
            ' stack is not empty here.
            Err.Raise(3)  'Erro 3 útil para parar a execução, caso não tenha atualização na pilha.
        End If
        ' Each step pushes the point to resume at before jumping to the shared block, so the
        ' popped value picks the next step: 1 goes on to the SAU_POS_ACID_TRAB_CUSTO check, and 2
        ' ends at Vazio.
        Select Case SvcPackPilha.Pop()
            Case 1
                GoTo 1          'Criando TPCUSTAC
            Case 2
                GoTo Vazio      'Criando SAU_POS_ACID_TRAB_CUSTO
        End Select

PróximoPasso:


    End Function

    Function fSvcPack591() As String

        'Atualização 591 - Criação Campo CES_QL_VAGA

        Const cT As Byte = 54
        On Error GoTo TrataErro

        Dim sSQL As String

        Dim iPos As Short, LFB As Short
        Dim sTableAnt As String
        Dim sEtapa As String

        Dim sMaquina As String, sMsgErro As String, iHdlReg As Short
        Dim iStep As Short, sPermSt As String

        Dim lAcerto As Double
        Dim sCmdDelete As String

        Dim sInc As String, sAlt As String, sAP As String, sFP As String

        Dim SvcPackPilha As New Stack(Of Integer)

        fSvcPack591 = ""

        sSQL = ""

        'Coloque os índices das atualizações nesta pilha
        '---> Se for colocado pilha.Push(1) ao final desta, o passo de atualização 1 será acionado.
        '---> Se for colocado pilha.Push(2) ao final desta, o passo de atualização 1 será acionado (primeiro) e depois o 2.
        '---> Nunca inclua atualizações abaixo do 1 na pilha.

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 591"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        lAcerto = 100
        iStep = 0

        oProg.CR_SetProgresso("Verificação", CShort(lAcerto * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sEtapa = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack591 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Determina caracterísitcas da SQL
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The column is added only when it is missing, so running this pack again does not alter
        ' the table twice.
        If fSeJaExisteColuna("CES_QL_VAGA", "CodRequisitante") = False Then   '*** 1
            sEtapa = "Alterando CES_QL_VAGA"

            ' sInc, sAP and sFP are filled by InicializaVariaveis, so that call must stay
            ' before this statement is built.
            sSQL = "ALTER TABLE CES_QL_VAGA" & sInc & sAP
            sSQL = sSQL & "CodRequisitante " & fTpDado(4, 0, False, 2)
            sSQL = sSQL & sFP
            SvcPackPilha.Push(1)
            GoTo AlterandoTabela
        End If

1:      'Setando versão
Vazio:

        oProg.CR_SetProgresso("Setando Versão", 100)


        fSvcPack591 = ""

TerminaCRProg:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sEtapa & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack591 = sMsgErro
            Resume TerminaCRProg
        End If

AlterandoTabela:

        'Atualiza postgres
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            'Puxa nome tabela
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            ' The statement here is always an ALTER, so this test is always false and
            ' sSetPermiteStrNula is not called.
            If iPos <> 0 Then
                LFB = InStr(sSQL, "(")
                sTableAnt = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), LFB - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableAnt)
            End If
        End If

SvcPack:
        iStep = iStep + 1
        iPos = oProg.CR_SetProgresso(sEtapa, CShort(iStep * lAcerto))
        VB6Methods.DoEvents6()

        'Se tiver atualização a fazer, irá repetir o arquivo de atualização na
        'linha de atualização equivalente
        If SvcPackPilha.Count = 0 Then
            Err.Raise(3)  'Erro 3 útil para parar a execução, caso não tenha atualização na pilha.
        End If
        Select Case SvcPackPilha.Pop()
            Case 1
                ' The new column is the only step in this pack, so Case 1 goes straight to Vazio.
                GoTo Vazio      'alterando CES_QL_VAGA
        End Select
PróximoPasso:


    End Function

    Function fSvcPack592() As String

        'Atualização 592 - CriaWEB_MENU_FAVORITOS

        Const cT As Byte = 54
        On Error GoTo TrataErro

        Dim sSQL As String

        Dim iPos As Short, LFB As Short
        Dim sTableAnt As String
        Dim sEtapa As String

        Dim sMaquina As String, sMsgErro As String, iHdlReg As Short
        Dim iStep As Short, sPermSt As String

        Dim lAcerto As Double
        Dim sCmdDelete As String

        Dim sInc As String, sAlt As String, sAP As String, sFP As String

        Dim SvcPackPilha As New Stack(Of Integer)

        fSvcPack592 = ""

        sSQL = ""

        'Coloque os índices das atualizações nesta pilha
        '---> Se for colocado pilha.Push(1) ao final desta, o passo de atualização 1 será acionado.
        '---> Se for colocado pilha.Push(2) ao final desta, o passo de atualização 1 será acionado (primeiro) e depois o 2.
        '---> Nunca inclua atualizações abaixo do 1 na pilha.

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 592"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        lAcerto = 100
        iStep = 0

        oProg.CR_SetProgresso("Verificação", CShort(lAcerto * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sEtapa = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack592 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Determina caracterísitcas da SQL
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If fSeJaExisteTabela("WEB_MENU_FAVORITOS") = False Then   '*** 1
            sEtapa = "Criando WEB_MENU_FAVORITOS"

            sSQL = "CREATE " & mTableComplemento & " TABLE WEB_MENU_FAVORITOS ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "IndiceItem " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CaminhoItem " & fTpDado(10, 40, False, 0)
            sSQL = sSQL & "NomeItem " & fTpDado(10, 30, False, 0)

            sSQL = sSQL & "Constraint PK_WEBMENU_FAV "
            ' Each person can hold each IndiceItem only once; a repeated pair is rejected by the
            ' key.
            sSQL = sSQL & "Primary Key(CodPessoa, IndiceItem)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            SvcPackPilha.Push(1)
            GoTo CriandoTabela
        End If

1:      'Setando versão
Vazio:

        oProg.CR_SetProgresso("Setando Versão", 100)


        fSvcPack592 = ""

TerminaCRProg:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sEtapa & vbCrLf & sSQL
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack592 = sMsgErro
            Resume TerminaCRProg
        End If

CriandoTabela:

        'Atualiza postgres
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            'Puxa nome tabela
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                LFB = InStr(sSQL, "(")
                sTableAnt = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), LFB - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableAnt)
            End If
        End If

SvcPack:
        iStep = iStep + 1
        iPos = oProg.CR_SetProgresso(sEtapa, CShort(iStep * lAcerto))
        VB6Methods.DoEvents6()

        'Se tiver atualização a fazer, irá repetir o arquivo de atualização na
        'linha de atualização equivalente
        If SvcPackPilha.Count = 0 Then
            Err.Raise(3)  'Erro 3 útil para parar a execução, caso não tenha atualização na pilha.
        End If
        Select Case SvcPackPilha.Pop()
            Case 1
                ' The favourites table is the only step in this pack, so Case 1 goes straight to
                ' Vazio.
                GoTo Vazio      'Criando WEB_MENU_FAVORITOS
        End Select
PróximoPasso:

    End Function

End Module
