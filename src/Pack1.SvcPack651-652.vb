' Applies two numbered schema updates to the database behind mHdlADO, while driving the oProg
' progress window and asking the user on each error whether to go on. fSvcPack651 adds columns,
' creates lookup and link tables and resets three CARACTERISTICA_HEADER rows. It then calls
' fAlimTabAdvDefRecl, which copies the lawyer codes held on each CPJ_PROCESSO row into the new
' link tables. fSvcPack652 adds address columns to WEB_PESSOA_ENDERECO. Both update functions
' route every statement through one local DefinirEstrutura block, using a stack of numeric return
' labels. Each returns an empty string on success and error text when stopped.
Imports VBLibrary
Imports ADODB

Partial Module Pack1

    Function fSvcPack651() As String

        ' Stands in for GoSub: each step pushes its number before jumping to DefinirEstrutura,
        ' which pops it to pick the Retorno_n label to jump back to. Each push is popped before
        ' the next, so it holds at most one entry.
        Dim iStackProcRetorno As New Stack(Of Integer)
        ' TrataErro sits past Exit Function and is reached only through this handler.
        ' DefinirEstrutura sits past Resume TerminoRotinaIDE and is reached only by GoTo.
        On Error GoTo TrataErro

        Dim sSQLTabela As String
        Dim iPos, iPos1 As Short
        Dim sNomeRotina As String
        Dim sNomeTabelaAlterada As String
        Dim sDescricaoErro As String
        Dim iContador As Short
        Dim MaxProc As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sAP As String
        Dim sFP As String

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 651"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' 17 counts every statement that can pass through DefinirEstrutura: 11 guarded
        ' ALTER/CREATE steps and 6 CARACTERISTICA_HEADER statements. Each is worth 100 / 17, about
        ' 5.88 percent.
        MaxProc = 100 / 17
        iContador = 0

        ' The first bar position is one step's worth, about 5.88, before any statement has run.
        oProg.CR_SetProgresso("Verificação", MaxProc * 1)
        VB6Methods.DoEvents6()

        ' Only when mClasseBD is 1 do the CREATE statements below append tablespace clauses, so
        ' both names must be known before any statement is built.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeRotina = "Solicitação Tablespaces"
            ' gfTSStatus is read right after this call, so the prompt must have set it by the time
            ' Show returns. If it reports failure, the update stops before touching the database.
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack651 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializar as clausulas pelo tipo de banco de dados
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Tabela CPJ_ADVOGADO
        If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Telefone") Then
            sNomeRotina = "Alterando CPJ_ADVOGADO"
            sSQLTabela = "ALTER TABLE CPJ_ADVOGADO" & sInc & sAP
            sSQLTabela = sSQLTabela & "Telefone " & fTpDado(10, 15, False, 4)
            sSQLTabela = sSQLTabela & sFP
            ' The pushed number must match the Retorno_n label that follows this If. A push with
            ' no Case in the Select at the end falls out of the function without closing the
            ' progress window.
            iStackProcRetorno.Push(1)
            GoTo DefinirEstrutura
        End If
Retorno_1:
        'Tabela CPJ_PROCESSO
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "Provisao") Then
            ' Only Provisao is tested, yet four columns are added, so the group is added or
            ' skipped as a whole. If Provisao exists, the other three are not checked.
            sNomeRotina = "Alterando CPJ_PROCESSO"
            sSQLTabela = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            ' In each column list, every column but the last passes 3 as the final argument to
            ' fTpDado, and the last passes 4. Keep that pattern when adding or reordering columns.
            sSQLTabela = sSQLTabela & "CodComarca " & fTpDado(3, 0, False, 3)
            sSQLTabela = sSQLTabela & "CodRegiao " & fTpDado(3, 0, False, 3)
            sSQLTabela = sSQLTabela & "Provisao " & fTpDado(7, 0, False, 3)
            sSQLTabela = sSQLTabela & "GrauRisco " & fTpDado(7, 0, False, 4)
            sSQLTabela = sSQLTabela & sFP
            iStackProcRetorno.Push(2)
            GoTo DefinirEstrutura
        End If
