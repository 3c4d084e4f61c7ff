' Schema update steps 758, 759 and 760 create missing tables, and in 760 drop and recreate two
' tables, while driving the shared progress window oProg. Each function checks whether a table
' exists, builds a CREATE or DROP statement in sSQL, pushes a step number onto a local stack and
' jumps to the shared PROXIMO_PASSO block. That block executes the statement through mHdlADO,
' advances the progress bar and pops the number to jump back to the next check. When mClasseBD is
' 1, the tablespace names gsTSDADOS and gsTSINDEX must be known first, because every CREATE
' appends them. Each function returns an empty string when it reaches its end, or an error text
' when the user stops after a failure or the tablespaces stay missing.
Imports VBLibrary.VB6Methods

Partial Module Pack2

    ''' <summary>
    ''' Creates SAU_SESMT_QIII, SAU_SESMT_QIV, SAU_SESMT_QV and SAU_SESMT_QVI in that order, each
    ''' only when fSeJaExisteTabela reports it missing; returns "" when the last check is passed, or
    ''' the error text if the user stops after a failure.
    ''' </summary>
    Public Function fSvcPack758() As String

        '000000-BD SQL SERVER
        '000000-BD POSTGRES

        Dim Pilha As New Stack(Of Integer)
        ' From here on any runtime error, including a failed Execute, goes to Erro_Rotina, which
        ' lets the user resume at the next statement or abort.
        On Error GoTo Erro_Rotina

        ' sSQL and sTab hold the current statement and step label; Erro_Rotina copies both into
        ' the error text, so each step sets them before anything can fail.
        Dim sSQL As String = ""
        Dim iniTabela, fimTabela As Short
        Dim sTab As String = "", sConfTab As String = ""
        Dim sErro As String = ""
        Dim contProc As Short
        Dim fator As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 758"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' fator is the percentage per step: 100 / 4 = 25, one share for each of the four tables.
        fator = 100 / 4
        contProc = 0
        oProg.CR_SetProgresso("Verificação", 1 * fator)
        DoEvents6()

        ' On mClasseBD = 1 every CREATE below appends both tablespace names, so they are requested
        ' first through the SPTablespace form, shown modally, when either is empty; gfTSStatus is
        ' read after it closes.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' Returns before TERMINAR, so the progress window is closed here.
                fSvcPack758 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If



        '------------------------------
        'inicializa
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'SAU_SESMT_QIII
        If Not (fSeJaExisteTabela("SAU_SESMT_QIII")) Then
            sTab = "Criando SAU_SESMT_QIII"
            ' The columns passed True to fTpDado are exactly the ones named in the primary key
            ' below; all other columns pass False.
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_SESMT_QIII ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "Ano " & fTpDado(4, 0, True)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True)

            sSQL = sSQL & "Responsavel " & fTpDado(10, 40, False)
            sSQL = sSQL & "NumAbsol " & fTpDado(4, 0, False)
            sSQL = sSQL & "NumAbsolComAfastMen15 " & fTpDado(4, 0, False)
            sSQL = sSQL & "NumAbsolComAfastMai15 " & fTpDado(4, 0, False)
            sSQL = sSQL & "NumAbsolSemAfast " & fTpDado(4, 0, False)
            sSQL = sSQL & "IndRelTotEmp " & fTpDado(4, 0, False)

            sSQL = sSQL & "DiasHomPerd " & fTpDado(4, 0, False)
            sSQL = sSQL & "TaxaFrequencia " & fTpDado(4, 0, False)
            sSQL = sSQL & "Obitos " & fTpDado(4, 0, False)
            sSQL = sSQL & "IndAvalGrav " & fTpDado(4, 0, False)
            ' The constraint closes the column list; for mClasseBD = 1 the index tablespace clause
            ' stays inside the parentheses and the data tablespace follows the closing one,
            ' otherwise only ")" is added.
            sSQL = sSQL & "Constraint PK_SESMTQIII "
            sSQL = sSQL & "Primary Key(CodEmpresa, Ano, NroFilial, CodLotacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            ' PROXIMO_PASSO is shared by every step, so the number pushed here is the place to
            ' come back to: PROXIMO_PASSO pops it and jumps to PROXIMO_PASSO_1. One number is
            ' pushed per executed statement and popped right after, so the stack holds at most one
            ' entry.
            Pilha.Push(1)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_1 : End If

' Reached either directly when SAU_SESMT_QIII already exists or from PROXIMO_PASSO after popping
' 1.
PROXIMO_PASSO_1:

        'SAU_SESMT_QIV
        If Not (fSeJaExisteTabela("SAU_SESMT_QIV")) Then
            sTab = "Criando SAU_SESMT_QIV"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_SESMT_QIV ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "Ano " & fTpDado(4, 0, True)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True)

            sSQL = sSQL & "TipoDoenca " & fTpDado(10, 20, True)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True)
            sSQL = sSQL & "NumAbsCasos " & fTpDado(4, 0, False)
            sSQL = sSQL & "SetorAtivPort " & fTpDado(10, 20, False)
            sSQL = sSQL & "NumRelCasos " & fTpDado(4, 0, False)
            sSQL = sSQL & "Obitos " & fTpDado(4, 0, False)
            sSQL = sSQL & "NumTrabTranSet " & fTpDado(4, 0, False)
            sSQL = sSQL & "NumTrabInc " & fTpDado(4, 0, False)
            sSQL = sSQL & "Constraint PK_QUADROIV "
            sSQL = sSQL & "Primary Key(CodEmpresa, Ano, NroFilial, CodLotacao, TipoDoenca, CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            Pilha.Push(2)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_2 : End If

PROXIMO_PASSO_2:

        'SAU_SESMT_QV 
        If Not (fSeJaExisteTabela("SAU_SESMT_QV")) Then
            sTab = "Criando SAU_SESMT_QV"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_SESMT_QV ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "Ano " & fTpDado(4, 0, True)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True)

            sSQL = sSQL & "TipoDoenca " & fTpDado(10, 20, True)
            sSQL = sSQL & "AgentesIdentif " & fTpDado(10, 20, False)
            sSQL = sSQL & "Intensidade " & fTpDado(10, 20, False)
            sSQL = sSQL & "NumTrabExp " & fTpDado(4, 0, False)
            sSQL = sSQL & "Constraint PK_SESMTQV "
            sSQL = sSQL & "Primary Key(CodEmpresa, Ano, NroFilial, CodLotacao, TipoDoenca)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            Pilha.Push(3)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_3 : End If

PROXIMO_PASSO_3:

        'SAU_SESMT_QVI 
        If Not (fSeJaExisteTabela("SAU_SESMT_QVI")) Then
            sTab = "Criando SAU_SESMT_QVI"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_SESMT_QVI ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "Ano " & fTpDado(4, 0, True)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True)

            sSQL = sSQL & "TipoDoenca " & fTpDado(10, 20, True)
            sSQL = sSQL & "NumAcidentes " & fTpDado(4, 0, False)
            sSQL = sSQL & "PerdaMatAval " & fTpDado(10, 20, False)
            sSQL = sSQL & "AcidVitima " & fTpDado(10, 20, False)
            sSQL = sSQL & "Observacoes " & fTpDado(10, 250, False)
            sSQL = sSQL & "Constraint PK_SESMTQVI "
            sSQL = sSQL & "Primary Key(CodEmpresa, Ano, NroFilial, CodLotacao, TipoDoenca)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            ' The last step pushes 4 and falls through to the GoTo below; when SAU_SESMT_QVI
            ' already exists the Else skips execution and goes straight to the successful exit.
            Pilha.Push(4)
        Else : GoTo SAIDA_FUNCAO : End If

        GoTo PROXIMO_PASSO
SAIDA_FUNCAO:
        ' Success result; the abort path enters at TERMINAR instead, so its error text is not
        ' overwritten here.
        fSvcPack758 = ""
TERMINAR:
        oProg.CR_Termina()
        Exit Function
Erro_Rotina:
        ' The message carries the error number, the description, the step label and the full
        ' statement; for example, a failed CREATE of SAU_SESMT_QIV shows "Processo: Criando
        ' SAU_SESMT_QIV" followed by its SQL.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTab & vbCrLf & sSQL
        ' Yes resumes at the statement after the failing one; when Execute failed, this continues
        ' inside PROXIMO_PASSO, so the step is still counted and the stack still sends control on
        ' to the next table.
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack758 = sErro
        ' No makes the error text the result and goes to TERMINAR, closing the progress window
        ' without passing SAIDA_FUNCAO.
        Resume TERMINAR



' Shared execution block for every step; it expects sSQL and sTab to be set and a step number to
' have been pushed.
PROXIMO_PASSO:

        'inclui no batch
        Call AtualizaPostgres(sSQL)

        ' AtualizaPostgres receives the statement before it runs, whatever mClasseBD is, so it is
        ' called even for a statement that then fails.
        mHdlADO.Execute(sSQL)

        ' For mClasseBD = 0 only, the table name is cut out of the CREATE: Mid starts just after
        ' "CREATE " & mTableComplemento & " TABLE" and stops before the first "(", and Trim drops
        ' the surrounding spaces, so the CREATE of SAU_SESMT_QIII passes "SAU_SESMT_QIII" to
        ' sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iniTabela = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iniTabela <> 0 Then
                fimTabela = InStr(sSQL, "(")
                sConfTab = Trim(Mid(sSQL, iniTabela + Len("CREATE " & mTableComplemento & " TABLE"), fimTabela - iniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sConfTab)
            End If
        End If

        ' contProc counts only executed statements, so a table that already exists does not
        ' advance the bar.
        contProc = contProc + 1
        ' The first executed step sets the same value as the initial check: with all four tables
        ' missing, progress goes 25, 25, 50, 75, 100.
        iniTabela = oProg.CR_SetProgresso(sTab, contProc * fator)
        DoEvents6()

        ' An empty stack means control reached here without a step pushing a number; raising error
        ' 3 sends that case to Erro_Rotina like any other failure.
        If Pilha.Count = 0 Then Err.Raise(3)
        ' The popped number decides the next check: 1 to 3 return to the following table, and 4
        ' ends at SAIDA_FUNCAO.
        Select Case Pilha.Pop()
            Case 1 : GoTo PROXIMO_PASSO_1
            Case 2 : GoTo PROXIMO_PASSO_2
            Case 3 : GoTo PROXIMO_PASSO_3
            Case 4 : GoTo SAIDA_FUNCAO
        End Select

        Exit Function

    End Function


    ''' <summary>
    ''' Same scheme with two steps: creates CST_SAU_HIST_REL and then ESPMEDIC, each only if
    ''' missing.
    ''' </summary>
    Public Function fSvcPack759() As String

        '000000-BD SQL SERVER
        '000000-BD POSTGRES

        Dim Pilha As New Stack(Of Integer)
        On Error GoTo Erro_Rotina

        Dim sSQL As String = ""
        Dim iniTabela, fimTabela As Short
        Dim sTab As String = "", sConfTab As String = ""
        Dim sErro As String = ""
        Dim contProc As Short
        Dim fator As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 759"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two steps, so fator is 50: the check shows 50, the first CREATE shows 50 and the second
        ' 100; if only one table is missing, the bar stops at 50.
        fator = 100 / 2
        contProc = 0
        oProg.CR_SetProgresso("Verificação", 1 * fator)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack759 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If



        '------------------------------
        'inicializa
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'CST_SAU_HIST_REL
        If Not (fSeJaExisteTabela("CST_SAU_HIST_REL")) Then
            sTab = "Criando CST_SAU_HIST_REL"
            ' The six columns passed True are exactly the primary key columns listed below.
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_SAU_HIST_REL ("
            sSQL = sSQL & "NroEstacao " & fTpDado(3, 0, True)
            sSQL = sSQL & "Empresa " & fTpDado(10, 3, True)
            sSQL = sSQL & "Filial " & fTpDado(3, 0, True)
            sSQL = sSQL & "TipoAfastamento " & fTpDado(10, 5, True)
            sSQL = sSQL & "DataAfastamento " & fTpDado(8, 0, True)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True)

            sSQL = sSQL & "CNPJ " & fTpDado(10, 20, False)
            sSQL = sSQL & "NomeColaborador " & fTpDado(10, 60, False)
            sSQL = sSQL & "Registro " & fTpDado(10, 60, False)
            sSQL = sSQL & "DescDocumento " & fTpDado(10, 60, False)
            sSQL = sSQL & "NomeMedico " & fTpDado(10, 100, False)
            sSQL = sSQL & "CRM " & fTpDado(4, 0, False)
            sSQL = sSQL & "Especializacao " & fTpDado(10, 80, False)
            sSQL = sSQL & "CID " & fTpDado(10, 10, False)
            sSQL = sSQL & "DataEntrega " & fTpDado(8, 0, False)
            sSQL = sSQL & "DataRetorno " & fTpDado(8, 0, False)
            sSQL = sSQL & "Dias " & fTpDado(4, 0, False)
            sSQL = sSQL & "Horas " & fTpDado(10, 5, False)

            sSQL = sSQL & "Constraint PK_CSTSAUHR "
            sSQL = sSQL & "Primary Key(NroEstacao, Empresa, Filial, TipoAfastamento,DataAfastamento,CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            Pilha.Push(1)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_1 : End If

' Reached when CST_SAU_HIST_REL already exists, or after its CREATE by popping 1.
PROXIMO_PASSO_1:
        'Pack Medicina
        'cria tabela ESPMEDIC

        If Not fSeJaExisteTabela("ESPMEDIC") Then
            sTab = "Criando ESPMEDIC"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESPMEDIC ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 100, False)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False)
            sSQL = sSQL & "Constraint PK_ESPMEDIC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            ' Last step: 2 is pushed so PROXIMO_PASSO ends at SAIDA_FUNCAO; if ESPMEDIC exists,
            ' the Else exits without executing anything.
            Pilha.Push(2)
        Else : GoTo SAIDA_FUNCAO : End If

        GoTo PROXIMO_PASSO
SAIDA_FUNCAO:
        fSvcPack759 = ""
TERMINAR:
        oProg.CR_Termina()
        Exit Function
Erro_Rotina:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTab & vbCrLf & sSQL
        ' Same resume-or-abort choice as in fSvcPack758: Yes continues with the next statement, No
        ' returns the text.
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack759 = sErro
        Resume TERMINAR



PROXIMO_PASSO:

        'inclui no batch
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        ' Only CREATE statements run in this function, so for mClasseBD = 0 the name is always
        ' extracted here.
        If mClasseBD = 0 Then
            iniTabela = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iniTabela <> 0 Then
                fimTabela = InStr(sSQL, "(")
                sConfTab = Trim(Mid(sSQL, iniTabela + Len("CREATE " & mTableComplemento & " TABLE"), fimTabela - iniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sConfTab)
            End If
        End If

        contProc = contProc + 1
        iniTabela = oProg.CR_SetProgresso(sTab, contProc * fator)
        DoEvents6()

        If Pilha.Count = 0 Then Err.Raise(3)
        Select Case Pilha.Pop()
            Case 1 : GoTo PROXIMO_PASSO_1
            Case 2 : GoTo SAIDA_FUNCAO
        End Select

        Exit Function

    End Function

    ''' <summary>
    ''' Replaces SAU_CONSIST_MAPA_RISCO and SAU_CONSIST_MAPA_EXAME: each existing table is dropped
    ''' and then created again with the layout below, so any rows they held are lost.
    ''' </summary>
    Public Function fSvcPack760() As String

        '000000-BD SQL SERVER
        '000000-BD POSTGRES

        Dim Pilha As New Stack(Of Integer)
        On Error GoTo Erro_Rotina

        Dim sSQL As String = ""
        Dim iniTabela, fimTabela As Short
        Dim sTab As String = "", sConfTab As String = ""
        Dim sErro As String = ""
        Dim contProc As Short
        Dim fator As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 760"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Up to four statements, two DROPs and two CREATEs, each worth 25.
        fator = 100 / 4
        contProc = 0
        oProg.CR_SetProgresso("Verificação", 1 * fator)
        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTab = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack760 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        '------------------------------
        'inicializa
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '000001 20/06/07
        'SAU_CONSIST_MAPA_RISCO
        If fSeJaExisteTabela("SAU_CONSIST_MAPA_RISCO") Then
            ' The DROP runs through the same PROXIMO_PASSO; the name extraction finds no CREATE in
            ' it and skips sSetPermiteStrNula.
            sTab = "Removendo SAU_CONSIST_MAPA_RISCO"
            sSQL = "DROP TABLE SAU_CONSIST_MAPA_RISCO"
            Pilha.Push(1)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_1 : End If

PROXIMO_PASSO_1:
        ' Existence is checked again after the DROP: normally the table is now gone and is
        ' recreated; if the DROP failed and the user chose to continue, the table still exists and
        ' creation is skipped, jumping to PROXIMO_PASSO_2.
        If Not (fSeJaExisteTabela("SAU_CONSIST_MAPA_RISCO")) Then
            sTab = "Criando SAU_CONSIST_MAPA_RISCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_CONSIST_MAPA_RISCO "
            sSQL = sSQL & "("
            ' The six primary key columns use fTpDado's two-argument form, while the remaining
            ' columns pass False.
            sSQL = sSQL & "Estacao " & fTpDado(4, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0)
            sSQL = sSQL & "NroFilialMp " & fTpDado(3, 0)
            sSQL = sSQL & "CodLotacaoMp " & fTpDado(10, 17)
            sSQL = sSQL & "CodCargoMp " & fTpDado(10, 8)

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False)
            sSQL = sSQL & "CodCargo " & fTpDado(10, 8, False)
            sSQL = sSQL & "CONSTRAINT PK_SAU_MP_RISCO "

            ' Composite key of six columns; the space at the end is followed by either the
            ' tablespace clause or ")".
            sSQL = sSQL & "PRIMARY KEY (Estacao , CodEmpresa, CodPessoa, NroFilialMp, CodLotacaoMp, CodCargoMp) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            Pilha.Push(2)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_2 : End If

PROXIMO_PASSO_2:


        'SAU_CONSIST_MAPA_EXAME
        If fSeJaExisteTabela("SAU_CONSIST_MAPA_EXAME") Then
            sSQL = "DROP TABLE SAU_CONSIST_MAPA_EXAME"
            Pilha.Push(3)
            GoTo PROXIMO_PASSO
        Else : GoTo PROXIMO_PASSO_3 : End If

PROXIMO_PASSO_3:
        If Not (fSeJaExisteTabela("SAU_CONSIST_MAPA_EXAME")) Then
            sTab = "Criando SAU_CONSIST_MAPA_EXAME"
            sSQL = "CREATE " & mTableComplemento & " TABLE SAU_CONSIST_MAPA_EXAME "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0)

            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False)
            sSQL = sSQL & "CodCargo " & fTpDado(10, 8, False)
            sSQL = sSQL & "CONSTRAINT PK_SAU_MP_EXAME "

            ' Only CodEmpresa and CodPessoa form the key, so the table holds at most one row per
            ' company and person.
            sSQL = sSQL & "PRIMARY KEY (CodEmpresa, CodPessoa) "

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else : sSQL = sSQL & ")"
            End If

            ' Pushing 4 sends PROXIMO_PASSO to SAIDA_FUNCAO; the Else exits directly only when the
            ' recreate is skipped because the table still exists.
            Pilha.Push(4)
        Else : GoTo SAIDA_FUNCAO : End If
        '--------------------------------

        GoTo PROXIMO_PASSO
SAIDA_FUNCAO:
        fSvcPack760 = ""
TERMINAR:
        oProg.CR_Termina()
        Exit Function
Erro_Rotina:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sTab & vbCrLf & sSQL
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack760 = sErro
        Resume TERMINAR


PROXIMO_PASSO:

        'inclui no batch
        Call AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            iniTabela = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iniTabela <> 0 Then
                fimTabela = InStr(sSQL, "(")
                sConfTab = Trim(Mid(sSQL, iniTabela + Len("CREATE " & mTableComplemento & " TABLE"), fimTabela - iniTabela - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sConfTab)
            End If
        End If

        contProc = contProc + 1
        iniTabela = oProg.CR_SetProgresso(sTab, contProc * fator)
        DoEvents6()

        If Pilha.Count = 0 Then Err.Raise(3)
        ' Popped values 1 and 3 lead to the create checks, 2 leads to the second drop check, and 4
        ' leads to the exit.
        Select Case Pilha.Pop()
            Case 1 : GoTo PROXIMO_PASSO_1
            Case 2 : GoTo PROXIMO_PASSO_2
            Case 3 : GoTo PROXIMO_PASSO_3
            Case 4 : GoTo SAIDA_FUNCAO
        End Select

        Exit Function

    End Function


End Module
