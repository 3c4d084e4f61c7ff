' Each public function here applies one numbered database update, 609 to 612, and all of them
' follow the same pattern. The function sets up the shared progress window oProg and, when
' mClasseBD is 1 and gsTSDADOS or gsTSINDEX is empty, asks for tablespaces through SPTablespace.
' It then builds one SQL statement at a time and jumps to a shared block that passes the statement
' to AtualizaPostgres, executes it on mHdlADO and advances the progress bar. That block then pops
' an integer from a local Stack to decide which label to resume at, so the pushes and pops act as
' call and return between GoTo labels. A function returns an empty string on success and a message
' on failure or when tablespaces are refused, and finishes through oProg.CR_Termina.
Imports VB = Microsoft.VisualBasic
Imports CRLib80.CRFuncoes
Imports ADODB
Imports VBLibrary
Imports CRProg80
Partial Module Pack1

    ''' <summary>
    ''' When GRL_INFALVO_CLAUSULA exists, each row with griTipoBanco 30 and a clause code above 39
    ''' is deleted and inserted again with a remapped code. Afterwards service 609 is recorded in
    ''' SIS_CONTROLE_SERVICO.
    ''' </summary>
    Public Function fSvcPack609() As String
        Dim lsSQL As String = ""
        Dim liPos1 As Short
        Dim liPos2 As Short

        On Error GoTo TrataErro

        Dim lrsAux As Recordset
        Dim lsMsgErro As String = ""
        Dim lsTabela As String = ""
        Dim lsNomeTabela As String = ""
        Dim liNumAux As Short
        ' liNumReg is the progress added per executed statement and liNumAux counts executed
        ' statements, so the bar shows liNumAux * liNumReg.
        Dim liNumReg As Double
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""
        Dim lsCodInfAlvo As String = ""
        Dim lsTipoBanco As String = ""
        Dim lsCodClausula As String = ""
        Dim lsNroSegmento As String = ""
        Dim lsTextoClausula As String = ""
        Const lpSvcPack As String = "609" 'Versão
        ' Push exactly one of the four codes below before every GoTo DoSQL. The code names the
        ' label the shared block returns to after executing lsSQL.
        Dim cmdStack As New Stack(Of Integer)
        Const cmdUpdGRL_INFALVO_CLAUSULA = 1
        Const cmdInsGRL_INFALVO_CLAUSULA = 2
        Const cmdDelEmpSCS = 3
        Const cmdInsEmpSCS = 4

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 609"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        liNumReg = 100
        liNumAux = 0
        ' The bar starts at liNumReg * 1, which is the full 100 here, until the real increment is
        ' computed from the row count.
        oProg.CR_SetProgresso("Verificação", liNumReg * 1)
        VB6Methods.DoEvents6()

        ' This check appears in every function: the modal form must set gfTSStatus, or the
        ' function returns a message without running any SQL.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack609 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If


        Call InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)
        ' When the table is missing, the Else branch jumps straight to Versao_609 and returns ""
        ' without writing the SIS_CONTROLE_SERVICO row.
        If fSeJaExisteTabela("GRL_INFALVO_CLAUSULA") Then
            lsTabela = "Atualizando GRL_INFALVO_CLAUSULA"
            lsSQL = "SELECT * FROM GRL_INFALVO_CLAUSULA "
            lsSQL = lsSQL & " WHERE "
            lsSQL = lsSQL & "griTipoBanco = 30"

            lrsAux = New Recordset
            ' Cursor type 1 and lock type 3 are the ADO keyset and optimistic values. A keyset
            ' cursor reports a real RecordCount, which the progress increment below depends on.
            lrsAux.Open(lsSQL, mHdlADO, 1, 3)
            If Not lrsAux.EOF Then
                ' Each executed statement advances progress by this amount; each row may run two
                ' statements and the version two more, so 4 rows give 10 per statement.
                liNumReg = (100% / (lrsAux.RecordCount * 2 + 2))
            Else
                ' With no rows the clause fix is skipped, but the version is still recorded in two statements.
                liNumReg = (100% / 2)
                GoTo Remove_SCS_609
            End If
            Do While Not lrsAux.EOF
                ' Fields are read by position, so the table's column order must be code, bank
                ' type, clause, segment, text. Prefixing "" turns a Null value into an empty
                ' string.
                lsCodInfAlvo = "" & lrsAux.Fields(0).Value
                lsTipoBanco = "" & lrsAux.Fields(1).Value
                lsCodClausula = "" & lrsAux.Fields(2).Value
                lsNroSegmento = "" & lrsAux.Fields(3).Value
                lsTextoClausula = "" & lrsAux.Fields(4).Value
                ' Val decides the case: "40", "41" or "99" are processed, while "39", an empty
                ' code or a non-numeric code (Val gives 0) go straight to the next row.
                Select Case Val(lsCodClausula)
                    Case Is > 39
                        lsSQL = "DELETE FROM GRL_INFALVO_CLAUSULA "
                        lsSQL = lsSQL & " WHERE "
                        ' The DELETE matches all four key columns: strings get single quotes
                        ' doubled, numeric columns go through Val.
                        lsSQL = lsSQL & "griCodInfAlvo = '" & Replace(lsCodInfAlvo, "'", "''") & "'"
                        lsSQL = lsSQL & " AND griTipoBanco = " & Val(lsTipoBanco)
                        lsSQL = lsSQL & " AND griCodClausula = '" & Replace(lsCodClausula, "'", "''") & "'"
                        lsSQL = lsSQL & " AND griNroSegmento = " & Val(lsNroSegmento)
                        ' Returning to Atualiza_GRL_INFALVO_CLAUSULA makes the reinsert of this
                        ' same row run right after its delete.
                        cmdStack.Push(cmdUpdGRL_INFALVO_CLAUSULA)
                        GoTo DoSQL
                    Case Else
                        GoTo Proximo_GRL_INFALVO_CLAUSULA
                End Select
' For example, code 40 with text "200" gives Val 200 > 182, so the row becomes 203; text "90" or
' non-numeric text gives 201. Code 41 becomes 250, and any other code above 41 is reinserted
' unchanged.
Atualiza_GRL_INFALVO_CLAUSULA:
                Select Case Val(lsCodClausula)
                    Case 40
                        If (Val(lsTextoClausula) > 182) Then
                            lsCodClausula = "203"
                        Else
                            lsCodClausula = "201"
                        End If
                    Case 41
                        lsCodClausula = "250"
                End Select
                ' VALUES is positional and uses the column order the fields were read in. Bank
                ' type and segment are inserted as the raw text read, not through Val as in the
                ' DELETE.
                lsSQL = "INSERT INTO GRL_INFALVO_CLAUSULA"
                lsSQL = lsSQL & " VALUES "
                lsSQL = lsSQL & "("
                lsSQL = lsSQL & "'" & Replace(lsCodInfAlvo, "'", "''") & "'"
                lsSQL = lsSQL & "," & lsTipoBanco
                lsSQL = lsSQL & ",'" & Replace(lsCodClausula, "'", "''") & "'"
                lsSQL = lsSQL & "," & lsNroSegmento
                lsSQL = lsSQL & ",'" & Replace(lsTextoClausula, "'", "''") & "'"
                lsSQL = lsSQL & ")"
                ' Returning to Proximo_GRL_INFALVO_CLAUSULA makes MoveNext follow the insert, so
                ' each qualifying row costs exactly two statements.
                cmdStack.Push(cmdInsGRL_INFALVO_CLAUSULA)
                GoTo DoSQL
Proximo_GRL_INFALVO_CLAUSULA:
                lrsAux.MoveNext()
            Loop
' Reached after the last row, or directly when the query returned none. Any earlier row for
' version '7770' and this service is deleted first, so rerunning leaves a single row.
Remove_SCS_609:
            lsSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & lpSvcPack
            cmdStack.Push(cmdDelEmpSCS)
            GoTo DoSQL

Insere_SCS_609:
            lsSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
            lsSQL = lsSQL & " VALUES "
            lsSQL = lsSQL & "("
            lsSQL = lsSQL & "'7770'"
            lsSQL = lsSQL & "," & lpSvcPack
            ' The third value is today's date, formatted dd/mm/yyyy and then converted by
            ' oLib.CR_fFormatDataEdit according to mClasseBD.
            lsSQL = lsSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
            lsSQL = lsSQL & ")"
            ' No GoTo is needed here: execution falls through the DoSQL label and the End If into
            ' ProcessaSQL.
            cmdStack.Push(cmdInsEmpSCS)
' DoSQL closes the If branch, so a GoTo DoSQL skips the Else branch and continues at ProcessaSQL.
DoSQL:
        Else
' Reached directly when the table is missing, or by popping cmdInsEmpSCS once the version row is
' inserted.
Versao_609:
            oProg.CR_SetProgresso("Setando Versão", 100)
            fSvcPack609 = ""
            GoTo Final
        End If

ProcessaSQL:
        ' This is the shared execution block: every statement built above runs here, and control
        ' leaves only through the stack dispatch or the error handler.
        AtualizaPostgres(lsSQL)
        mHdlADO.Execute(lsSQL)

        If mClasseBD = 0 Then
            ' Only for mClasseBD 0, and only after a CREATE TABLE. The name passed on is the text
            ' from the end of the CREATE prefix up to the first "(", trimmed.
            liPos1 = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos1 Then
                liPos2 = InStr(lsSQL, "(")
                lsNomeTabela = Trim(Mid(lsSQL, liPos1 + Len("CREATE " & mTableComplemento & " TABLE"), liPos2 - liPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTabela)
            End If
        End If

        ' After the last statement, liNumAux * liNumReg reaches 100. With 4 rows, 10 statements of
        ' 10 each give 100.
        liNumAux = liNumAux + 1
        liPos1 = oProg.CR_SetProgresso(lsTabela, liNumAux * liNumReg)
        VB6Methods.DoEvents6()

        ' An empty stack means a jump arrived without a push. Raising error 3 sends that case to
        ' TrataErro instead of an undefined continuation.
        If cmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped code picks the label: the reinsert after a delete, the next row after an
        ' insert, the version insert after its delete, and the finish after the version insert.
        Select Case cmdStack.Pop
            Case cmdUpdGRL_INFALVO_CLAUSULA : GoTo Atualiza_GRL_INFALVO_CLAUSULA
            Case cmdInsGRL_INFALVO_CLAUSULA : GoTo Proximo_GRL_INFALVO_CLAUSULA
            Case cmdDelEmpSCS : GoTo Insere_SCS_609
            Case cmdInsEmpSCS : GoTo Versao_609
        End Select
        Exit Function

' The message joins the error number, its description, the current step in lsTabela and the
' failing SQL.
TrataErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsTabela & vbNewLine & _
            lsSQL

        ' Yes resumes at the line after the failing one, so a failed Execute still updates
        ' progress and pops the stack, and the sequence goes on. No returns the message through
        ' Final.
        If VB6Methods.MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack609 = lsMsgErro
            Resume Final
        End If

Final:
        ' lrsAux is Nothing when the table did not exist, and it may already be closed, so both
        ' are checked before Close.
        If Not lrsAux Is Nothing AndAlso lrsAux.State <> ObjectStateEnum.adStateClosed Then
            lrsAux.Close()
        End If
        lrsAux = Nothing
        oProg.CR_Termina()
        Exit Function
    End Function

    ''' <summary>
    ''' Creates LCTO_CONTABIL_PROJ_ATIV and CONTABIL_TRAB_PROJ_ATIV, each only when missing, so a
    ''' rerun creates only what is absent. Unlike fSvcPack609, no SIS_CONTROLE_SERVICO row is
    ''' written.
    ''' </summary>
    Public Function fSvcPack610() As String
        Dim lsSQL As String = ""
        Dim liPos1 As Short
        Dim liPos2 As Short

        On Error GoTo TrataErro

        Dim lsMsgErro As String = ""
        Dim lsTabela As String = ""
        Dim lsNomeTabela As String = ""
        Dim liNumAux As Short
        Dim liNumReg As Double
        Dim lsFP As String = ""
        Dim lsAP As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Const lpSvcPack As String = "610" 'Versão
        Dim cmdStack As New Stack(Of Integer)
        Const cmdTab01 = 1
        Const cmdTab02 = 2

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 610"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two possible CREATE statements of 50 each bring the bar to 100. If only one runs, it
        ' stops at 50 until "Setando Versão" sets 100.
        liNumReg = 100 / 2
        liNumAux = 0
        oProg.CR_SetProgresso("Verificação", liNumReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack610 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If


        Call InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        If Not fSeJaExisteTabela("LCTO_CONTABIL_PROJ_ATIV") Then
            lsTabela = "Criando LCTO_CONTABIL_PROJ_ATIV"
            lsSQL = "CREATE " & mTableComplemento & " TABLE LCTO_CONTABIL_PROJ_ATIV ("
            ' The third fTpDado argument is True exactly for the eight columns listed in the
            ' primary key below.
            lsSQL = lsSQL & "lctCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "lctDataCompet " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "lctCodPlanoContas " & fTpDado(10, 2, True, 0)
            lsSQL = lsSQL & "lctCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "lctCodContaEstrutDetalhe " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "lctNatureza " & fTpDado(10, 1, False, 0)
            lsSQL = lsSQL & "lctCodContabDebito " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCentroCustoDebito " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "lctCodContabCredito " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCentroCustoCredito " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "lctValorLancamento " & fTpDado(7, 0, False, 0)
            lsSQL = lsSQL & "lctDescrHistorico " & fTpDado(10, 130, False, 0)
            lsSQL = lsSQL & "lctDescrComplHist " & fTpDado(10, 30, False, 0)
            lsSQL = lsSQL & "lctChvIdentificacao " & fTpDado(10, 250, True, 0)
            lsSQL = lsSQL & "lctNroFilial " & fTpDado(3, 0, False, 0)
            lsSQL = lsSQL & "lctCodMaoObra " & fTpDado(10, 2, False, 0)
            lsSQL = lsSQL & "lctClasseFinanceira " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctTime " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCode_E " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCode_F " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctProjeto " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctPatrimonioAfetacao " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCode_I " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctCode_J " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "lctAtividadeProjeto " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "Constraint PK_LCCTBPRJATV "
            lsSQL = lsSQL & "Primary Key(lctCodEmpresa, lctDataCompet,lctCodPlanoContas,lctCodContaEstrutMestra,lctCodContaEstrutDetalhe,lctCentroCustoDebito,lctCentroCustoCredito,lctChvIdentificacao)"
            ' For mClasseBD 1, the primary key index goes into gsTSINDEX and the table into
            ' gsTSDADOS, which is why the tablespace check runs first. Otherwise only the closing
            ' parenthesis is added.
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            ' Popping cmdTab01 returns to Tabela01, so the second table is checked after the first
            ' is created.
            cmdStack.Push(cmdTab01)
            GoTo DoSQL
        End If

' Reached after the first CREATE, or by falling through when LCTO_CONTABIL_PROJ_ATIV already
' exists.
Tabela01:
        If Not fSeJaExisteTabela("CONTABIL_TRAB_PROJ_ATIV") Then
            lsTabela = "Criando CONTABIL_TRAB_PROJ_ATIV"
            lsSQL = "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV ("
            lsSQL = lsSQL & "cttCodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "cttNroFilial " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "cttCodCentroCusto " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "cttCodLotacao " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "cttCodProjeto " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "cttCodAtividade " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "cttCodPessoa " & fTpDado(4, 0, True, 0)
            lsSQL = lsSQL & "cttCodGrupo " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "cttCodSubGrupo " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "cttCodContaEstrutMestra " & fTpDado(10, 17, True, 0)
            lsSQL = lsSQL & "cttValor " & fTpDado(7, 0, False, 0)
            lsSQL = lsSQL & "cttTipoSalar " & fTpDado(10, 1, False, 0)
            lsSQL = lsSQL & "cttCodReceb " & fTpDado(10, 1, False, 0)
            lsSQL = lsSQL & "cttTipoPessoa " & fTpDado(10, 2, False, 0)
            lsSQL = lsSQL & "cttCodMaoObra " & fTpDado(10, 2, False, 0)
            lsSQL = lsSQL & "cttRefer " & fTpDado(7, 7, False, 0)
            lsSQL = lsSQL & "cttCodTime " & fTpDado(10, 17, False, 0)
            lsSQL = lsSQL & "Constraint PK_CTBTRPRATV "
            ' The third fTpDado argument is True exactly for the ten primary key columns.
            lsSQL = lsSQL & "Primary Key(cttCodEmpresa, cttNroFilial,cttCodCentroCusto,cttCodLotacao,cttCodProjeto,cttCodAtividade,cttCodPessoa,cttCodGrupo,cttCodSubGrupo,cttCodContaEstrutMestra)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            cmdStack.Push(cmdTab02)
            GoTo DoSQL
        End If

' Reached after the second CREATE or by falling through. The bar is set to 100 however many tables
' were created.
Tabela02:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack610 = ""
        GoTo Final

DoSQL:
        AtualizaPostgres(lsSQL)
        mHdlADO.Execute(lsSQL)

        If mClasseBD = 0 Then
            ' For "CREATE " & mTableComplemento & " TABLE CONTABIL_TRAB_PROJ_ATIV (", the text
            ' between the prefix and the first "(" trims to CONTABIL_TRAB_PROJ_ATIV, and that name
            ' goes to sSetPermiteStrNula.
            liPos1 = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos1 Then
                liPos2 = InStr(lsSQL, "(")
                lsNomeTabela = Trim(Mid(lsSQL, liPos1 + Len("CREATE " & mTableComplemento & " TABLE"), liPos2 - liPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTabela)
            End If
        End If

        liNumAux = liNumAux + 1
        liPos1 = oProg.CR_SetProgresso(lsTabela, liNumAux * liNumReg)
        VB6Methods.DoEvents6()

        ' Both CREATE paths push before jumping, so an empty stack here is routed to the handler
        ' as error 3.
        If cmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case cmdStack.Pop
            Case cmdTab01 : GoTo Tabela01
            Case cmdTab02 : GoTo Tabela02
        End Select
        Exit Function

TrataErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsTabela & vbNewLine & _
            lsSQL

        ' Yes continues after the failing statement, so a failed CREATE still pops its code and
        ' the next table is still checked.
        If VB6Methods.MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack610 = lsMsgErro
            Resume Final
        End If

Final:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Runs the progress setup, the tablespace check and InicializaVariaveis, then returns ""
    ''' without executing any statement.
    ''' </summary>
    Public Function fSvcPack611() As String
        Dim lsSQL As String = ""
        Dim liPos1 As Short
        Dim liPos2 As Short

        On Error GoTo TrataErro

        Dim lsMsgErro As String = ""
        Dim lsTabela As String = ""
        Dim lsNomeTabela As String = ""
        Dim liNumAux As Short
        Dim liNumReg As Double
        Dim lsFP As String = ""
        Dim lsAP As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Const lpSvcPack As String = "611" 'Versão

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 611"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        liNumReg = 100
        liNumAux = 0
        oProg.CR_SetProgresso("Verificação", liNumReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack611 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If


        Call InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)
        ' The bar is set straight to 100 because no statement runs.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack611 = ""
        GoTo Final

DoSQL:
        AtualizaPostgres(lsSQL)
        mHdlADO.Execute(lsSQL)

        If mClasseBD = 0 Then
            liPos1 = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos1 Then
                liPos2 = InStr(lsSQL, "(")
                lsNomeTabela = Trim(Mid(lsSQL, liPos1 + Len("CREATE " & mTableComplemento & " TABLE"), liPos2 - liPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTabela)
            End If
        End If

        liNumAux = liNumAux + 1
        liPos1 = oProg.CR_SetProgresso(lsTabela, liNumAux * liNumReg)
        VB6Methods.DoEvents6()

        Err.Raise(3)

        Exit Function

TrataErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsTabela & vbNewLine & _
            lsSQL

        If VB6Methods.MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack611 = lsMsgErro
            Resume Final
        End If

Final:
        oProg.CR_Termina()
    End Function

    ''' <summary>
    ''' Creates CPA_PARAMETRO, keyed by CodEmpresa and Codigo, only when it does not exist yet.
    ''' </summary>
    Public Function fSvcPack612() As String
        Dim lsSQL As String = ""
        Dim liPos1 As Short
        Dim liPos2 As Short

        On Error GoTo TrataErro

        Dim lsMsgErro As String = ""
        Dim lsTabela As String = ""
        Dim lsNomeTabela As String = ""
        Dim liNumAux As Short
        Dim liNumReg As Double
        Dim lsAP As String = ""
        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsFP As String = ""
        Const lpSvcPack As String = "612" 'Versão
        Dim cmdStack As New Stack(Of Integer)
        Const cmdTab01 = 1

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 612"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' A single possible statement carries the full 100.
        liNumReg = 100
        liNumAux = 0
        oProg.CR_SetProgresso("Verificação", liNumReg * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack612 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If


        Call InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)
        If Not fSeJaExisteTabela("CPA_PARAMETRO") Then
            lsTabela = "Criando CPA_PARAMETRO"
            lsSQL = "CREATE " & mTableComplemento & " TABLE CPA_PARAMETRO ("
            lsSQL = lsSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            lsSQL = lsSQL & "Codigo " & fTpDado(3, 0, True, 0)
            lsSQL = lsSQL & "Descricao " & fTpDado(10, 70, False, 0)
            lsSQL = lsSQL & "Valor " & fTpDado(10, 50, False, 0)
            lsSQL = lsSQL & "Constraint PK_CPA_PARAMETRO "
            lsSQL = lsSQL & "Primary Key(CodEmpresa, Codigo)"
            ' The same tablespace placement as the other CREATE statements applies for mClasseBD
            ' 1.
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            cmdStack.Push(cmdTab01)
            GoTo DoSQL
        End If

' Reached after the CREATE or by falling through when the table exists, and returns "" in both
' cases.
Tabela01:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack612 = ""
        GoTo Final

DoSQL:
        AtualizaPostgres(lsSQL)
        mHdlADO.Execute(lsSQL)

        If mClasseBD = 0 Then
            liPos1 = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If liPos1 Then
                liPos2 = InStr(lsSQL, "(")
                ' Here the extracted name is CPA_PARAMETRO, the text between the CREATE prefix and
                ' the first "(".
                lsNomeTabela = Trim(Mid(lsSQL, liPos1 + Len("CREATE " & mTableComplemento & " TABLE"), liPos2 - liPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(lsNomeTabela)
            End If
        End If

        liNumAux = liNumAux + 1
        liPos1 = oProg.CR_SetProgresso(lsTabela, liNumAux * liNumReg)
        VB6Methods.DoEvents6()

        ' Only the CREATE path reaches this block, and it pushes cmdTab01 first, so the pop
        ' returns to Tabela01.
        If cmdStack.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case cmdStack.Pop
            Case cmdTab01 : GoTo Tabela01
        End Select
        Exit Function

TrataErro:
        lsMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & lsTabela & vbNewLine & _
            lsSQL

        ' No stores the message as the return value before Final closes the progress window.
        If VB6Methods.MsgBox6(lsMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack612 = lsMsgErro
            Resume Final
        End If

Final:
        oProg.CR_Termina()

    End Function

End Module
