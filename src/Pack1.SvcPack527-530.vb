' Four schema update routines, each run as one numbered step: they show a progress window, make
' sure tablespace names exist when mClasseBD is 1, build CREATE or ALTER TABLE statements, and
' return an empty string on success or an error text otherwise. In each function a local Stack(Of
' Integer) stands in for a subroutine call. A step builds vSQL, pushes its own code and jumps to
' the shared AtualizaValorPadrao block, which runs the statement, advances the progress bar and
' pops the code to jump to the following step. The TrataErro handler lets the operator skip a
' failing statement and go on, or stop and get the message back as the result. fSvcPack530 ends
' with a data step through fTranfDadosProjPesAtvLot.
Imports VBLibrary

Partial Module Pack1
    '---------------------------------------------------------------------------------------
    ' Procedure : fSvcPack527
    ' Date      : 09/04/2019
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack527() As String
        ' Holds the code of the step that just jumped to AtualizaValorPadrao. Each step pushes one
        ' code and that block pops it, so the stack carries at most one entry at a time and tells
        ' the shared block where to go back to.
        Dim vSvcPack As Stack(Of Integer) = New Stack(Of Integer)
        ' Placed before any work so that failures in the progress window, the tablespace dialog or
        ' any statement all reach TrataErro.
        On Error GoTo TrataErro

        Dim vSQL As String = ""
        Dim vAux As Short
        Dim vAux1 As Short
        Dim vProcesso As String = ""
        Dim vAux2 As String = ""
        Dim vErro As String = ""
        Dim iPosProc As Short
        Dim f As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 527"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With ' oProg

        ' Each finished step adds f, one share for each statement the update can run, so the value
        ' stays within 100. The first call shows one step's worth before any work is done.
        f = 100 / 3
        iPosProc = 0
        oProg.CR_SetProgresso("Verificação", f * 1)
        VB6Methods.DoEvents6()
        ' Tablespace clauses are only added when mClasseBD is 1, so only then must both gsTSDADOS
        ' and gsTSINDEX be filled. If either is empty the SPTablespace form is shown modally. If
        ' gfTSStatus is still False afterwards, the update closes the progress window and returns
        ' the message before touching any table.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' ------------------------------------------------------------------------------------------
        If fSeJaExisteTabela("CFF_IMAGEM_PONTO") Then
            vProcesso = "Removendo CFF_IMAGEM_PONTO"
            mHdlADO.Execute("DROP TABLE CFF_IMAGEM_PONTO")
        End If
        If Not fSeJaExisteTabela("CFF_IMAGEM_PONTO") Then
            vProcesso = "Criando CFF_IMAGEM_PONTO"
            vSQL = "CREATE " & mTableComplemento & " TABLE  CFF_IMAGEM_PONTO ("
            ' No separator is written between columns here, so the text returned by fTpDado is
            ' what divides one column from the next and from the Constraint clause.
            vSQL = vSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "Competencia " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "Indice " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "Sequencia " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "DataMarcada " & fTpDado(8, 0, False, 0)
            vSQL = vSQL & "CodHorario " & fTpDado(10, 8, False, 0)
            vSQL = vSQL & "HoraEntrada " & fTpDado(10, 4, False, 0)
            vSQL = vSQL & "HoraSaida " & fTpDado(10, 4, False, 0)
            vSQL = vSQL & "CodObra " & fTpDado(10, 8, False, 0)
            vSQL = vSQL & "CodSubObra " & fTpDado(10, 8, False, 0)
            vSQL = vSQL & "Constraint PK_CFFIMGPONTO "
            vSQL = vSQL & "Primary Key(CodPessoa,Competencia,Indice,Sequencia)"
            ' When mClasseBD is 1 the primary key index and the table are placed in the
            ' tablespaces gathered at the start. The closing parenthesis of the column list is
            ' written in both branches.
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            ' Code 1 brings control back to VerificaObra after the shared block runs this CREATE.
            vSvcPack.Push(1)
            GoTo AtualizaValorPadrao
        End If
        ' ------------------------------------------------------------------------------------------
