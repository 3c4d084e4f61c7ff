' Runs one-off database updates as three functions of the partial module Pack1. Two of them drop
' and recreate a set of tables, and one inserts a single row into MATRICULA_EXTERNA unless that
' row is already there. Each function sets up a progress window and asks for tablespaces when
' mClasseBD is 1 and a tablespace name is blank. It then builds a statement in lSql and jumps to
' the shared Prox_Comando block, which executes it, advances progress and pops a code from
' PilhaRetorno that picks where to continue. So every jump to Prox_Comando must follow exactly one
' Push. Each function returns an empty string when it completes without error, and a message
' otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack1

#Region "SvcPack_8.0.5.24"
    ''' <summary>
    ''' Drops BNF_TABELA_HEADER and BNF_TABELA_FAIXA where they exist, then recreates both, header
    ''' first.
    ''' </summary>
    Public Function fSvcPack524() As String

        ' Holds return codes that stand in for a subroutine return address: each path pushes one
        ' code before jumping to Prox_Comando, and the popped value picks the label to resume at.
        Dim PilhaRetorno As New Stack(Of Integer)

        ' Any runtime error from here on, including one raised inside Prox_Comando, goes to
        ' Trata_Erro.
        On Error GoTo Trata_Erro

        Dim lSql As String = ""
        Dim lIniTable As Short
        Dim lEndTable As Short
        Dim lNomeTable As String = ""
        Dim lMenErro As String = ""
        Dim lProcesso As String = ""
        Dim lContador As Short
        Dim lPercent As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 524"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress shown is lContador * lPercent, so with 25 each of the up to four statements adds
        ' 25 and the last one reports 100.
        lPercent = 25
        lContador = 0

        ' lContador is still 0 here, so the first executed statement reports the same 25 shown
        ' now.
        oProg.CR_SetProgresso("Verificação", lPercent * 1)
        DoEvents6()

        ' Tablespace clauses are appended only when mClasseBD is 1, so both names must be known
        ' first. If the modal SPTablespace form leaves gfTSStatus False, the function returns a
        ' message and stops before touching any table.
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack524 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

' When the table exists, push 1 so that Prox_Comando returns to the create step after running the
' DROP. When it is absent, control falls straight through into that step.
iBNF_TABELA_HEADER:
        '--- BNF_TABELA_HEADER
        If fSeJaExisteTabela("BNF_TABELA_HEADER") Then
            lProcesso = "Removendo BNF_TABELA_HEADER"
            lSql = "DROP TABLE BNF_TABELA_HEADER"
            PilhaRetorno.Push(1)
            GoTo L_Tabela
        End If

iCriaBNF_TABELA_HEADER:

        lProcesso = "Criando BNF_TABELA_HEADER"
        ' Prox_Comando searches for this same CREATE/mTableComplemento/TABLE prefix to recover the
        ' table name, so both places must build it identically.
        lSql = "CREATE " & mTableComplemento & " TABLE BNF_TABELA_HEADER ("

        lSql = lSql & "bthCodEmpresa " & fTpDado(10, 3, True, 0)
        lSql = lSql & "bthCodTabela " & fTpDado(10, 8, True, 0)

        lSql = lSql & "bthDenominacao " & fTpDado(10, 30, False, 0)

        ' The constraint follows the last column text with no separator added here, so each
        ' fTpDado result must carry its own trailing separator.
        lSql = lSql & "Constraint PK_BNFTABHEADER "

        lSql = lSql & "Primary Key(" & "bthCodEmpresa" & "," & "bthCodTabela" & ")"

        ' With mClasseBD = 1 the closing parenthesis comes after the index tablespace clause and
        ' is followed by the data tablespace clause. Otherwise the statement simply closes.
        If mClasseBD = 1 Then
            lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
            lSql = lSql & ") TABLESPACE " & gsTSDADOS
        Else
            lSql = lSql & ")"
        End If

        ' Push 2 makes Prox_Comando continue with the FAIXA section after this CREATE.
        PilhaRetorno.Push(2)
        GoTo L_Tabela

        '--- BNF_TABELA_FAIXA
