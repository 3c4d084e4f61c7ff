' Three schema-update routines each create a fixed set of tables, and one also adds a column,
' running each statement only when its table or column is missing. Each routine returns an empty
' string on success and otherwise a message or error text. A routine builds one DDL statement at a
' time in sSql, pushes onto a local stack the code of the step to run next, and jumps to its
' shared Prox_Tabela block. That block executes the statement, registers new tables when mClasseBD
' is 0, advances the progress window in oProg, pops the code and jumps on. Run-time errors go to
' Erro_Padrao, where the user chooses to continue or stop. All three rely on module state:
' mClasseBD, mTableComplemento, the tablespace globals gsTSDADOS and gsTSINDEX, and the connection
' mHdlADO.
Imports VBLibrary

Partial Module Pack1

    '---------------------------------------------------------------------------------------
    ' fSvcPack661
    '
    ' *---------------------------------------------------------------------------------------
    '    FIN_CALENDARIO_CORES
    '    FIN_CALEND_HEADER
    '    FIN_CALEND_DETALHE
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack661() As String
        ' Holds the code of the step to resume after Prox_Tabela. Each step pushes exactly one
        ' code before jumping and Prox_Tabela pops it, so the stack is empty between steps.
        Dim stkRetorno As New Stack(Of Integer)
        ' Every run-time error from here on lands in Erro_Padrao, including a failing Execute
        ' inside Prox_Tabela.
        On Error GoTo Erro_Padrao

        Dim sSql As String = ""
        Dim iPosic As Short, iPosParentese As Short
        Dim sRotina As String = ""
        Dim sNomeTabela As String = ""
        Dim sText As String = ""
        Dim iQtdeTotal As Short
        Dim dPercent As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 661"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Three statements at most, so each adds a third. The opening call already shows
        ' CShort(33.33) = 33 before anything has run.
        dPercent = 100 / 3
        iQtdeTotal = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPercent * 1))
        VB6Methods.DoEvents6()

        ' Tablespace names are needed only when mClasseBD is 1, because only that branch appends
        ' TABLESPACE clauses. If either global is empty, SPTablespace is shown modally, and unless
        ' gfTSStatus comes back True the routine returns its message without touching the
        ' database.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sRotina = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack661 = "Tablespaces não informadas!"
                GoTo Sair_Funcao
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '------------------------------------------
        If Not fSeJaExisteTabela("FIN_CALENDARIO_CORES") Then
            sRotina = "Criando FIN_CALENDARIO_CORES"
            sSql = "CREATE " & mTableComplemento & " TABLE FIN_CALENDARIO_CORES ("
            ' No commas are added between columns or before Constraint, so the text fTpDado
            ' returns must carry its own separator. In every CREATE of this module, each primary
            ' key column gets True as the third argument.
            sSql = sSql & "TipoDaCor " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodigoDaCor " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Constraint PK_FNCALEND_COR "
            sSql = sSql & "Primary Key(TipoDaCor)"
            ' With mClasseBD 1, the key index goes to gsTSINDEX and the data to gsTSDADOS;
            ' otherwise the statement only closes the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 1 brings Prox_Tabela back to Versao661_Tab1, so the next table is checked after
            ' this one is created.
            stkRetorno.Push(1)
            GoTo Prox_Tabela
        End If

        '------------------------------------------
