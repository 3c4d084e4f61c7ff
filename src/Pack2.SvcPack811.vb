' Applies update #811 to the database. It adds two groups of columns to PARAMCALC, each only if a
' marker column is still missing, then replaces the SIS_CONTROLE_SERVICO row for version '7770',
' service 811, with one dated today. Each statement is built in sSQL and run through the
' ATUALIZATABELA block, which emulates GoSub: the caller pushes a return number onto gosub_stack
' and jumps there, and the block executes the SQL, advances the progress display and jumps back to
' the matching RET label. Runtime errors go to TrataErro, where the user either continues past the
' failing line or stops. The function returns an empty string on success and an error text
' otherwise.
Imports VBLibrary.VB6Methods

Partial Module Pack2

    Public Function fSvcPack811() As String
        'Atualizacao da folha

        Dim gosub_stack As New Stack(Of Integer)

        ' Every runtime error from here on lands in TrataErro, including those from the SQL
        ' execution and the Err.Raise in ATUALIZATABELA. At that point sProcesso and sSQL still
        ' hold the step that failed.
        On Error GoTo TrataErro

        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iErr As Short
        ' Progress step per executed statement, sized for the four statements this function can
        ' run.
        Dim r As Double
        Dim sNomeTabela As String = ""
        ' Positions used to cut a table name out of a CREATE statement; iPos1 also receives the
        ' result of the progress call in ATUALIZATABELA.
        Dim iPos1 As Short, iPos2 As Short
        Dim sMsg As String = ""
        Dim sInc As String = "", sAlt As String = "", sAP As String = "", sFP As String = ""

        ' Configures the progress display before any work. CR_Termina closes it on the tablespace
        ' exit and at SAIR, and SAIR is reached both on success and when the user stops after an
        ' error.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #811"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With r = 25, the bar starts at 25 for the check. When all four statements run, it reads
        ' 25, 50, 75 and 100 as iErr counts from 1 to 4. Adding a statement without changing the
        ' divisor would push it past 100.
        r = 100 / 4
        iErr = 0 : oProg.CR_SetProgresso("Verificação", r * 1)
        DoEvents6()

        'Checa se o Tablespace foi informado...
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Reached only when mClasseBD is 1 and either tablespace name is empty. Show(1, ...)
            ' opens the form modally, so gfTSStatus is read after the form closes.
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' Returns a non-empty message, so the caller sees a failure without any schema
                ' change. The progress display is closed here because this exit bypasses SAIR.
                fSvcPack811 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' The ALTER statements below are framed by sInc, sAP and sFP as left
        ' by this call.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Each column group is guarded by a single marker column. If pclESSindAcordo already
        ' exists, the whole first group is skipped, so a rerun after success adds nothing, but the
        ' other columns are not checked one by one.
        If Not fSeJaExisteColuna("PARAMCALC", "pclESSindAcordo") Then
            ' tabela PARAMCALC
            sProcesso = "Alterando PARAMCALC"
            sSQL = "ALTER TABLE PARAMCALC" & sInc & sAP
            ' Every column passes 3 as the last argument except the last one in the statement,
            ' which passes 4 just before sFP. Keep the 4 on whichever column ends the list.
            sSQL = sSQL & "pclESSindAcordo " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons1 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons1 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons1 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons1 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons1 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo1 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo1 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv1 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv1 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei1 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei1 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei1 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv1 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc1 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo1 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons2 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons2 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons2 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons2 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons2 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo2 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo2 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv2 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv2 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei2 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei2 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei2 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv2 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc2 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo2 " & fTpDado(10, 3, False, 4)
            sSQL = sSQL & sFP
            ' Pushing 1 makes ATUALIZATABELA jump back to RET_1 after executing. A new statement
            ' needs its own number, RET label and Case.
            gosub_stack.Push(1) : GoTo ATUALIZATABELA
        End If