iBNF_TABELA_FAIXA:
        If fSeJaExisteTabela("BNF_TABELA_FAIXA") Then
            lProcesso = "Removendo BNF_TABELA_FAIXA"
            lSql = "DROP TABLE BNF_TABELA_FAIXA"
            PilhaRetorno.Push(3)
            GoTo L_Tabela
        End If

iCriaBNF_TABELA_FAIXA:

        lProcesso = "Criando BNF_TABELA_FAIXA"
        lSql = "CREATE " & mTableComplemento & " TABLE BNF_TABELA_FAIXA ("

        lSql = lSql & "btfCodEmpresa " & fTpDado(10, 3, True, 0)
        lSql = lSql & "btfCodTabela " & fTpDado(10, 8, True, 0)
        lSql = lSql & "btfDtInicVigencia " & fTpDado(8, 0, True, 0)
        lSql = lSql & "btfDtFimVigencia " & fTpDado(8, 0, False, 0)
        lSql = lSql & "btfNroFaixa " & fTpDado(3, 0, True, 0)
        lSql = lSql & "btfValorLimiteSup " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfFatorMultiplic " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfFatorDivisao " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfValorSoma " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfValorDeduzir " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfTeto " & fTpDado(7, 0, False, 0)
        lSql = lSql & "btfReservaDados " & fTpDado(10, 30, False, 0)
        lSql = lSql & "btfNomeFaixa " & fTpDado(10, 30, False, 0)
        lSql = lSql & "btfDias " & fTpDado(4, 0, False, 0)

        lSql = lSql & "Constraint PK_BNFTABFAIXA "

        ' The four-column key lets rows share company and table code as long as btfDtInicVigencia
        ' or btfNroFaixa differs.
        lSql = lSql & "Primary Key(" & "btfCodEmpresa,btfCodTabela,btfDtInicVigencia,btfNroFaixa" & ")"

        If mClasseBD = 1 Then
            lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
            lSql = lSql & ") TABLESPACE " & gsTSDADOS
        Else
            lSql = lSql & ")"
        End If

        ' Push 4 leads to Final. Control then falls into L_Tabela, which jumps to Prox_Comando
        ' like the other paths.
        PilhaRetorno.Push(4)

L_Tabela:
        GoTo Prox_Comando

' Reached only through the last popped code. It forces the bar to 100 whatever count was reached
' and sets the empty success result.
Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack524 = ""

' Shared exit for success, for a stop chosen at the error prompt and, in fSvcPack510, for the
' already-existing row.
Sair:
        oProg.CR_Termina()
        Exit Function

