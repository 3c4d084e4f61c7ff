' Five schema-update routines that each take a progress window through the same sequence. Each
' routine asks for tablespace names when mClasseBD is 1, builds the CREATE, ALTER or DROP
' statements that its existence checks call for, and runs every statement through a shared
' AtualizaBanco block. A Stack(Of Integer) records which label to jump back to after each
' statement. Every routine returns "" on success, the formatted error text if the user stops after
' a failure, or "Tablespaces não informadas!" if the tablespace dialog leaves gfTSStatus False.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Adds eveDuracaoEvento to TRN_EVENTO if it is missing, or redefines it if it is present, so
    ''' exactly one statement runs.
    ''' </summary>
    Public Function fSvcPack514() As String
        ' Holds the code of the step that follows each statement. AtualizaBanco pops the code to
        ' know where to jump back, which lets that block act as a shared subroutine reached by
        ' GoTo.
        Dim PilhaDestino As New Stack(Of Integer)
        ' Any failure from here on, including the internal Err.Raise(3), lands in TrataErro.
        On Error GoTo TrataErro
        Dim lSql As String = "", lTPos0 As Short, lTPos1 As Short
        Dim lProcesso As String = "", lNomeTabela As String = "", lMsgErro As String = ""
        Dim lContador As Short, lVlrTotal As Double
        Dim lAlt As String = "", lInc As String = "", lAP As String = "", lFP As String = ""

        ' The window title names the pack, and the progress bar is driven by the CR_SetProgresso
        ' calls that follow.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #514"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        lVlrTotal = 100  'query de verificacao
        lContador = 0
        ' lVlrTotal is the share of the bar for each statement, so the first mark already shows
        ' one share (100 here, because only one statement runs).
        oProg.CR_SetProgresso("Verificação", CShort(lVlrTotal * 1))
        VB6Methods.DoEvents6()

        'se mclassebd = acces então receberá zeros nas variaveis
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) 'REQUISITA OS NOMES DOS TABLESPACES
            ' Ends the window before leaving, because this early Return skips FechaForm.
            If (gfTSStatus = False) Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'inicializa variaveis
        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' The missing-column branch joins the column with lInc and uses code 1. The
        ' existing-column branch uses lAlt with a different fTpDado type and code 2. Both end at
        ' Final.
        If (Not fSeJaExisteColuna("TRN_EVENTO", "eveDuracaoEvento")) Then
            lProcesso = "Alterando TRN_EVENTO"
            lSql = "ALTER TABLE TRN_EVENTO" & lInc & lAP
            lSql = lSql & "eveDuracaoEvento " & fTpDado(10, 4, False, 4)
            lSql = lSql & lFP
            PilhaDestino.Push(1)
        Else
            lProcesso = "Alterando TRN_EVENTO"
            lSql = "ALTER TABLE TRN_EVENTO" & lAlt & lAP
            lSql = lSql & "eveDuracaoEvento " & fTpDado(10, 5, False, 2)
            lSql = lSql & lFP
            PilhaDestino.Push(2)
        End If
        ' Jumps forward to AtualizaBanco. Final and TrataErro sit between the two and are reached
        ' only by GoTo or by the error handler.
        GoTo AtualizaBanco

' Success path: forces the bar to 100 even when fewer statements ran than lVlrTotal assumed, then
' falls into FechaForm.
Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack514 = ""
' FechaForm is the shared exit that both success and a declined error go through, so the progress
' window always closes here.
FechaForm:
        oProg.CR_Termina()
        Exit Function