' Reached either on return from the first ALTER or directly when the first group already exists.
RET_1:  'ja existe coluna pclESSindAcordo
        ' The second group, the columns suffixed 3 to 9, is keyed on pclESCodFolhaCons3 the same
        ' way. It runs whether or not the first group ran.
        If Not fSeJaExisteColuna("PARAMCALC", "pclESCodFolhaCons3") Then
            'tabela PARAMCALC segunda parte
            sProcesso = "Alterando PARAMCALC"
            sSQL = "ALTER TABLE PARAMCALC" & sInc & sAP
            sSQL = sSQL & "pclESCodFolhaCons3 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons3 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons3 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons3 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons3 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo3 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo3 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv3 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv3 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei3 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei3 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei3 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv3 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc3 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo3 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons4 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons4 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons4 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons4 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons4 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo4 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo4 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv4 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv4 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei4 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei4 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei4 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv4 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc4 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo4 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons5 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons5 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons5 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons5 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons5 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo5 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo5 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv5 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv5 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei5 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei5 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei5 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv5 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc5 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo5 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons6 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons6 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons6 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons6 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons6 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo6 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo6 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv6 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv6 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei6 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei6 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei6 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv6 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc6 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo6 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons7 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons7 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons7 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons7 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons7 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo7 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo7 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv7 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv7 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei7 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei7 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei7 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv7 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc7 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo7 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons8 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons8 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons8 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons8 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons8 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo8 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo8 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv8 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv8 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei8 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei8 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei8 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv8 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc8 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo8 " & fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pclESCodFolhaCons9 " & fTpDado(10, 4, False, 3)
            sSQL = sSQL & "pclESDataCompetenciaCons9 " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pclESInicVigenciaCons9 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESCaracFolhaCons9 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESValidFolhaCons9 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESTpAcordo9 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo9 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDtEfAcConv9 " & fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pclESDscAcConv9 " & fTpDado(10, 255, False, 3)
            sSQL = sSQL & "pclESDtLei9 " & fTpDado(8, 0, False, 3) 'Data Lei(por exemplar)
            sSQL = sSQL & "pclESNrLei9 " & fTpDado(10, 30, False, 3) 'Nr.Lei(por exemplar)
            sSQL = sSQL & "pclESDtEfLei9 " & fTpDado(8, 0, False, 3) 'Dt.Efeito Lei(por exemplar)
            sSQL = sSQL & "pclEScompAcConv9 " & fTpDado(10, 7, False, 3)
            sSQL = sSQL & "pclESremunSuc9 " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESSindAcordo9 " & fTpDado(10, 3, False, 4)
            sSQL = sSQL & sFP
            ' Return number 2 brings control back to RET_2 after this ALTER runs.
            gosub_stack.Push(2) : GoTo ATUALIZATABELA
        End If

RET_2:  'ja existe coluna pclESCodFolhaCons3
        ' The DELETE and INSERT always run, whatever the column checks found. The DELETE removes
        ' any earlier row for version '7770' and service 811, so rerunning the update does not add
        ' a second row.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = " & "811"
        gosub_stack.Push(3) : GoTo ATUALIZATABELA

RET_3:
        ' The VALUES list names no columns, so its three values (version, service number, date)
        ' must follow the table's column order.
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & "," & "811"
        ' Today's date, formatted day/month/year, is handed with mClasseBD to CR_fFormatDataEdit
        ' to build the date value for the statement.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        gosub_stack.Push(4) : GoTo ATUALIZATABELA

RET_4:  'insert
        GoTo FIM

FIM:
        ' Success path: sets the bar to 100 even when columns already existed and fewer statements
        ' ran, then falls through into SAIR.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack811 = ""

SAIR:
        ' Shared exit for success and for a user who stops after an error. The return value set
        ' before arriving here is kept.
        oProg.CR_Termina()
        Exit Function


TrataErro:
        ' The message shows the error number, its description, the current sProcesso and the full
        ' SQL text. For example, a failed ALTER shows its whole column list.
        sMsg = "(" & Err.Number & ")-" & _
            Err.Description & vbCrLf & _
            "Processo: " & sProcesso & vbCrLf & _
            sSQL
        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement. When mHdlADO.Execute fails, that
            ' is the mClasseBD check, so progress still advances and the block still returns to
            ' its RET label.
            Resume Next
        End If

        ' Answering No returns the error text, which the caller can tell apart from the empty
        ' success value.
        fSvcPack811 = sMsg
        Resume SAIR

ATUALIZATABELA:
        ' Each statement passes through AtualizaPostgres before mHdlADO executes it; this order is
        ' the same for all four statements.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        'Para manter as colunas NULAS, e necessario apos o Create Table, setar para nula as colunas
        If mClasseBD = 0 Then
            ' For mClasseBD 0, a CREATE TABLE statement has its table name cut out and passed to
            ' sSetPermiteStrNula. For 'CREATE <c> TABLE FOLHA (...', the text between the end of
            ' the phrase and the first '(' is trimmed to FOLHA. The ALTER, DELETE and INSERT
            ' statements built here never match.
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' iErr counts executed statements, not errors, and drives the progress value: after the
        ' third statement it shows 3 * 25 = 75.
        iErr += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, iErr * r)
        DoEvents6()

        ' An empty stack means the block was entered without a push. Error 3 is VB's "Return
        ' without GoSub" and is routed to TrataErro.
        If gosub_stack.Count = 0 Then 'Return sem GoSub
            Err.Raise(3)
        End If
        ' Pops the number the caller pushed and jumps back to the matching RET label, resuming the
        ' sequence there.
        Select Case gosub_stack.Pop()
            Case 1 : GoTo RET_1
            Case 2 : GoTo RET_2
            Case 3 : GoTo RET_3
            Case 4 : GoTo RET_4

        End Select

        Return fSvcPack811

    End Function

End Module