VerificaObra:
        ' Same drop-and-recreate as for CFF_IMAGEM_PONTO, so CFF_OBRA loses its rows each time
        ' this point is reached.
        If fSeJaExisteTabela("CFF_OBRA") Then
            vProcesso = "Removendo CFF_OBRA"
            mHdlADO.Execute("DROP TABLE CFF_OBRA")
        End If
        If Not fSeJaExisteTabela("CFF_OBRA") Then
            vProcesso = "Criando CFF_OBRA"
            vSQL = "CREATE " & mTableComplemento & " TABLE CFF_OBRA ("
            vSQL = vSQL & "Codigo " & fTpDado(10, 8, True, 0)
            vSQL = vSQL & "CodSubobra " & fTpDado(10, 8, True, 0)
            vSQL = vSQL & "Nome " & fTpDado(10, 70, False, 0)
            vSQL = vSQL & "Situacao " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "CNPJ " & fTpDado(10, 15, False, 0)
            vSQL = vSQL & "CEI " & fTpDado(10, 15, False, 0)
            vSQL = vSQL & "Logradouro " & fTpDado(10, 70, False, 0)
            vSQL = vSQL & "Numero " & fTpDado(10, 10, False, 0)
            vSQL = vSQL & "Complemento " & fTpDado(10, 30, False, 0)
            vSQL = vSQL & "Municipio " & fTpDado(10, 70, False, 0)
            vSQL = vSQL & "UF " & fTpDado(10, 2, False, 0)
            vSQL = vSQL & "Telefones " & fTpDado(10, 128, False, 0)
            vSQL = vSQL & "Constraint PK_CFFOBRA "
            vSQL = vSQL & "Primary Key(Codigo,CodSubobra)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            vSvcPack.Push(2)
            GoTo AtualizaValorPadrao
        End If
        ' ------------------------------------------------------------------------------------------
VerificaHistoricoObra:
        ' Unlike the two tables above, CFF_HISTORICO_OBRA is never dropped. An existing table
        ' keeps its rows and the routine skips straight to Fim527.
        If Not fSeJaExisteTabela("CFF_HISTORICO_OBRA") Then
            vProcesso = "Criando CFF_HISTORICO_OBRA"
            vSQL = "CREATE " & mTableComplemento & " TABLE  CFF_HISTORICO_OBRA ("
            vSQL = vSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "DataAlteracao " & fTpDado(8, 0, True, 0)
            vSQL = vSQL & "CodObra " & fTpDado(10, 8, False, 0)
            vSQL = vSQL & "CodSubObra " & fTpDado(10, 8, False, 0)
            vSQL = vSQL & "Constraint PK_CFFHISTOBRA "
            vSQL = vSQL & "Primary Key(CodPessoa,DataAlteracao)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            vSvcPack.Push(3)
        Else
            ' ------------------------------------------------------------------------------------------
            GoTo Fim527
        End If
        ' Reached only after the CREATE text is built and code 3 is pushed.
        GoTo AtualizaValorPadrao
Fim527:
        ' Progress is forced to 100 however many steps ran, so skipped steps do not leave the bar
        ' short.
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string is the success result; the other exits return a message instead.
        fSvcPack527 = ""
Terminar:
        ' Both the success path and a declined error pass here, so the progress window is closed
        ' on either.
        oProg.CR_Termina()
        ' Keeps the handler and the shared block below from running as ordinary code.
        Exit Function
TrataErro:
        ' The message carries the error number and text, the step being run and the statement that
        ' was built, so the operator sees which SQL failed.
        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & vProcesso & vbNewLine & _
                vSQL
        ' Yes resumes after the failing statement. When that was mHdlADO.Execute, the shared block
        ' still advances progress and pops the step code, so the update moves to the next step
        ' with that statement unapplied. No makes the message the result and closes through
        ' Terminar.
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack527 = vErro
            Resume Terminar
        End If