' The message combines the error number and description, the current step name and the exact SQL,
' so the user can see which statement failed.
TrataErro:
        lMsgErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSql
        If (VB6Methods.MsgBox6(lMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes) Then
            ' Answering yes resumes after the failing statement. If Execute failed, the progress
            ' update and the stack pop still run, so the next step proceeds as if the statement
            ' had succeeded.
            Resume Next
        End If
        fSvcPack514 = lMsgErro
        ' Answering no returns the message as the function result and closes the window.
        Resume FechaForm

' Runs the current lSql twice: first through AtualizaPostgres, then on the mHdlADO connection.
' Both calls must receive the same text.
AtualizaBanco:
        AtualizaPostgres(lSql)
        mHdlADO.Execute(lSql)

        ' Applies only to CREATE statements on mClasseBD 0. An ALTER or DROP does not contain the
        ' marker, so InStr returns 0 and nothing happens.
        If (mClasseBD = 0) Then
            'dropou o notnull da coluna, agora garante o not null
            lTPos0 = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")
            If (lTPos0 <> 0) Then
                lTPos1 = InStr(lSql, "(")
                ' Takes the text between the marker and the first "(". Example: with the marker at
                ' 1 and length L, " TRN_CURSO_GRUPO (" puts "(" at L+18, so Mid reads 17
                ' characters from L+1, and Trim leaves TRN_CURSO_GRUPO.
                lNomeTabela = Trim(Mid(lSql, lTPos0 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(lTPos1 - lTPos0 - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        lContador = lContador + 1
        ' Each executed statement adds one share, and the return value is only stored in the
        ' reused lTPos0.
        lTPos0 = oProg.CR_SetProgresso(lProcesso, CShort(lContador * lVlrTotal))
        VB6Methods.DoEvents6()

        ' An empty stack means AtualizaBanco was reached without a pending step, so this is
        ' reported through TrataErro instead of popping.
        If (PilhaDestino.Count = 0) Then
            Err.Raise(3)  'retorno inesperado erro sytem internal error
        End If

        ' Both codes finish here because this pack has a single statement.
        Select Case PilhaDestino.Pop()
            Case 1
                GoTo Final '1º pop
            Case 2
                GoTo Final '2º pop
        End Select

        Exit Function
    End Function
    ''' <summary>
    ''' Creates TRN_CURSO_GRUPO and then TRN_CURSO_GRUPO_VINC, each only if its CodEmpresa column is
    ''' not found.
    ''' </summary>
    Public Function fSvcPack501() As String
        Dim PilhaDestino As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim lSql As String = "", lTPos0 As Short, lTPos1 As Short
        Dim lProcesso As String = "", lNomeTabela As String = "", lMsgErro As String = ""
        Dim lContador As Short, lVlrTotal As Double
        Dim lAlt As String = "", lInc As String = "", lAP As String = "", lFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 501"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two statements at most, so each one that runs adds 50.
        lVlrTotal = 100 / 2  'query de verificacao
        lContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(lVlrTotal * 1))
        VB6Methods.DoEvents6()

        'se mclassebd = acces então receberá zeros nas variaveis
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) 'REQUISITA OS NOMES DOS TABLESPACES
            If (gfTSStatus = False) Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'inicializa variaveis
        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' If the group table already exists, execution falls through to CriaGrupoVinc without
        ' pushing anything.
        If (Not fSeJaExisteColuna("TRN_CURSO_GRUPO", "CodEmpresa")) Then
            lProcesso = "Criando TRN_CURSO_GRUPO"
            lSql = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_GRUPO ("
            lSql = lSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lSql = lSql & "CodCursoGrupo " & fTpDado(10, 8, True, 0)
            lSql = lSql & "Denominacao " & fTpDado(10, 60, False, 0)
            lSql = lSql & "Constraint PK_CURSOGRP "
            lSql = lSql & "Primary Key(CodEmpresa,CodCursoGrupo)"
            ' With mClasseBD 1 the primary-key index and the table are placed in the tablespaces
            ' gathered above. Otherwise the column list is just closed.
            If (mClasseBD = 1) Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If
            PilhaDestino.Push(1)
            GoTo AtualizaBanco
        End If

' Reached by falling through or by popping code 1 after the first CREATE.
CriaGrupoVinc:
        If (Not fSeJaExisteColuna("TRN_CURSO_GRUPO_VINC", "CodEmpresa")) Then
            lProcesso = "Criando TRN_CURSO_GRUPO_VINC"
            lSql = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_GRUPO_VINC ("
            lSql = lSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lSql = lSql & "CodCurso " & fTpDado(10, 8, True, 0)
            lSql = lSql & "CodCursoGrupo " & fTpDado(10, 8, False, 0)
            lSql = lSql & "Constraint PK_CURSOGRPVINC "
            lSql = lSql & "Primary Key(CodEmpresa,CodCurso)"
            If (mClasseBD = 1) Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If
            PilhaDestino.Push(2)
        Else
            ' If both tables already exist, no statement runs and the result is "".
            GoTo Final  '2º pop
        End If
        GoTo AtualizaBanco

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack501 = ""
FechaForm:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        lMsgErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSql
        If (VB6Methods.MsgBox6(lMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes) Then
            Resume Next
        End If
        fSvcPack501 = lMsgErro
        Resume FechaForm

AtualizaBanco:
        AtualizaPostgres(lSql)
        mHdlADO.Execute(lSql)

        If (mClasseBD = 0) Then
            'dropou o notnull da coluna, agora garante o not null
            lTPos0 = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")
            If (lTPos0 <> 0) Then
                lTPos1 = InStr(lSql, "(")
                lNomeTabela = Trim(Mid(lSql, lTPos0 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(lTPos1 - lTPos0 - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lTPos0 = oProg.CR_SetProgresso(lProcesso, CShort(lContador * lVlrTotal))
        VB6Methods.DoEvents6()

        If (PilhaDestino.Count = 0) Then
            Err.Raise(3)  'retorno inesperado erro sytem internal error
        End If

        ' Code 1 returns to create the link table, and code 2 ends the update.
        Select Case PilhaDestino.Pop()
            Case (1)
                GoTo CriaGrupoVinc '1º pop
            Case (2)
                GoTo Final '2º pop
        End Select

        Exit Function
    End Function
    ''' <summary>
    ''' Redefines SelCodLotacao in REM_CONTROLE_CALCULO, but only when the column already exists.
    ''' Otherwise it runs nothing and succeeds.
    ''' </summary>
    Public Function fSvcPack504() As String
        Dim PilhaDestino As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim lSql As String = "", lTPos0 As Short, lTPos1 As Short
        Dim lProcesso As String = "", lNomeTabela As String = "", lMsgErro As String = ""
        Dim lContador As Short, lVlrTotal As Double
        Dim lAlt As String = "", lInc As String = "", lAP As String = "", lFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 504"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        lVlrTotal = 100  'query de verificacao
        lContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(lVlrTotal * 1))
        VB6Methods.DoEvents6()

        'se mclassebd = acces então receberá zeros nas variaveis
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) 'REQUISITA OS NOMES DOS TABLESPACES
            If (gfTSStatus = False) Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'inicializa variaveis
        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' The condition is not negated, unlike the other packs: only an existing column is
        ' altered, using lAlt.
        If (fSeJaExisteColuna("REM_CONTROLE_CALCULO", "SelCodLotacao")) Then
            lProcesso = "Alterando REM_CONTROLE_CALCULO"
            lSql = "ALTER TABLE REM_CONTROLE_CALCULO" & lAlt & lAP
            lSql = lSql & "SelCodLotacao " & fTpDado(10, 50, False, 2)
            lSql = lSql & lFP

            PilhaDestino.Push(1)
        Else
            ' A missing column skips straight to Final, so the result is "" with no SQL executed.
            GoTo Final '1º pop
        End If
        GoTo AtualizaBanco

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack504 = ""
FechaForm:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        lMsgErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSql
        If (VB6Methods.MsgBox6(lMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes) Then
            Resume Next
        End If
        fSvcPack504 = lMsgErro
        Resume FechaForm

AtualizaBanco:
        AtualizaPostgres(lSql)
        mHdlADO.Execute(lSql)

        If (mClasseBD = 0) Then
            'dropou o notnull da coluna, agora garante o not null
            lTPos0 = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")
            If (lTPos0 <> 0) Then
                lTPos1 = InStr(lSql, "(")
                lNomeTabela = Trim(Mid(lSql, lTPos0 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(lTPos1 - lTPos0 - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lTPos0 = oProg.CR_SetProgresso(lProcesso, CShort(lContador * lVlrTotal))
        VB6Methods.DoEvents6()

        If (PilhaDestino.Count = 0) Then
            Err.Raise(3)  'retorno inesperado erro sytem internal error
        End If

        Select Case PilhaDestino.Pop()
            Case (1)
                GoTo Final '1º pop
        End Select

        Exit Function
    End Function
    ''' <summary>
    ''' Redefines two RAIS columns, raiNome and then raiTpAdm, with no existence checks, so both
    ''' ALTERs always run.
    ''' </summary>
    Public Function fSvcPack520() As String
        Dim PilhaDestino As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim lSql As String = "", lTPos0 As Short, lTPos1 As Short
        Dim lProcesso As String = "", lNomeTabela As String = "", lMsgErro As String = ""
        Dim lContador As Short, lVlrTotal As Double
        Dim lAlt As String = "", lInc As String = "", lAP As String = "", lFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 520"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        lVlrTotal = 100 / 2  'query de verificacao
        lContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(lVlrTotal * 1))
        VB6Methods.DoEvents6()

        'se mclassebd = acces então receberá zeros nas variaveis
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) 'REQUISITA OS NOMES DOS TABLESPACES
            If (gfTSStatus = False) Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'inicializa variaveis
        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' The first statement pushes 1 so that AtualizaBanco returns to AlteraTpAdm. That gives
        ' progress marks of 50 and then 100.
        lProcesso = "Alterando RAIS"
        lSql = "ALTER TABLE RAIS" & lAlt & lAP
        lSql = lSql & "raiNome " & fTpDado(10, 52, False, 2)
        lSql = lSql & lFP
        PilhaDestino.Push(1)
        GoTo AtualizaBanco

' Reached only by popping code 1, and pushes 2 so that the second pass ends at Final.
AlteraTpAdm:
        lProcesso = "Alterando RAIS"
        lSql = "ALTER TABLE RAIS" & lAlt & lAP
        lSql = lSql & "raiTpAdm " & fTpDado(10, 2, False, 2)
        lSql = lSql & lFP
        PilhaDestino.Push(2)

        GoTo AtualizaBanco

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack520 = ""
FechaForm:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        lMsgErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSql
        If (VB6Methods.MsgBox6(lMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes) Then
            Resume Next
        End If
        fSvcPack520 = lMsgErro
        Resume FechaForm

AtualizaBanco:
        AtualizaPostgres(lSql)
        mHdlADO.Execute(lSql)

        If (mClasseBD = 0) Then
            'dropou o notnull da coluna, agora garante o not null
            lTPos0 = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")
            If (lTPos0 <> 0) Then
                lTPos1 = InStr(lSql, "(")
                lNomeTabela = Trim(Mid(lSql, lTPos0 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(lTPos1 - lTPos0 - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lTPos0 = oProg.CR_SetProgresso(lProcesso, CShort(lContador * lVlrTotal))
        VB6Methods.DoEvents6()

        If (PilhaDestino.Count = 0) Then
            Err.Raise(3)  'retorno inesperado erro sytem internal error
        End If

        ' With two unconditional statements, the stack holds exactly one code at each pop.
        Select Case PilhaDestino.Pop()
            Case (1)
                GoTo AlteraTpAdm '1º pop
            Case (2)
                GoTo Final '2º pop
        End Select

        Exit Function
    End Function
    ''' <summary>
    ''' Recreates HIST_SUBSTITUICAO and HIST_SUBSTITUICAO_REL from scratch. Each table is dropped if
    ''' present and then created if its key column is not found, for up to four statements.
    ''' </summary>
    Public Function fSvcPack521() As String
        Dim PilhaDestino As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim lSql As String = "", lTPos0 As Short, lTPos1 As Short
        Dim lProcesso As String = "", lNomeTabela As String = "", lMsgErro As String = ""
        Dim lContador As Short, lVlrTotal As Double
        Dim lAlt As String = "", lInc As String = "", lAP As String = "", lFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 521"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' A quarter per statement: the four statements report 25, 50, 75 and 100.
        lVlrTotal = 100 / 4  'query de verificacao
        lContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(lVlrTotal * 1))
        VB6Methods.DoEvents6()

        'se mclassebd = acces então receberá zeros nas variaveis
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing) 'REQUISITA OS NOMES DOS TABLESPACES
            If (gfTSStatus = False) Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'inicializa variaveis
        InicializaVariaveis(lAlt, lInc, lAP, lFP)

        ' Dropping first means the CREATE below builds the table with the definition given here.
        ' When the table is absent, execution falls through to BuscaProximaSubstituicao.
        If (fSeJaExisteTabela("HIST_SUBSTITUICAO")) Then
            lProcesso = "Removendo HIST_SUBSTITUICAO"
            lSql = "DROP TABLE HIST_SUBSTITUICAO"
            PilhaDestino.Push(1)
            GoTo AtualizaBanco
        End If

BuscaProximaSubstituicao:

        ' Checked after the possible drop, so it relies on the CodPessoa lookup no longer finding
        ' the column.
        If (Not fSeJaExisteColuna("HIST_SUBSTITUICAO", "CodPessoa")) Then
            lProcesso = "Criando HIST_SUBSTITUICAO"
            lSql = "CREATE " & mTableComplemento & " TABLE HIST_SUBSTITUICAO ("
            lSql = lSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            lSql = lSql & "CodPessoaDemitido " & fTpDado(4, 0, False, 0)
            lSql = lSql & "Constraint PK_HIST_SUBSTITUICAO "
            lSql = lSql & "Primary Key(CodPessoa)"
            If (mClasseBD = 1) Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If
            PilhaDestino.Push(2)
            GoTo AtualizaBanco
        End If

RemoveSubstituicaoRel:
        ' Reached after the first table's CREATE (code 2) or by falling through. The
        ' drop-then-create order repeats for the second table.
        If (fSeJaExisteTabela("HIST_SUBSTITUICAO_REL")) Then
            lProcesso = "Removendo HIST_SUBSTITUICAO_REL"
            lSql = "DROP TABLE HIST_SUBSTITUICAO_REL"
            PilhaDestino.Push(3)
            GoTo AtualizaBanco
        End If

CriaSubstituicaoRel:
        ' Code 3 returns here after the drop. The CREATE pushes 4, which leads to Final.
        If (Not fSeJaExisteColuna("HIST_SUBSTITUICAO_REL", "CodEmpresa")) Then
            lProcesso = "Criando HIST_SUBSTITUICAO_REL"
            lSql = "CREATE " & mTableComplemento & " TABLE HIST_SUBSTITUICAO_REL ("
            lSql = lSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lSql = lSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            lSql = lSql & "Usuario " & fTpDado(10, 40, True, 0)
            lSql = lSql & "CodPessoaPai " & fTpDado(4, 0, True, 0)
            lSql = lSql & "CodPessoaFilho " & fTpDado(4, 0, True, 0)
            lSql = lSql & "Agrupamento " & fTpDado(10, 255, False, 0)
            lSql = lSql & "Constraint PK_HIST_SUBSTITUICAO_REL "
            ' The key spans five columns, so one row is allowed per company, station, user and
            ' parent/child pair.
            lSql = lSql & "Primary Key(CodEmpresa, NroEstacao, Usuario, CodPessoaPai, CodPessoaFilho)"
            If (mClasseBD = 1) Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If
            PilhaDestino.Push(4)
        Else
            ' If the column is still found, nothing else runs. Final then moves the bar to 100
            ' even if only some of the 25-point marks were reached.
            GoTo Final
        End If
        GoTo AtualizaBanco

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack521 = ""
FechaForm:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        lMsgErro = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine & "Processo: " & lProcesso & vbNewLine & lSql
        If (VB6Methods.MsgBox6(lMsgErro & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes) Then
            Resume Next
        End If
        fSvcPack521 = lMsgErro
        Resume FechaForm

AtualizaBanco:
        AtualizaPostgres(lSql)
        mHdlADO.Execute(lSql)

        If (mClasseBD = 0) Then
            'dropou o notnull da coluna, agora garante o not null
            lTPos0 = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")
            If (lTPos0 <> 0) Then
                lTPos1 = InStr(lSql, "(")
                lNomeTabela = Trim(Mid(lSql, lTPos0 + Len("CREATE " & mTableComplemento & " TABLE"), CShort(lTPos1 - lTPos0 - Len("CREATE " & mTableComplemento & " TABLE"))))
                sSetPermiteStrNula(lNomeTabela)
            End If
        End If

        lContador = lContador + 1
        lTPos0 = oProg.CR_SetProgresso(lProcesso, CShort(lContador * lVlrTotal))
        VB6Methods.DoEvents6()

        If (PilhaDestino.Count = 0) Then
            Err.Raise(3)  'retorno inesperado erro sytem internal error
        End If

        ' Each code resumes at the label after the step that just ran: 1 to the first CREATE, 2 to
        ' the second DROP, 3 to the second CREATE, and 4 to Final.
        Select Case PilhaDestino.Pop()
            Case (1)
                GoTo BuscaProximaSubstituicao '1º pop
            Case (2)
                GoTo RemoveSubstituicaoRel    '2º pop
            Case (3)
                GoTo CriaSubstituicaoRel      '3º pop
            Case (4)
                GoTo Final
        End Select

        Exit Function
    End Function
End Module