Retorno_2:
        'Tabela CPJ_PROCESSO
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "TipoCnjTst") Then
            sNomeRotina = "Alterando CPJ_PROCESSO"
            sSQLTabela = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            sSQLTabela = sSQLTabela & "TipoCnjTst " & fTpDado(3, 0, False, 4)
            sSQLTabela = sSQLTabela & sFP
            iStackProcRetorno.Push(3)
            GoTo DefinirEstrutura
        End If
Retorno_3:
        'Tabela CPJ_PROCESSO
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "Email1") Then
            sNomeRotina = "Alterando CPJ_PROCESSO"
            sSQLTabela = "ALTER TABLE CPJ_PROCESSO" & sInc & sAP
            ' Email1 guards all five e-mail columns in one ALTER.
            sSQLTabela = sSQLTabela & "Email1 " & fTpDado(10, 100, False, 3)
            sSQLTabela = sSQLTabela & "Email2 " & fTpDado(10, 100, False, 3)
            sSQLTabela = sSQLTabela & "Email3 " & fTpDado(10, 100, False, 3)
            sSQLTabela = sSQLTabela & "Email4 " & fTpDado(10, 100, False, 3)
            sSQLTabela = sSQLTabela & "Email5 " & fTpDado(10, 100, False, 4)
            sSQLTabela = sSQLTabela & sFP
            iStackProcRetorno.Push(4)
            GoTo DefinirEstrutura
        End If