AtualizaValorPadrao:
        ' Every statement goes through AtualizaPostgres before mHdlADO runs it. The progress and
        ' return logic below runs only after Execute returns or its error is skipped.
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)

        ' Only when mClasseBD is 0 and the statement is a CREATE TABLE is the new table's name
        ' pulled out and passed to sSetPermiteStrNula. ALTER statements never match the search.
        If mClasseBD = 0 Then
            vAux = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vAux <> 0 Then
                ' vAux1 is the first "(" in the statement, which here opens the column list. For
                ' example, with a 13-character prefix found at 1 and "(" at 24 after CFF_OBRA, Mid
                ' starts at 14 and takes 24-1-13 = 10 characters, " CFF_OBRA ". Trim also drops
                ' the double space used before CFF_IMAGEM_PONTO.
                vAux1 = InStr(vSQL, "(")
                ' The name starts right after the matched "CREATE " & mTableComplemento & " TABLE"
                ' text and ends before the first parenthesis, so it follows the length of that
                ' prefix.
                vAux2 = Trim(Mid(vSQL, vAux + Len("CREATE " & mTableComplemento & " TABLE"), vAux1 - vAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux2)
            End If
        End If
        ' iPosProc counts statements run, so progress after step n is n * f. With f = 100 / 3, the
        ' three creates report about 33.3, 66.7 and 100.
        iPosProc = iPosProc + 1
        vAux = oProg.CR_SetProgresso(vProcesso, iPosProc * f)
        VB6Methods.DoEvents6()
        ' An empty stack means the block was reached without a step pushing a return code. Raising
        ' an error sends that case to TrataErro instead of popping an empty stack.
        If vSvcPack.Count = 0 Then Err.Raise(3)
        ' Each code leads to the label after the step that pushed it; code 3 ends at Fim527.
        Select Case vSvcPack.Pop
            Case 1
                GoTo VerificaObra
            Case 2
                GoTo VerificaHistoricoObra
            Case 3
                GoTo Fim527
        End Select

    End Function
    '---------------------------------------------------------------------------------------
    ' Procedure : fSvcPack528
    ' Date      : 02/05/2019
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack528() As String
        ' Same return-code stack as in fSvcPack527; here codes 1 and 2 follow the two ALTER steps.
        Dim vSvcPack As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim vSQL As String = ""
        Dim vAux As Short
        Dim vAux1 As Short
        Dim vProcesso As String = ""
        Dim vAux2 As String = ""
        Dim vErro As String = ""
        Dim iPosProc As Short
        Dim f As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 528"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With ' oProg

        ' With two statements each finished one adds 50. The first call already shows 50 before
        ' any work, and the bar then reads 50 and 100.
        f = 100 / 2
        iPosProc = 0
        oProg.CR_SetProgresso("Verificação", f * 1)
        VB6Methods.DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        ' sAlt, sAP and sFP are concatenated into every ALTER below, so this
        ' call must come before the first step.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' ------------------------------------------------------------------------------------------
        vProcesso = "Alterando SUBCONTR"
        ' The column text sits between the table name plus the fragments and sFP. The
        ' statement only makes sense once all three fragments are in place.
        vSQL = "ALTER TABLE " & "SUBCONTR" & sAlt & sAP & "cadDenominacao " & fTpDado(10, 100, False, 2) & sFP
        ' Code 1 returns to AtuSubContr, so the second ALTER also runs when the operator chose to
        ' continue past a failure in the first.
        vSvcPack.Push(1)
        GoTo AtualizaValorPadrao
AtuSubContr:
        vProcesso = "Alterando CARACTERISTICA_DETALHE"
        ' Same column and fTpDado arguments as the SUBCONTR change, applied to
        ' CARACTERISTICA_DETALHE.
        vSQL = "ALTER TABLE " & "CARACTERISTICA_DETALHE" & sAlt & sAP & "cadDenominacao " & fTpDado(10, 100, False, 2) & sFP
        vSvcPack.Push(2)
        GoTo AtualizaValorPadrao
Fim528:
        ' Reached only through code 2 from the shared block.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack528 = ""
Terminar:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & vProcesso & vbNewLine & _
                vSQL
        ' Yes continues after the failing statement; No makes the error text the function result.
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack528 = vErro
            Resume Terminar
        End If
AtualizaValorPadrao:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)

        ' Both statements here are ALTER TABLE, so the CREATE search finds nothing and
        ' sSetPermiteStrNula is not called.
        If mClasseBD = 0 Then
            vAux = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vAux <> 0 Then
                vAux1 = InStr(vSQL, "(")
                vAux2 = Trim(Mid(vSQL, vAux + Len("CREATE " & mTableComplemento & " TABLE"), vAux1 - vAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux2)
            End If
        End If
        iPosProc = iPosProc + 1
        vAux = oProg.CR_SetProgresso(vProcesso, iPosProc * f)
        VB6Methods.DoEvents6()
        If vSvcPack.Count = 0 Then Err.Raise(3)
        ' Code 1 leads to the CARACTERISTICA_DETALHE step and code 2 to Fim528.
        Select Case vSvcPack.Pop
            Case 1
                GoTo AtuSubContr
            Case 2
                GoTo Fim528
        End Select

    End Function
    '---------------------------------------------------------------------------------------
    ' Procedure : fSvcPack529
    ' Date      : 09/05/2019
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack529() As String
        Dim vSvcPack As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim vSQL As String = ""
        Dim vAux As Short
        Dim vAux1 As Short
        Dim vProcesso As String = ""
        Dim vAux2 As String = ""
        Dim vErro As String = ""
        Dim iPosProc As Short
        Dim f As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 529"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With ' oProg

        ' Three ALTER statements, so progress reads about 33.3, 66.7 and 100 as each finishes.
        f = 100 / 3
        iPosProc = 0
        oProg.CR_SetProgresso("Verificação", f * 1)
        VB6Methods.DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' ------------------------------------------------------------------------------------------
        vProcesso = "Alterando RES_TPQUESTAO_TITCOL"
        ' Built like the ALTERs of fSvcPack528, with a single column definition set inside the
        ' sAlt, sAP and sFP fragments.
        vSQL = "ALTER TABLE " & "RES_TPQUESTAO_TITCOL" & sAlt & sAP & "etcTituloColuna " & fTpDado(10, 80, False, 2) & sFP
        vSvcPack.Push(1)
        GoTo AtualizaValorPadrao
' Jump target only, reached when the shared block pops code 1.
RAIS:
        vProcesso = "Alterando RAIS"
        vSQL = "ALTER TABLE " & "RAIS" & sAlt & sAP & "raiNome " & fTpDado(10, 52, False, 2) & sFP
        vSvcPack.Push(2)
        GoTo AtualizaValorPadrao
' Jump target only, reached when the shared block pops code 2.
RES_ENTRDESL:
        vProcesso = "Alterando RES_ENTRDESL_TABIMP"
        vSQL = "ALTER TABLE " & "RES_ENTRDESL_TABIMP" & sAlt & sAP & "etiTituloColuna " & fTpDado(10, 80, False, 2) & sFP
        vSvcPack.Push(3)
        GoTo AtualizaValorPadrao
' Reached through code 3 after the third ALTER.
Fim529:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack529 = ""
Terminar:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & vProcesso & vbNewLine & _
                vSQL
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack529 = vErro
            Resume Terminar
        End If
AtualizaValorPadrao:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)

        If mClasseBD = 0 Then
            vAux = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vAux <> 0 Then
                vAux1 = InStr(vSQL, "(")
                ' Never reached here, since all three statements are ALTER TABLE and the search
                ' returns 0.
                vAux2 = Trim(Mid(vSQL, vAux + Len("CREATE " & mTableComplemento & " TABLE"), vAux1 - vAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux2)
            End If
        End If
        iPosProc = iPosProc + 1
        vAux = oProg.CR_SetProgresso(vProcesso, iPosProc * f)
        VB6Methods.DoEvents6()
        If vSvcPack.Count = 0 Then Err.Raise(3)
        ' Codes 1, 2 and 3 walk the three ALTER steps in order, ending at Fim529.
        Select Case vSvcPack.Pop
            Case 1
                GoTo RAIS
            Case 2
                GoTo RES_ENTRDESL
            Case 3
                GoTo Fim529
        End Select

    End Function
    '---------------------------------------------------------------------------------------
    ' Procedure : fSvcPack530
    ' Date      : 16/05/2019
    '---------------------------------------------------------------------------------------
    Public Function fSvcPack530() As String
        Dim vSvcPack As Stack(Of Integer) = New Stack(Of Integer)
        On Error GoTo TrataErro

        Dim vSQL As String = ""
        Dim vAux As Short
        Dim vAux1 As Short
        Dim vProcesso As String = ""
        Dim vAux2 As String = ""
        Dim vErro As String = ""
        Dim iPosProc As Short
        Dim f As Double
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 530"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With ' oProg

        ' With at most one statement, f is 100 and the first progress call already shows the bar
        ' full.
        f = 100
        iPosProc = 0
        oProg.CR_SetProgresso("Verificação", f * 1)
        VB6Methods.DoEvents6()
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' ------------------------------------------------------------------------------------------
        If Not fSeJaExisteTabela("PROJETO_PESSOA_ATIV_LOTAC") Then
            vProcesso = "Criando PROJETO_PESSOA_ATIV_LOTAC"
            vSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA_ATIV_LOTAC ("
            vSQL = vSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "pjpCodAtividade " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "pjpCodEmpresa " & fTpDado(10, 3, True, 0)
            vSQL = vSQL & "pjpNroFilial " & fTpDado(3, 0, True, 0)
            vSQL = vSQL & "pjpCodLotacao " & fTpDado(10, 17, True, 0)
            vSQL = vSQL & "pjpCompetInicial " & fTpDado(4, 0, True, 0)
            vSQL = vSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
            vSQL = vSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
            vSQL = vSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
            vSQL = vSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
            vSQL = vSQL & "Constraint PK_PROJPESSATVLT "
            ' Seven key columns, so rows for the same pjpCodPessoa are distinct as long as any of
            ' the other six differ; pjpCompetFinal and the later columns are outside the key.
            vSQL = vSQL & "Primary Key(pjpCodPessoa,pjpCodProjeto,pjpCodAtividade,pjpCodEmpresa, pjpNroFilial, pjpCodLotacao, pjpCompetInicial)"
            If mClasseBD = 1 Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            ' Code 1 returns to TransfereDados once the table exists.
            vSvcPack.Push(1)
            GoTo AtualizaValorPadrao
        End If
        ' ------------------------------------------------------------------------------------------
TransfereDados:
        ' The data step runs whether the table was just created or already there. On False the
        ' routine returns mMsgErro and skips the final progress update. An error that propagates
        ' out of the call reaches TrataErro like a failed statement.
        If Not fTranfDadosProjPesAtvLot() Then
            fSvcPack530 = mMsgErro
            GoTo Terminar
        End If
        ' Only a successful data transfer gets here.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack530 = ""
' Both the False path and a declined error close the progress window here.
Terminar:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                "Processo: " & vProcesso & vbNewLine & _
                vSQL
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack530 = vErro
            Resume Terminar
        End If
AtualizaValorPadrao:
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)

        ' With mClasseBD 0, PROJETO_PESSOA_ATIV_LOTAC is extracted from the CREATE text and handed
        ' to sSetPermiteStrNula, the only statement in this function that qualifies.
        If mClasseBD = 0 Then
            vAux = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vAux <> 0 Then
                vAux1 = InStr(vSQL, "(")
                vAux2 = Trim(Mid(vSQL, vAux + Len("CREATE " & mTableComplemento & " TABLE"), vAux1 - vAux - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux2)
            End If
        End If
        iPosProc = iPosProc + 1
        vAux = oProg.CR_SetProgresso(vProcesso, iPosProc * f)
        VB6Methods.DoEvents6()
        If vSvcPack.Count = 0 Then Err.Raise(3)
        ' Code 1 is the only code pushed here, so every successful pop leads to TransfereDados.
        Select Case vSvcPack.Pop
            Case 1
                GoTo TransfereDados
        End Select

    End Function

End Module