Versao661_Tab1:
        If Not fSeJaExisteTabela("FIN_CALEND_HEADER") Then
            sRotina = "Criando FIN_CALEND_HEADER"
            sSql = "CREATE " & mTableComplemento & " TABLE FIN_CALEND_HEADER ("
            sSql = sSql & "CodCalend " & fTpDado(10, 10, True, 0)
            sSql = sSql & "Descricao " & fTpDado(10, 70, True, 0)
            sSql = sSql & "Abrangencia " & fTpDado(3, 0, False, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Habilitado " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_CALHEADER "
            sSql = sSql & "Primary Key(CodCalend)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            stkRetorno.Push(2)
            GoTo Prox_Tabela
        End If

        '------------------------------------------
Versao661_Tab2:
        If Not fSeJaExisteTabela("FIN_CALEND_DETALHE") Then
            sRotina = "Criando FIN_CALEND_DETALHE"
            sSql = "CREATE " & mTableComplemento & " TABLE FIN_CALEND_DETALHE ("
            sSql = sSql & "CodCalend " & fTpDado(10, 10, True, 0)
            sSql = sSql & "Dia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "TipoOcorrencia " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_CALDETALHE "
            sSql = sSql & "Primary Key(CodCalend, Dia)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            stkRetorno.Push(3)
            GoTo Prox_Tabela
        End If

' Reached by falling through after the last check or from Prox_Tabela with code 3. Progress is
' forced to 100 even when steps were skipped.
Versao661_Fim:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string marks success; the other exits return the tablespace message or the
        ' error text.
        fSvcPack661 = ""

Sair_Funcao:
        ' Every exit passes here, including the error path answered with No, so the progress
        ' window is always closed.
        oProg.CR_Termina()
        Exit Function

Erro_Padrao:
        ' The message combines the error number and description, the step name in sRotina and the
        ' SQL text, so the failing statement can be read in the dialog.
        sText = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & sRotina & vbCrLf & _
            sSql
        ' Yes resumes at the statement after the failing one. When Execute fails, that is the rest
        ' of Prox_Tabela, so the step is still counted and control moves to the next table. No
        ' stores the text as the result and leaves through Sair_Funcao.
        If VB6Methods.MsgBox6(sText & "!Continua atualização?", vbApplicationModal + vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack661 = sText
            Resume Sair_Funcao
        End If

Prox_Tabela:
        ' sSql goes to AtualizaPostgres first, and mHdlADO then executes whatever sSql holds when
        ' that call returns.
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' For mClasseBD 0 only, the table name is cut from a CREATE statement and passed to
        ' sSetPermiteStrNula; text without the CREATE prefix is skipped.
        If mClasseBD = 0 Then
            iPosic = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosic Then
                iPosParentese = InStr(sSql, "(")
                ' Mid starts right after the CREATE ... TABLE prefix and stops before the first
                ' "(", and Trim drops the surrounding spaces. Example: prefix at 1, 20 characters
                ' long, "(" at 40 gives Mid(sSql, 21, 19), and " FIN_CALEND_HEADER " trims to
                ' "FIN_CALEND_HEADER".
                sNomeTabela = Trim(Mid(sSql, iPosic + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPosic - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        ' Only statements actually run are counted, so skipped tables leave the bar short until
        ' Versao661_Fim sets 100.
        iQtdeTotal = iQtdeTotal + 1
        ' dPercent is 100 / 3, so the value sent is a third per statement run: about 33 after the
        ' first and 100 after the third.
        iPosic = oProg.CR_SetProgresso(sRotina, CShort(iQtdeTotal * dPercent))
        VB6Methods.DoEvents6()
        ' Reaching Prox_Tabela with no pushed code raises error 3, sending control to Erro_Padrao
        ' instead of popping an empty stack.
        If stkRetorno.Count = 0 Then Err.Raise(3)
        ' The popped code picks the label that follows the step just run: 1 and 2 lead to the next
        ' table check, 3 to the end.
        Select Case stkRetorno.Pop()
            Case 1 : GoTo Versao661_Tab1
            Case 2 : GoTo Versao661_Tab2
            Case 3 : GoTo Versao661_Fim
        End Select
    End Function

    '---------------------------------------------------------------------------------------
    ' fSvcPack662
    '
    ' *---------------------------------------------------------------------------------------
    '    CTB_LANC_CTBL_CTB
    '    CTB_CAPA_LOTE
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack662() As String
        ' Uses the same step-and-return scheme as fSvcPack661, with codes 1 and 2.
        Dim stkRetorno As New Stack(Of Integer)
        On Error GoTo Erro_Padrao

        Dim sSql As String = ""
        Dim iPosic As Short, iPosParentese As Short
        Dim sRotina As String = ""
        Dim sNomeTabela As String = ""
        Dim sText As String = ""
        Dim iQtdeTotal As Short
        Dim dPercent As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 662"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two statements at most, so each adds 50, and the opening call already shows 50.
        dPercent = 100 / 2
        iQtdeTotal = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPercent * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sRotina = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack662 = "Tablespaces não informadas!"
                GoTo Sair_Funcao
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '------------------------------------------
        If Not fSeJaExisteTabela("CTB_CAPA_LOTE") Then
            sRotina = "Criando CTB_CAPA_LOTE"
            sSql = "CREATE " & mTableComplemento & " TABLE CTB_CAPA_LOTE ("
            sSql = sSql & "Empresa " & fTpDado(10, 2, True, 0)
            sSql = sSql & "Sistema_Gerador " & fTpDado(10, 8, False, 0)
            sSql = sSql & "Periodo_Contab " & fTpDado(10, 8, True, 0)
            sSql = sSql & "Segmto_Periodo " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Lote_Controle " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Usuario " & fTpDado(10, 8, False, 0)
            sSql = sSql & "Moeda " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Qtd_Tot_Lancto " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Val_Tot_Lancto " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_CAPALOTE "
            sSql = sSql & "Primary Key(Empresa,Periodo_Contab,Segmto_Periodo,Lote_Controle)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 1 returns to Versao662_Tab1 for the second table.
            stkRetorno.Push(1)
            GoTo Prox_Tabela
        End If

        '------------------------------------------
Versao662_Tab1:
        ' Reached either through Prox_Tabela or by falling through when the first table already
        ' exists, so this check runs in both cases.
        If Not fSeJaExisteTabela("CTB_LANC_CTBL_CTB ") Then
            sRotina = "Criando CTB_LANC_CTBL_CTB "
            sSql = "CREATE " & mTableComplemento & " TABLE CTB_LANC_CTBL_CTB ("
            sSql = sSql & "Empresa " & fTpDado(10, 2, True, 0)
            sSql = sSql & "Sistema_Gerador " & fTpDado(10, 8, False, 0)
            sSql = sSql & "Periodo_Contab " & fTpDado(10, 8, True, 0)
            sSql = sSql & "Segmto_Periodo " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Cta_Deb " & fTpDado(10, 10, False, 0)
            sSql = sSql & "Cta_Cre " & fTpDado(10, 10, False, 0)
            sSql = sSql & "Dat_Movto " & fTpDado(8, 0, False, 0)
            sSql = sSql & "Dat_Vencto " & fTpDado(8, 0, False, 0)
            sSql = sSql & "Dat_Conversao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "Val_Lancto " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Qtd_Outra_Moeda " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Hist_Padrao " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Compl_Hist " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Linha_Produto " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Linha_Receita " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Segmto_Mercado " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Classe_Uso " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Num_Relacionto " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Lote_Contab " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Num_Lancto " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Empresa_Origem " & fTpDado(10, 2, False, 0)
            sSql = sSql & "Sequencia_Registro " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Lote_Controle " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Seq_Lote_Controle " & fTpDado(4, 0, False, 0)
            sSql = sSql & "Tip_Info_Compl " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Info_Compl " & fTpDado(10, 19, False, 0)
            sSql = sSql & "Constraint PK_CTBL_CTB "
            ' Sequencia_Registro completes this key, so Lote_Controle is an ordinary nullable-flag
            ' column here, unlike in CTB_CAPA_LOTE.
            sSql = sSql & "Primary Key(Empresa,Periodo_Contab,Segmto_Periodo,Sequencia_Registro)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 2 leads to Versao662_Fim, the last step.
            stkRetorno.Push(2)
            GoTo Prox_Tabela
        End If

Versao662_Fim:
        ' Forced to 100 whatever number of statements ran.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack662 = ""

Sair_Funcao:
        oProg.CR_Termina()
        Exit Function

Erro_Padrao:
        sText = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & sRotina & vbCrLf & _
            sSql
        ' Yes resumes after the failing statement, so a failed CREATE still lets the next table be
        ' tried. No returns the error text.
        If VB6Methods.MsgBox6(sText & "!Continua atualização?", vbApplicationModal + vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack662 = sText
            Resume Sair_Funcao
        End If

Prox_Tabela:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' Table registration happens only for mClasseBD 0 and only for CREATE text.
        If mClasseBD = 0 Then
            iPosic = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosic Then
                iPosParentese = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPosic + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPosic - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iQtdeTotal = iQtdeTotal + 1
        ' With dPercent at 50, one statement shows 50 and two show 100.
        iPosic = oProg.CR_SetProgresso(sRotina, CShort(iQtdeTotal * dPercent))
        VB6Methods.DoEvents6()
        ' Error 3 signals that Prox_Tabela was reached without a pushed code.
        If stkRetorno.Count = 0 Then Err.Raise(3)
        Select Case stkRetorno.Pop()
            Case 1 : GoTo Versao662_Tab1
            Case 2 : GoTo Versao662_Fim
        End Select
    End Function

    '---------------------------------------------------------------------------------------
    ' fSvcPack663
    '
    ' *---------------------------------------------------------------------------------------
    '    CPA_ESCALA_PADRAO
    '    CPA_ESCALA_DETALHE
    '    CPA_ESCALA
    '    CPA_ESCALA_TURMA
    '    CPA_REL_ESCALA_DET
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack663() As String
        ' Uses the same step-and-return scheme, with codes 1 to 6.
        Dim stkRetorno As New Stack(Of Integer)
        On Error GoTo Erro_Padrao

        Dim sSql As String = ""
        Dim iPosic As Short, iPosParentese As Short
        Dim sRotina As String = ""
        Dim sNomeTabela As String = ""
        Dim sText As String = ""
        Dim iQtdeTotal As Short
        Dim dPercent As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 663"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Six steps, each worth 100/6: CShort gives 17, 33, 50, 67, 83 and 100 after one to six
        ' statements. The opening call shows 17.
        dPercent = 100 / 6
        iQtdeTotal = 0
        oProg.CR_SetProgresso("Verificação", CShort(dPercent * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sRotina = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack663 = "Tablespaces não informadas!"
                GoTo Sair_Funcao
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '------------------------------------------
        If Not fSeJaExisteColuna("CPA_ESCALA", "Descricao") Then

            ' This runs only when CPA_ESCALA lacks the Descricao column. If the column is present,
            ' the whole rebuild is skipped. A missing table is not dropped, only created below.
            If fSeJaExisteTabela("CPA_ESCALA") Then mHdlADO.Execute("DROP TABLE CPA_ESCALA")

            ' The DROP above runs straight on mHdlADO, so it is neither passed to AtualizaPostgres
            ' nor counted toward progress.
            sRotina = "Criando CPA_ESCALA"
            sSql = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodEscala " & fTpDado(10, 10, True, 0)
            sSql = sSql & "Descricao " & fTpDado(10, 50, False, 0)
            sSql = sSql & "Constraint PK_ESCALA "
            sSql = sSql & "Primary Key(CodEmpresa,Competencia,CodEscala)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 1 continues with the three tables rebuilt together with CPA_ESCALA.
            stkRetorno.Push(1)
            GoTo Prox_Tabela
        Else
            ' Versao663_Tab4 and Versao663_Tab5 still run on this path, each with its own check.
            GoTo Versao663_Tab4
        End If

        '------------------------------------------
Versao663_Tab1:
        ' This is reached only after CPA_ESCALA was rebuilt. This table and the two after it are
        ' dropped when present and recreated, so any rows they held are discarded.
        If fSeJaExisteTabela("CPA_ESCALA_TURMA") Then mHdlADO.Execute("DROP TABLE CPA_ESCALA_TURMA")

        ' Unlike the other steps, this CREATE and the next two have no existence test, so each
        ' runs every time control reaches it.
        sRotina = "Criando CPA_ESCALA_TURMA"
        sSql = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_TURMA ("
        sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
        sSql = sSql & "CodTurma " & fTpDado(10, 2, False, 0)
        sSql = sSql & "Descricao " & fTpDado(10, 50, False, 0)
        sSql = sSql & "Constraint PK_ESCTURMA "
        ' CodPessoa alone is the key, so the table holds one row per CodPessoa.
        sSql = sSql & "Primary Key(CodPessoa)"
        If mClasseBD = 1 Then
            sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
            sSql = sSql & ") TABLESPACE " & gsTSDADOS
        Else
            sSql = sSql & ")"
        End If

        ' Code 2 moves on to CPA_ESCALA_DETALHE.
        stkRetorno.Push(2)
        GoTo Prox_Tabela

        '------------------------------------------
Versao663_Tab2:
        If fSeJaExisteTabela("CPA_ESCALA_DETALHE") Then mHdlADO.Execute("DROP TABLE CPA_ESCALA_DETALHE")

        sRotina = "Criando CPA_ESCALA_DETALHE"
        sSql = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_DETALHE ("
        sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
        sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
        ' Cracha is part of the four-column key, with size 50.
        sSql = sSql & "Cracha " & fTpDado(10, 50, True, 0)
        sSql = sSql & "DataEscalada " & fTpDado(8, 0, True, 0)
        sSql = sSql & "CodHorario " & fTpDado(10, 8, False, 0)
        sSql = sSql & "Cumprida " & fTpDado(3, 0, False, 0)
        sSql = sSql & "Constraint PK_ESCALA_DET "
        sSql = sSql & "Primary Key(CodEmpresa,Competencia,Cracha,DataEscalada)"
        If mClasseBD = 1 Then
            sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
            sSql = sSql & ") TABLESPACE " & gsTSDADOS
        Else
            sSql = sSql & ")"
        End If

        ' Code 3 moves on to CPA_ESCALA_PADRAO.
        stkRetorno.Push(3)
        GoTo Prox_Tabela

        '------------------------------------------
Versao663_Tab3:
        ' As above, the DROP bypasses Prox_Tabela and is not counted.
        If fSeJaExisteTabela("CPA_ESCALA_PADRAO") Then mHdlADO.Execute("DROP TABLE CPA_ESCALA_PADRAO")

        sRotina = "Criando CPA_ESCALA_PADRAO"
        sSql = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_PADRAO ("
        sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
        sSql = sSql & "CodEscala " & fTpDado(10, 10, True, 0)
        sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
        sSql = sSql & "Data " & fTpDado(8, 0, True, 0)
        sSql = sSql & "CodHorario " & fTpDado(10, 8, False, 0)
        sSql = sSql & "Constraint PK_ESCALA_PAD "
        ' Column order in this key differs from CPA_ESCALA, with CodEscala ahead of Competencia.
        sSql = sSql & "Primary Key(CodEmpresa,CodEscala,Competencia,Data)"
        If mClasseBD = 1 Then
            sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
            sSql = sSql & ") TABLESPACE " & gsTSDADOS
        Else
            sSql = sSql & ")"
        End If

        ' Code 4 leads to Versao663_Tab4, the same label reached directly when CPA_ESCALA already
        ' has Descricao.
        stkRetorno.Push(4)
        GoTo Prox_Tabela

        '------------------------------------------
Versao663_Tab4:
        ' Only this step alters an existing table. Here the fourth argument to fTpDado is 2, while
        ' every CREATE column in this module passes 0.
        If Not fSeJaExisteColuna("CPA_PESSOA", "CodEscala") Then
            sRotina = "Alterando CPA_PESSOA"
            ' sInc, sAP and sFP come from InicializaVariaveis, so that call must
            ' stay before this step. This is not a CREATE, so Prox_Tabela skips sSetPermiteStrNula
            ' for it.
            sSql = "ALTER TABLE CPA_PESSOA" & sInc & sAP
            sSql = sSql & "CodEscala " & fTpDado(10, 10, False, 2)
            sSql = sSql & sFP

            ' Code 5 continues with the last table check.
            stkRetorno.Push(5)
            GoTo Prox_Tabela
        End If

        '------------------------------------------
Versao663_Tab5:
        ' Created only when missing; this table is never dropped.
        If Not fSeJaExisteTabela("CPA_REL_ESCALA_DET") Then
            sRotina = "Criando CPA_REL_ESCALA_DET"
            sSql = "CREATE " & mTableComplemento & " TABLE CPA_REL_ESCALA_DET ("
            sSql = sSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "Data " & fTpDado(8, 0, True, 0)
            sSql = sSql & "Cracha " & fTpDado(10, 50, True, 0)
            ' CodHorario is passed True though it is not part of the key.
            sSql = sSql & "CodHorario " & fTpDado(10, 8, True, 0)
            sSql = sSql & "Constraint PK_REL_ESCALA_DET "
            sSql = sSql & "Primary Key(NroEstacao,CodEmpresa,Competencia,CodPessoa,Data)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' Code 6 is the last and leads to Versao663_Fim.
            stkRetorno.Push(6)
            GoTo Prox_Tabela
        End If

Versao663_Fim:
        ' Forced to 100 even when only some steps ran.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack663 = ""

Sair_Funcao:
        oProg.CR_Termina()
        Exit Function

Erro_Padrao:
        sText = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
            "Processo: " & sRotina & vbCrLf & _
            sSql
        ' Yes resumes after the failing statement, so a failed DROP still lets its CREATE be
        ' tried. No returns the error text.
        If VB6Methods.MsgBox6(sText & "!Continua atualização?", vbApplicationModal + vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack663 = sText
            Resume Sair_Funcao
        End If

Prox_Tabela:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)

        ' ALTER text for CPA_PESSOA does not match the CREATE search and is not registered.
        If mClasseBD = 0 Then
            iPosic = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPosic Then
                iPosParentese = InStr(sSql, "(")
                sNomeTabela = Trim(Mid(sSql, iPosic + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPosic - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        iQtdeTotal = iQtdeTotal + 1
        ' When CPA_ESCALA already has Descricao and both later steps run, iQtdeTotal reaches 2,
        ' and the bar shows CShort(33.33) = 33 before Versao663_Fim sets 100.
        iPosic = oProg.CR_SetProgresso(sRotina, CShort(iQtdeTotal * dPercent))
        VB6Methods.DoEvents6()
        ' Error 3 signals that Prox_Tabela was reached without a pushed code.
        If stkRetorno.Count = 0 Then Err.Raise(3)
        ' Each code maps to the label after the step that pushed it. Codes 4 and 5 lead into the
        ' two conditional steps, and 6 leads to the end.
        Select Case stkRetorno.Pop()
            Case 1 : GoTo Versao663_Tab1
            Case 2 : GoTo Versao663_Tab2
            Case 3 : GoTo Versao663_Tab3
            Case 4 : GoTo Versao663_Tab4
            Case 5 : GoTo Versao663_Tab5
            Case 6 : GoTo Versao663_Fim
        End Select
    End Function
End Module