Retorno_4:

        'MOTIVO RELEVANCIA
        If Not fSeJaExisteTabela("MOTRELV") Then
            sNomeRotina = "Criando MOTRELV"
            ' mTableComplemento is placed between CREATE and TABLE. DefinirEstrutura searches for
            ' the same text to find the table name, so both spellings must stay identical.
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE MOTRELV ("
            sSQLTabela = sSQLTabela & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQLTabela = sSQLTabela & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQLTabela = sSQLTabela & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_MOTRELV "
            sSQLTabela = sSQLTabela & "Primary Key(cadCodDetAssunto)"
            ' With mClasseBD 1 the primary key index goes to gsTSINDEX and the table to gsTSDADOS.
            ' The closing parenthesis comes before the TABLESPACE clause, whereas the other branch
            ' only closes the column list.
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(5)
            GoTo DefinirEstrutura
        End If
Retorno_5:

        '------------------------------------------------------------------------------
        'inicio COMARCA
        '------------------------------------------------------------------------------
        If Not fSeJaExisteTabela("COMARCA") Then
            sNomeRotina = "Criando COMARCA"
            ' COMARCA and REGIAO reuse the MOTRELV layout exactly, down to the column names; only
            ' the table and constraint names differ.
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE COMARCA ("
            sSQLTabela = sSQLTabela & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQLTabela = sSQLTabela & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQLTabela = sSQLTabela & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_COMARCA "
            sSQLTabela = sSQLTabela & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(6)
            GoTo DefinirEstrutura
        End If
Retorno_6:

        '------------------------------------------------------------------------------
        'inicio REGIAO
        '------------------------------------------------------------------------------
        If Not fSeJaExisteTabela("REGIAO") Then
            sNomeRotina = "Criando REGIAO"
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE REGIAO ("
            sSQLTabela = sSQLTabela & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQLTabela = sSQLTabela & "cadDenominacao " & fTpDado(10, 100, False, 0)
            sSQLTabela = sSQLTabela & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_REGIAO "
            sSQLTabela = sSQLTabela & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(7)
            GoTo DefinirEstrutura
        End If
Retorno_7:

        'Criar Tabela CPJ_PROCESSO_ADV_DEFESA
        If Not fSeJaExisteTabela("CPJ_PROCESSO_ADV_DEFESA") Then
            sNomeRotina = "Criando CPJ_PROCESSO_ADV_DEFESA"
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_ADV_DEFESA ("
            ' The composite key (Processo, codAdvDefesa) lets fAlimTabAdvDefRecl insert one row
            ' per process and lawyer. A repeated pair fails on insert.
            sSQLTabela = sSQLTabela & "Processo " & fTpDado(10, 30, True, 0)
            sSQLTabela = sSQLTabela & "codAdvDefesa " & fTpDado(10, 10, True, 0)
            ' Preponderante is filled with 1 for every row that fAlimTabAdvDefRecl copies.
            sSQLTabela = sSQLTabela & "Preponderante " & fTpDado(3, 0, True, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_PROC_ADVD "
            sSQLTabela = sSQLTabela & "Primary Key(Processo, codAdvDefesa)"
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(8)
            GoTo DefinirEstrutura
        End If
Retorno_8:

        'Criar Tabela CPJ_PROCESSO_ADV_RECLAMANTE
        If Not fSeJaExisteTabela("CPJ_PROCESSO_ADV_RECLAMANTE") Then
            sNomeRotina = "Criando CPJ_PROCESSO_ADV_RECLAMANTE"
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_ADV_RECLAMANTE ("
            sSQLTabela = sSQLTabela & "Processo " & fTpDado(10, 30, True, 0)
            sSQLTabela = sSQLTabela & "codAdvReclam " & fTpDado(10, 10, True, 0)
            sSQLTabela = sSQLTabela & "Preponderante " & fTpDado(3, 0, True, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_PROC_ADVR "
            sSQLTabela = sSQLTabela & "Primary Key(Processo, codAdvReclam)"
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(9)
            GoTo DefinirEstrutura
        End If
Retorno_9:

        'Criar Tabela CPJ_PROCESSO_MOTIVO_RELV
        If Not fSeJaExisteTabela("CPJ_PROCESSO_MOTIVO_RELV") Then
            sNomeRotina = "Criando CPJ_PROCESSO_MOTIVO_RELV"
            sSQLTabela = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_MOTIVO_RELV ("
            sSQLTabela = sSQLTabela & "Processo " & fTpDado(10, 30, True, 0)
            sSQLTabela = sSQLTabela & "codMotivoRelv " & fTpDado(10, 10, True, 0)
            sSQLTabela = sSQLTabela & "Constraint PK_PROC_MOTR "
            sSQLTabela = sSQLTabela & "Primary Key(Processo, codMotivoRelv)"
            If mClasseBD = 1 Then
                sSQLTabela = sSQLTabela & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLTabela = sSQLTabela & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLTabela = sSQLTabela & ")"
            End If
            iStackProcRetorno.Push(10)
            GoTo DefinirEstrutura
        End If
Retorno_10:
        'Tabela CPJ_FASE_AUDIENCIA
        If Not fSeJaExisteColuna("CPJ_FASE_AUDIENCIA", "Observacao1") Then
            ' Observacao1 guards all six observation columns.
            sNomeRotina = "Alterando CPJ_FASE_AUDIENCIA"
            sSQLTabela = "ALTER TABLE CPJ_FASE_AUDIENCIA" & sInc & sAP
            sSQLTabela = sSQLTabela & "Observacao1 " & fTpDado(10, 250, False, 3)
            sSQLTabela = sSQLTabela & "Observacao2 " & fTpDado(10, 250, False, 3)
            sSQLTabela = sSQLTabela & "Observacao3 " & fTpDado(10, 250, False, 3)
            sSQLTabela = sSQLTabela & "Observacao4 " & fTpDado(10, 250, False, 3)
            sSQLTabela = sSQLTabela & "Observacao5 " & fTpDado(10, 250, False, 3)
            sSQLTabela = sSQLTabela & "Observacao6 " & fTpDado(10, 250, False, 4)
            sSQLTabela = sSQLTabela & sFP
            iStackProcRetorno.Push(11)
            GoTo DefinirEstrutura
        End If
Retorno_11:

        ' Excluir e incluir valores de caracteristicas para MOTRELV / COMARCA / REGIAO
        'MOTIVO RELEVANCIA
        sNomeRotina = "Atualizando Características..."
        ' The DELETE and INSERT run on every execution, without a guard, so repeated runs keep the
        ' MOTRELV header row exactly as written below instead of raising a duplicate error.
        sSQLTabela = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='MOTRELV'"
        iStackProcRetorno.Push(12)
        GoTo DefinirEstrutura
Retorno_12:
        ' The INSERT gives no column list, so it depends on CARACTERISTICA_HEADER having exactly
        ' these four columns in this order.
        sSQLTabela = "INSERT INTO CARACTERISTICA_HEADER VALUES ('MOTRELV','Motivos Relevância',1,NULL)"
        iStackProcRetorno.Push(13)
        GoTo DefinirEstrutura
Retorno_13:

        'COMARCA 
        sNomeRotina = "Atualizando Características..."

        sSQLTabela = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='COMARCA'"
        iStackProcRetorno.Push(14)
        GoTo DefinirEstrutura
Retorno_14:

        sSQLTabela = "INSERT INTO CARACTERISTICA_HEADER VALUES ('COMARCA','Comarca',1,NULL)"
        iStackProcRetorno.Push(15)
        GoTo DefinirEstrutura
Retorno_15:

        'REGIAO 
        sNomeRotina = "Atualizando Características..."

        sSQLTabela = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='REGIAO'"
        iStackProcRetorno.Push(16)
        GoTo DefinirEstrutura
Retorno_16:

        sSQLTabela = "INSERT INTO CARACTERISTICA_HEADER VALUES ('REGIAO','Região',1,NULL)"
        iStackProcRetorno.Push(17)
        GoTo DefinirEstrutura
Retorno_17:

        ' This must run after the link tables above exist. Its own failures are prompted inside it;
        ' when the user stops there, its message in mMsgErro is returned here.
        mMsgErro = ""
        ' A False result with mMsgErro still empty is not a failure: fAlimTabAdvDefRecl returns
        ' False without a message when a link table already has rows. Only a message the user
        ' chose to stop on ends the update here.
        If Not fAlimTabAdvDefRecl() AndAlso mMsgErro <> "" Then
            fSvcPack651 = mMsgErro
            GoTo TerminoRotinaIDE
        End If

        ' The bar jumps to 100 here even when skipped steps left it lower. For example, if every
        ' guarded step is skipped, only the 6 header statements run, and the bar stops near 35.3
        ' before this call.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string tells the caller the update succeeded. Any other text is the reason it
        ' stopped.
        fSvcPack651 = ""

' Every exit after the tablespace check passes through here so that the progress window is always
' closed.
TerminoRotinaIDE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message is "(number)-description", then the step name, then the failing SQL, with
        ' "!Continua atualização?" appended straight after the SQL.
        sDescricaoErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sNomeRotina & vbNewLine & sSQLTabela
        If VB6Methods.MsgBox6(sDescricaoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            ' Resume Next continues after the failing statement. If mHdlADO.Execute fails inside
            ' DefinirEstrutura, control stays in that block, still counts the step and pops its
            ' return label, so only that statement is lost and the update goes on.
            Resume Next
        End If

        ' On No, the error text becomes the result and the function leaves through
        ' TerminoRotinaIDE.
        fSvcPack651 = sDescricaoErro

        Resume TerminoRotinaIDE
DefinirEstrutura:
        ' AtualizaPostgres receives each statement just before mHdlADO executes it, for all 17
        ' statements alike.
        Call AtualizaPostgres(sSQLTabela)
        mHdlADO.Execute(sSQLTabela)

        ' When mClasseBD is 0, each new table is passed to sSetPermiteStrNula right after it is
        ' created. ALTER, DELETE and INSERT text lacks the CREATE prefix, so iPos is 0 and nothing
        ' happens.
        If mClasseBD = 0 Then
            iPos = InStr(sSQLTabela, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos1 = InStr(sSQLTabela, "(")
                ' The table name is the text between the end of the CREATE prefix and the first
                ' "(". For example, with the prefix at 1, length L and "(" at position p, Mid
                ' takes p-1-L characters from 1+L, and Trim leaves "MOTRELV".
                sNomeTabelaAlterada = Trim(Mid(sSQLTabela, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabelaAlterada)
            End If
        End If

        ' The counter rises only for statements that were executed. A guarded step skipped because
        ' its column or table already exists never reaches this line.
        iContador = iContador + 1
        ' Progress grows by MaxProc (100 / 17) for each statement run, so it reaches 100 only when
        ' all 17 run.
        iPos = oProg.CR_SetProgresso(sNomeRotina, iContador * MaxProc)
        ' Lets the progress window repaint between statements, since the whole update runs on one
        ' thread.
        VB6Methods.DoEvents6()

        ' An empty stack means the block was entered without a push. Raising here sends control to
        ' TrataErro instead of popping from an empty stack.
        If iStackProcRetorno.Count = 0 Then Err.Raise(3)
        Select Case iStackProcRetorno.Pop()
            Case 1 : GoTo Retorno_1
            Case 2 : GoTo Retorno_2
            Case 3 : GoTo Retorno_3
            Case 4 : GoTo Retorno_4
            Case 5 : GoTo Retorno_5
            Case 6 : GoTo Retorno_6
            Case 7 : GoTo Retorno_7
            Case 8 : GoTo Retorno_8
            Case 9 : GoTo Retorno_9
            Case 10 : GoTo Retorno_10
            Case 11 : GoTo Retorno_11
            Case 12 : GoTo Retorno_12
            Case 13 : GoTo Retorno_13
            Case 14 : GoTo Retorno_14
            Case 15 : GoTo Retorno_15
            Case 16 : GoTo Retorno_16
            Case 17 : GoTo Retorno_17
        End Select
    End Function

    ''' <summary>
    ''' Fills CPJ_PROCESSO_ADV_DEFESA and CPJ_PROCESSO_ADV_RECLAMANTE from the codAdvDefesa and
    ''' CodAdvRecte fields of each CPJ_PROCESSO row, keyed by its Numero. It copies only when both
    ''' tables are empty, so a rerun adds nothing. It returns True after a full copy, and False if a
    ''' table already had rows or the user stopped on an error; only the stop also sets mMsgErro.
    ''' </summary>
    Function fAlimTabAdvDefRecl() As Boolean
        On Error GoTo TrataErro

        Dim mRs As Recordset 'utilizado para o processo de Alimentação das tabelas CPJ_PROCESSO_ADV_DEFESA/RECLAMANTE
        Dim sSql As String
        Dim sNomeRotina, sDescricaoErro As String

        sSql = "SELECT * FROM CPJ_PROCESSO_ADV_DEFESA"
        sNomeRotina = ""
        sDescricaoErro = ""
        ' The two emptiness probes select whole tables only to read EOF; any row at all skips the
        ' copy.
        mRs = mHdlADO.Execute(sSql, , 0)

        If Not mRs.EOF Then
            ' Leaving here skips the assignment to True, so the function returns False while
            ' mMsgErro stays empty.
            GoTo SaidaNormalFuncao
        End If

        sSql = "SELECT * FROM CPJ_PROCESSO_ADV_RECLAMANTE"
        ' The open recordset is closed before mRs is reassigned, and again at the exit label, so
        ' no reader is left open on the connection.
        If Not mRs Is Nothing AndAlso mRs.State <> ObjectStateEnum.adStateClosed Then mRs.Close()
        mRs = mHdlADO.Execute(sSql, , 0)

        If Not mRs.EOF Then
            GoTo SaidaNormalFuncao
        End If

        sSql = "SELECT * FROM CPJ_PROCESSO"
        If Not mRs Is Nothing AndAlso mRs.State <> ObjectStateEnum.adStateClosed Then mRs.Close()
        mRs = mHdlADO.Execute(sSql, , 0)

        ' Each process row yields at most one defense and one plaintiff link. Two rows with the
        ' same Numero and lawyer code would break the primary key and open the error prompt.
        While Not mRs.EOF
            'Alimentação da tabela de Advogado Defesa
            If Not VB6VariantMethods.IsNull6(mRs.Fields("codAdvDefesa").Value) Then
                If Trim(mRs.Fields("codAdvDefesa").Value) <> "" Then
                    sSql = "INSERT INTO CPJ_PROCESSO_ADV_DEFESA"
                    sSql = sSql & "("
                    sSql = sSql & "Processo,"
                    sSql = sSql & "codAdvDefesa,"
                    sSql = sSql & "Preponderante"
                    sSql = sSql & ")"
                    sSql = sSql & " VALUES "
                    sSql = sSql & "("
                    ' Values are embedded as quoted literals with single quotes doubled, so a
                    ' Numero of A'1 is written as 'A''1'. Appending "" turns the field value into
                    ' text before Replace.
                    sSql = sSql & "'" & Replace(mRs.Fields("Numero").Value & "", "'", "''") & "',"
                    sSql = sSql & "'" & Replace(mRs.Fields("codAdvDefesa").Value & "", "'", "''") & "',"
                    sSql = sSql & "1"
                    sSql = sSql & ")"
                    mHdlADO.Execute(sSql)
                End If
            End If
            'Alimentação da tabela de Advogado Reclamante
            If Not VB6VariantMethods.IsNull6(mRs.Fields("CodAdvRecte").Value) Then
                If Trim(mRs.Fields("CodAdvRecte").Value) <> "" Then
                    sSql = "INSERT INTO CPJ_PROCESSO_ADV_RECLAMANTE"
                    sSql = sSql & "("
                    sSql = sSql & "Processo,"
                    sSql = sSql & "codAdvReclam,"
                    sSql = sSql & "Preponderante"
                    sSql = sSql & ")"
                    sSql = sSql & " VALUES "
                    sSql = sSql & "("
                    sSql = sSql & "'" & Replace(mRs.Fields("Numero").Value & "", "'", "''") & "',"
                    sSql = sSql & "'" & Replace(mRs.Fields("CodAdvRecte").Value & "", "'", "''") & "',"
                    sSql = sSql & "1"
                    sSql = sSql & ")"
                    mHdlADO.Execute(sSql)
                End If
            End If
            ' DoEvents6 on each row keeps the window responsive during a long copy. MoveNext must
            ' stay last in the loop, or the loop never ends.
            mRs.MoveNext()
            VB6Methods.DoEvents6()
        End While

        ' Reached only after every CPJ_PROCESSO row has been read, including rows whose failed
        ' inserts the user chose to skip.
        fAlimTabAdvDefRecl = True

' Shared by the early exits, the normal end and the error path, so the recordset is always closed
' and released.
SaidaNormalFuncao:
        If Not mRs Is Nothing AndAlso mRs.State <> ObjectStateEnum.adStateClosed Then mRs.Close()
        mRs = Nothing
        Exit Function

TrataErro:
        ' sNomeRotina is never filled here, so the "Processo:" line is empty. The failing SQL in
        ' sSql identifies the statement.
        sDescricaoErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sNomeRotina & vbNewLine & sSql
        If VB6Methods.MsgBox6(sDescricaoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            ' Yes continues with the statement after the failing insert, so that process row's
            ' other link or the next row is still tried.
            Resume Next
        End If

        fAlimTabAdvDefRecl = False
        ' mMsgErro carries the text back to fSvcPack651, which cleared it before the call and
        ' stops the update only when it is non-empty.
        mMsgErro = sDescricaoErro
        Resume SaidaNormalFuncao

    End Function

    ''' <summary>
    ''' Follows the same statement loop and error prompt as fSvcPack651, with a single guarded step
    ''' that adds ten address columns.
    ''' </summary>
    Function fSvcPack652() As String

        Dim iStackProcRetorno As New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim sSQLTabela As String
        Dim iPos, iPos1 As Short
        Dim sNomeRotina As String
        Dim sNomeTabelaAlterada As String
        Dim sDescricaoErro As String
        Dim iContador As Short
        Dim MaxProc As Double

        Dim sInc As String
        Dim sAlt As String
        Dim sAP As String
        Dim sFP As String

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 652"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' With one possible statement, each step is worth the whole bar, so the initial
        ' "Verificação" already shows 100 and the single ALTER sets it to 1 * 100.
        MaxProc = 100
        iContador = 0

        oProg.CR_SetProgresso("Verificação", MaxProc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeRotina = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack652 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializar as clausulas pelo tipo de banco de dados
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Tabela WEB_PESSOA_ENDERECO
        If Not fSeJaExisteColuna("WEB_PESSOA_ENDERECO", "ESEndTpLogradouro") Then
            ' ESEndTpLogradouro alone decides whether all ten columns are added. If it exists, the
            ' function goes straight to "Setando Versão".
            sNomeRotina = "Alterando WEB_PESSOA_ENDERECO"
            sSQLTabela = "ALTER TABLE WEB_PESSOA_ENDERECO" & sInc & sAP
            sSQLTabela = sSQLTabela & "ESEndTpLogradouro " & fTpDado(10, 2, False, 3)
            sSQLTabela = sSQLTabela & "ESEndCodMunicipio " & fTpDado(10, 20, False, 3)
            sSQLTabela = sSQLTabela & "ESExtPaisResidencia " & fTpDado(10, 10, False, 3)
            sSQLTabela = sSQLTabela & "ESExtTpLogradouro " & fTpDado(10, 2, False, 3)
            sSQLTabela = sSQLTabela & "ESExtDescLogradouro " & fTpDado(10, 100, False, 3)
            sSQLTabela = sSQLTabela & "ESExtNrLogradouro " & fTpDado(10, 20, False, 3)
            sSQLTabela = sSQLTabela & "ESExtComplemento " & fTpDado(10, 50, False, 3)
            sSQLTabela = sSQLTabela & "ESExtBairro " & fTpDado(10, 50, False, 3)
            sSQLTabela = sSQLTabela & "ESExtNomeCidade " & fTpDado(10, 50, False, 3)
            sSQLTabela = sSQLTabela & "ESExtCodPostal " & fTpDado(10, 20, False, 4)
            sSQLTabela = sSQLTabela & sFP
            ' Retorno_1 is the only label here. Any new step needs its own push number, label and
            ' Case added together.
            iStackProcRetorno.Push(1)
            GoTo DefinirEstrutura
        End If
Retorno_1:

        ' Reached whether the ALTER ran or was skipped; an empty result means success.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack652 = ""

TerminoRotinaIDE:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sDescricaoErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sNomeRotina & vbNewLine & sSQLTabela
        ' As in fSvcPack651, Yes resumes after the failing statement, so a failed ALTER still
        ' reaches the counter and returns through Retorno_1.
        If VB6Methods.MsgBox6(sDescricaoErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack652 = sDescricaoErro

        Resume TerminoRotinaIDE
' This copy of the block differs from fSvcPack651's only in its MaxProc and its single Case, so
' changes to one copy must be repeated in the other.
DefinirEstrutura:
        Call AtualizaPostgres(sSQLTabela)
        mHdlADO.Execute(sSQLTabela)

        If mClasseBD = 0 Then
            iPos = InStr(sSQLTabela, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos1 = InStr(sSQLTabela, "(")
                sNomeTabelaAlterada = Trim(Mid(sSQLTabela, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabelaAlterada)
            End If
        End If

        iContador = iContador + 1
        iPos = oProg.CR_SetProgresso(sNomeRotina, iContador * MaxProc)
        VB6Methods.DoEvents6()

        ' Error 3 is raised when the block runs with nothing pushed, which sends control to
        ' TrataErro.
        If iStackProcRetorno.Count = 0 Then Err.Raise(3)
        Select Case iStackProcRetorno.Pop()
            Case 1 : GoTo Retorno_1
        End Select
    End Function

End Module