' Yes resumes at the statement after the one that failed, so a failed DROP or CREATE is skipped
' and flow goes on to progress and the stack pop. No returns the message through Sair.
Trata_Erro:
        lMenErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lSql
        If MsgBox6(lMenErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack524 = lMenErro
            Resume Sair
        End If

Prox_Comando:

        ' AtualizaPostgres receives each statement before it is executed on mHdlADO.
        Call AtualizaPostgres(lSql)

        Call mHdlADO.Execute(lSql)

        If mClasseBD = 0 Then
            ' InStr returns 0 for DROP and INSERT statements, so only CREATE statements reach the
            ' name extraction.
            lIniTable = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")

            If lIniTable Then
                lEndTable = InStr(lSql, "(")

                lIniTable = lIniTable + Len("CREATE " & mTableComplemento & " TABLE")
                ' The name runs from just after the prefix to before the first "(". Example: with
                ' the prefix at position 1, its length L and "(" at position P, Mid takes P - 1 -
                ' L characters from position 1 + L. Trim then strips the spaces, leaving
                ' BNF_TABELA_FAIXA.
                lNomeTable = Trim(Mid(lSql, lIniTable, lEndTable - lIniTable))

                ' sSetPermiteStrNula receives the bare name of each table just created, only when
                ' mClasseBD is 0.
                Call sSetPermiteStrNula(lNomeTable)
            End If
        End If

        lContador = lContador + 1
        ' lIniTable is reused only to receive the return of CR_SetProgresso; it is reassigned
        ' before its next read.
        lIniTable = oProg.CR_SetProgresso(lProcesso, lContador * lPercent)
        DoEvents6()

        ' An empty stack means Prox_Comando was entered without a return code. Error 3 sends that
        ' case to Trata_Erro.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Codes 1 and 3 go to the create step after a DROP, 2 moves to the next table and 4
        ' finishes.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo iCriaBNF_TABELA_HEADER
            Case 2
                GoTo iBNF_TABELA_FAIXA
            Case 3
                GoTo iCriaBNF_TABELA_FAIXA
            Case 4
                GoTo Final
        End Select

    End Function
#End Region

#Region "SvcPack_8.0.5.23"
    ''' <summary>
    ''' Drops and recreates EML_CADASTRO_EMAIL, EML_EMAIL_CORPORATIVO and EML_SERVIDOR_EMAIL in that
    ''' order, with the same stack-driven flow and six return codes.
    ''' </summary>
    Public Function fSvcPack523() As String

        Dim PilhaRetorno As New Stack(Of Integer)

        On Error GoTo Trata_Erro

        Dim lSql As String = ""
        Dim lIniTable As Short
        Dim lEndTable As Short
        Dim lNomeTable As String = ""
        Dim lMenErro As String = ""
        Dim lProcesso As String = ""
        Dim lContador As Short
        Dim lPercent As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 523"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Up to six statements (a DROP and a CREATE per table) each add about 16.67. If no table
        ' existed, only three CREATEs run and the bar reaches 50 before Final sets 100.
        lPercent = 100 / 6
        lContador = 0

        oProg.CR_SetProgresso("Verificação", lPercent * 1)
        DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack523 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

iEML_CADASTRO_EMAIL:
        '--- EML_CADASTRO_EMAIL
        If fSeJaExisteTabela("EML_CADASTRO_EMAIL") Then
            lProcesso = "Removendo EML_CADASTRO_EMAIL"
            lSql = "DROP TABLE EML_CADASTRO_EMAIL"
            PilhaRetorno.Push(1)
            GoTo L_Tabela
        End If

iCriaEML_CADASTRO_EMAIL:
        ' After a successful DROP the key column is gone, so the table is created. If the column
        ' is found, the whole block is skipped and control falls into the next table's section.
        If Not fSeJaExisteColuna("EML_CADASTRO_EMAIL", "CodTipoEmail") Then

            lProcesso = "Criando EML_CADASTRO_EMAIL"
            lSql = "CREATE " & mTableComplemento & " TABLE EML_CADASTRO_EMAIL ("

            lSql = lSql & "CodTipoEmail " & fTpDado(10, 10, True, 0)
            lSql = lSql & "Descricao " & fTpDado(10, 70, False, 0)
            lSql = lSql & "CodEmailCorp " & fTpDado(10, 10, False, 0)
            lSql = lSql & "TipoEmail " & fTpDado(3, 0, False, 0)
            lSql = lSql & "Habilitado " & fTpDado(3, 0, False, 0)
            lSql = lSql & "Automatico " & fTpDado(3, 0, False, 0)
            lSql = lSql & "AnexoEmail " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail1 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail2 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail3 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail4 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail5 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail6 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail7 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail8 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail9 " & fTpDado(10, 250, False, 0)
            lSql = lSql & "TextoEmail10 " & fTpDado(10, 250, False, 0)

            lSql = lSql & "Constraint PK_EML_CADASTRO_EMAIL "

            lSql = lSql & "Primary Key(" & "CodTipoEmail" & ")"

            If mClasseBD = 1 Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If

            ' Push 2 resumes at the EML_EMAIL_CORPORATIVO section once this CREATE has run.
            PilhaRetorno.Push(2)
            GoTo L_Tabela
        End If

        '--- EML_EMAIL_CORPORATIVO
iEML_EMAIL_CORPORATIVO:
        If fSeJaExisteTabela("EML_EMAIL_CORPORATIVO") Then
            lProcesso = "Removendo EML_EMAIL_CORPORATIVO"
            lSql = "DROP TABLE EML_EMAIL_CORPORATIVO"
            PilhaRetorno.Push(3)
            GoTo L_Tabela
        End If

iCriaEML_EMAIL_CORPORATIVO:
        If Not fSeJaExisteColuna("EML_EMAIL_CORPORATIVO", "CodEmailCorp") Then
            lProcesso = "Criando EML_EMAIL_CORPORATIVO"
            lSql = "CREATE " & mTableComplemento & " TABLE EML_EMAIL_CORPORATIVO ("

            lSql = lSql & "CodEmailCorp " & fTpDado(10, 10, True, 0)
            lSql = lSql & "Descricao " & fTpDado(10, 70, False, 0)
            lSql = lSql & "EmailCorporativo " & fTpDado(10, 250, False, 0)
            lSql = lSql & "SenhaEmail " & fTpDado(10, 70, False, 0)

            lSql = lSql & "Constraint PK_EML_EMAIL_CORPORATIVO "

            lSql = lSql & "Primary Key(" & "CodEmailCorp" & ")"

            If mClasseBD = 1 Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If
            PilhaRetorno.Push(4)
            GoTo L_Tabela
        End If

        '--- EML_SERVIDOR_EMAIL
iEML_SERVIDOR_EMAIL:
        If fSeJaExisteTabela("EML_SERVIDOR_EMAIL") Then
            lProcesso = "Removendo EML_SERVIDOR_EMAIL"
            lSql = "DROP TABLE EML_SERVIDOR_EMAIL"
            PilhaRetorno.Push(5)
            GoTo L_Tabela
        End If

iCriaEML_SERVIDOR_EMAIL:
        If Not fSeJaExisteColuna("EML_SERVIDOR_EMAIL", "CodServidor") Then
            lProcesso = "Criando EML_SERVIDOR_EMAIL"
            lSql = "CREATE " & mTableComplemento & " TABLE EML_SERVIDOR_EMAIL ("

            lSql = lSql & "CodServidor " & fTpDado(10, 50, True, 0)
            lSql = lSql & "Descricao " & fTpDado(10, 70, False, 0)
            lSql = lSql & "Abrangencia " & fTpDado(3, 0, False, 0)
            lSql = lSql & "CodEmpresa " & fTpDado(10, 3, False, 0)
            lSql = lSql & "NroFilial " & fTpDado(3, 0, False, 0)
            lSql = lSql & "Habilitado " & fTpDado(3, 0, False, 0)
            lSql = lSql & "SMTP " & fTpDado(10, 250, False, 0)
            lSql = lSql & "Porta " & fTpDado(3, 0, False, 0)
            lSql = lSql & "SSL " & fTpDado(3, 0, False, 0)

            lSql = lSql & "Constraint PK_EML_SERVIDOR_EMAIL "

            lSql = lSql & "Primary Key(" & "CodServidor" & ")"

            If mClasseBD = 1 Then
                lSql = lSql & " USING INDEX TABLESPACE " & gsTSINDEX
                lSql = lSql & ") TABLESPACE " & gsTSDADOS
            Else
                lSql = lSql & ")"
            End If

            ' Push 6 sends Prox_Comando to Final after the last CREATE.
            PilhaRetorno.Push(6)
            GoTo L_Tabela
        End If
        ' Reached only when the last CREATE is skipped by its column check. Without this jump,
        ' control would fall into L_Tabela and execute the previous lSql again.
        GoTo Final

L_Tabela:
        GoTo Prox_Comando

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack523 = ""

Sair:
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        lMenErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lSql
        If MsgBox6(lMenErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack523 = lMenErro
            Resume Sair
        End If

Prox_Comando:

        Call AtualizaPostgres(lSql)

        Call mHdlADO.Execute(lSql)

        If mClasseBD = 0 Then
            lIniTable = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")

            If lIniTable Then
                lEndTable = InStr(lSql, "(")

                lIniTable = lIniTable + Len("CREATE " & mTableComplemento & " TABLE")
                lNomeTable = Trim(Mid(lSql, lIniTable, lEndTable - lIniTable))

                Call sSetPermiteStrNula(lNomeTable)
            End If
        End If

        lContador = lContador + 1
        lIniTable = oProg.CR_SetProgresso(lProcesso, lContador * lPercent)
        DoEvents6()

        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Odd codes follow a DROP and lead to the matching create step, even codes lead to the
        ' next table, and 6 finishes.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo iCriaEML_CADASTRO_EMAIL
            Case 2
                GoTo iEML_EMAIL_CORPORATIVO
            Case 3
                GoTo iCriaEML_EMAIL_CORPORATIVO
            Case 4
                GoTo iEML_SERVIDOR_EMAIL
            Case 5
                GoTo iCriaEML_SERVIDOR_EMAIL
            Case 6
                GoTo Final
        End Select

    End Function
#End Region

#Region "SvcPack_8.0.5.10"
    ''' <summary>
    ''' Inserts one fixed row into MATRICULA_EXTERNA unless a row with the same key values exists,
    ''' through the same execution block with a single return code.
    ''' </summary>
    Public Function fSvcPack510() As String

        Dim PilhaRetorno As New Stack(Of Integer)

        On Error GoTo Trata_Erro

        Dim lSql As String = ""
        Dim lIniTable As Short
        Dim lEndTable As Short
        Dim lNomeTable As String = ""
        Dim lMenErro As String = ""
        Dim lProcesso As String = ""
        Dim lContador As Short
        Dim lPercent As Double
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 510"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With a single statement, that one execution takes the bar to 100.
        lPercent = 100
        lContador = 0

        oProg.CR_SetProgresso("Verificação", lPercent * 1)
        DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            lProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack510 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '--- Incluindo registro
iAlteraInteiro:

        ' The filter uses the same six values that the INSERT below writes, and
        ' fSeJaExisteMatricula receives the whole query text.
        lSql = "SELECT * FROM MATRICULA_EXTERNA WHERE "

        lSql = lSql & " mteCodEmpresa = '002'"
        lSql = lSql & " AND mteNroFilialChave = 0"
        lSql = lSql & " AND mteCodAgrupMatr = '05'"
        lSql = lSql & " AND mteCandidato = 0"
        lSql = lSql & " AND mteNroMatrExterno = 103443"
        lSql = lSql & " AND mteCodPessoa = 5027"

        ' An existing row counts as already applied: the query is shown in a critical message, the
        ' result stays empty and the INSERT is skipped.
        If fSeJaExisteMatricula(lSql) Then
            MsgBox6("Registro já existente na tabela MATRICULA_EXTERNA! Sql: " & lSql, MsgBoxStyle.Critical, "Crítica")
            fSvcPack510 = ""
            GoTo Sair
        End If

        ' Values follow the column list order, and mteReserva is written as NULL explicitly.
        lSql = "INSERT INTO MATRICULA_EXTERNA "
        lSql = lSql & " (mteCodEmpresa,mteNroFilialChave,mteCodAgrupMatr,mteCandidato,"
        lSql = lSql & " mteNroMatrExterno,mteCodPessoa,mteNomeExtenso,mteNroFilial,mteUltSituacao,mteReserva)"
        lSql = lSql & " VALUES ('002',0,'05',0,103443,5027,'Joana Prado Ferreira',1 ,'1', NULL)"

        ' With no L_Tabela here, the code jumps straight to Prox_Comando, and code 1 then leads to
        ' Final.
        PilhaRetorno.Push(1)
        GoTo Prox_Comando

Final:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack510 = ""

Sair:
        oProg.CR_Termina()
        Exit Function

Trata_Erro:
        lMenErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & lProcesso & vbCrLf & lSql
        If MsgBox6(lMenErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next

        Else
            fSvcPack510 = lMenErro
            Resume Sair
        End If

Prox_Comando:

        Call AtualizaPostgres(lSql)

        Call mHdlADO.Execute(lSql)

        ' An INSERT never contains the CREATE prefix, so this block leaves sSetPermiteStrNula
        ' uncalled here.
        If mClasseBD = 0 Then
            lIniTable = InStr(lSql, "CREATE " & mTableComplemento & " TABLE")

            If lIniTable Then
                lEndTable = InStr(lSql, "(")

                lIniTable = lIniTable + Len("CREATE " & mTableComplemento & " TABLE")
                lNomeTable = Trim(Mid(lSql, lIniTable, lEndTable - lIniTable))

                Call sSetPermiteStrNula(lNomeTable)
            End If
        End If

        lContador = lContador + 1
        lIniTable = oProg.CR_SetProgresso(lProcesso, lContador * lPercent)
        DoEvents6()

        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Code 1 is the only return code used in this function.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Final
        End Select

    End Function
#End Region

End Module
