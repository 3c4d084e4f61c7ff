' Applies a schema update: it creates the tables LOTE_INFO_ADM, GRATIF_PESSOA_ADM,
' CAMPO_USUARIO_ADM and BNF_OPCAO_PESSOA_ADM when they are absent, changes or adds columns on
' tables that already exist, then records version 7700SP3 in DB_VERSAO. Each step builds one SQL
' string, pushes a step code onto a stack and jumps to the shared dSql block. That block runs the
' statement, advances the progress window and pops the code to jump to the next step's label.
' Every error goes to one handler, which shows the step and its SQL and lets the user continue or
' abort. The function returns an empty string on success and a message otherwise.
Imports VBLibrary

Partial Module Pack2
    Public Function fSvcPack03() As String
        ' Holds the code of the step to resume after dSql. Each step pushes exactly one code right
        ' before GoTo dSql, and dBloco pops it, so the stack never holds more than one entry.
        Dim Pilha As New Stack(Of Integer)
        ' The handler also covers the shared dSql block, so a failing Execute is reported with the
        ' current sProcesso and sSql.
        On Error GoTo vERRO
        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sTabela As String = ""
        Dim iContador As Short
        Dim dPorcentagem As Double
        Dim Tabela As String = ""
        Dim p1 As Short, p2 As Short
        Dim sMsgErro As String = ""
        Dim sAlter As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFinal As String = ""
        ' Sets up the progress window before any work. Each exit below calls CR_Termina to close
        ' it: the tablespace return does so directly and the other exits pass through vSql.
        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #3"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."
        ' Progress advances 100 / 9 per executed statement, one share for each of the nine
        ' statements the longest path runs; for example, the third statement reports about 33.
        dPorcentagem = 100 / 9
        iContador = 0
        oProg.CR_SetProgresso("Verificação", dPorcentagem * 1)
        ' Lets the progress window repaint before the catalog checks and DDL run.
        VB6Methods.DoEvents6()
        ' For mClasseBD 1 every CREATE below adds tablespace clauses, so both names must be known.
        ' The modal dialog appears only when either one is missing, and a false gfTSStatus stops
        ' the update before any statement runs.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        ' Below, sAlter is used where the column already exists and sInc where it is being
        ' added. sAP and sFinal wrap the single column definition.
        Call InicializaVariaveis(sAlter, sInc, sAP, sFinal)
        ' A new table is created with every column, including those that t2 to t4 would add, so
        ' step code 1 resumes at t5. If the table exists and has liaDenomLote, that column is
        ' redefined with sAlter. If liaDenomLote is missing, nothing runs here and control falls
        ' through to t2.
        If Not fSeJaExisteTabela("LOTE_INFO_ADM") Then
            sProcesso = "Criando LOTE_INFO_ADM"
            sSql = "CREATE " & mTableComplemento & " TABLE LOTE_INFO_ADM ("
            sSql = sSql & "liaCodLote " & fTpDado(10, 10, True, 0)
            sSql = sSql & "liaDenomLote " & fTpDado(10, 70, False, 0)
            sSql = sSql & "liaCodEmpresa " & fTpDado(10, 3, False, 0)
            sSql = sSql & "liaNroFilial " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaCodlotacao " & fTpDado(10, 17, False, 0)
            sSql = sSql & "liaGeraHistLot " & fTpDado(10, 1, False, 0)
            sSql = sSql & "liaTipoPessoa " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaCodSindicato " & fTpDado(10, 3, False, 0)
            sSql = sSql & "liaCodHorario " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaCodCargo " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaIdEnqTab " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaCodTabSalarial " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaDtVigTabSal " & fTpDado(8, 0, False, 0)
            sSql = sSql & "liaNivelSalarial " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaCodClasse " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaValorSalario " & fTpDado(7, 0, False, 0)
            sSql = sSql & "liaMotivoHistSalario " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaTipoContrato " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaMotivoContrato " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaTipoSalario " & fTpDado(10, 1, False, 0)
            sSql = sSql & "liaCodRecebimento " & fTpDado(10, 1, False, 0)
            sSql = sSql & "liaCodGRPS " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaCodMaoObra " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaCodBancoPgto " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaDtInicioContrato " & fTpDado(8, 0, False, 0)
            sSql = sSql & "liaDtTerminoContrato " & fTpDado(8, 0, False, 0)
            sSql = sSql & "liaCategTrab " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaClasseContrib " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaOcorrencia " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaRAISComissao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaRAISTpVinculo " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaRAISTpAdmissao " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaRAISTpSalario " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaRAISPartcipa " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaRacaCor " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaFGTSTpAdmissao " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaFGTSCodBanco " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaCAGEDTpAdmissao " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaEndRua " & fTpDado(10, 70, False, 0)
            sSql = sSql & "liaEndNumero " & fTpDado(10, 10, False, 0)
            sSql = sSql & "liaEndComplem " & fTpDado(10, 20, False, 0)
            sSql = sSql & "liaEndBairro " & fTpDado(10, 30, False, 0)
            sSql = sSql & "liaEndCidade " & fTpDado(10, 30, False, 0)
            sSql = sSql & "liaEndEstado " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaEndCEP " & fTpDado(10, 8, False, 0)
            sSql = sSql & "liaNacionalidade " & fTpDado(10, 3, False, 0)
            sSql = sSql & "liaEstadoCivil " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaSexo " & fTpDado(10, 1, False, 0)
            sSql = sSql & "liaGrauInstrucao " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaDiasVlTransp " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaNroPontosBeneficio " & fTpDado(3, 0, False, 0)
            sSql = sSql & "liaCodPessoaSuperv " & fTpDado(4, 0, False, 0)
            sSql = sSql & "liaTipoBeneficiario " & fTpDado(10, 2, False, 0)
            sSql = sSql & "liaDtTermProrrogContr " & fTpDado(8, 0, False, 0)
            sSql = sSql & "liaCodTime " & fTpDado(10, 17, False, 0)
            ' The primary key constraint follows the last column definition inside the same
            ' parenthesised list.
            sSql = sSql & "Constraint PK_LOTEINFOADM "
            sSql = sSql & "Primary Key(liaCodLote)"
            ' For mClasseBD 1 the key's index and the table go to the two tablespaces gathered
            ' above; otherwise the column list is simply closed.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Pilha.Push(1)
            GoTo dSql
        Else
            If fSeJaExisteColuna("LOTE_INFO_ADM", "liaDenomLote") Then
                sProcesso = "Alterando LOTE_INFO_ADM"
                sSql = "ALTER TABLE LOTE_INFO_ADM" & sAlter & sAP
                sSql = sSql & "liaDenomLote " & fTpDado(10, 70, False, 2)
                sSql = sSql & sFinal
                Pilha.Push(2)
                GoTo dSql
            End If
        End If
t2:
        ' Steps t2 to t4 each add one column only when it is absent, so running the update again
        ' skips columns that were already added. Each step pushes the code of the label that
        ' follows it.
        If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaTipoBeneficiario") Then
            sProcesso = "Alterando LOTE_INFO_ADM"
            sSql = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
            sSql = sSql & "liaTipoBeneficiario " & fTpDado(10, 2, False, 4)
            sSql = sSql & sFinal
            Pilha.Push(3)
            GoTo dSql
        End If
t3:
        If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaDtTermProrrogContr") Then
            sProcesso = "Alterando LOTE_INFO_ADM"
            sSql = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
            sSql = sSql & "liaDtTermProrrogContr " & fTpDado(8, 0, False, 4)
            sSql = sSql & sFinal
            Pilha.Push(4)
            GoTo dSql
        End If
t4:
        If Not fSeJaExisteColuna("LOTE_INFO_ADM", "liaCodTime") Then
            sProcesso = "Alterando LOTE_INFO_ADM"
            sSql = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
            sSql = sSql & "liaCodTime " & fTpDado(10, 17, False, 4)
            sSql = sSql & sFinal
            Pilha.Push(5)
            GoTo dSql
        End If
t5:
        ' GRATIF_PESSOA_ADM is only created. An existing table is left unchanged.
        If Not fSeJaExisteTabela("GRATIF_PESSOA_ADM") Then
            sProcesso = "Criando GRATIF_PESSOA_ADM"
            sSql = "CREATE " & mTableComplemento & " TABLE GRATIF_PESSOA_ADM ("
            sSql = sSql & "gpaCodPreCad " & fTpDado(4, 0, True, 0)
            sSql = sSql & "gpaCodLote " & fTpDado(10, 10, True, 0)
            sSql = sSql & "gpaCodTabela " & fTpDado(10, 8, True, 0)
            sSql = sSql & "gpaDataVigencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "gpaCodGratificacao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "gpaCodRubrica " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_GRATPESSADM "
            sSql = sSql & "Primary Key(gpaCodPreCad,gpaCodLote,gpaCodTabela,gpaDataVigencia,gpaCodGratificacao)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Pilha.Push(6)
            GoTo dSql
        End If
t6:
        ' Unlike LOTE_INFO_ADM, an existing CAMPO_USUARIO_ADM always gets cuaString redefined,
        ' with no column check. Code 7 after creation and code 8 after alteration both resume at
        ' t8.
        If Not fSeJaExisteTabela("CAMPO_USUARIO_ADM") Then
            sProcesso = "Criando CAMPO_USUARIO_ADM"
            sSql = "CREATE " & mTableComplemento & " TABLE CAMPO_USUARIO_ADM ("
            sSql = sSql & "cuaCodPreCad " & fTpDado(4, 0, True, 0)
            sSql = sSql & "cuaUsuNroSeql " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cuaCodLote " & fTpDado(10, 10, True, 0)
            sSql = sSql & "cuaString " & fTpDado(10, 250, False, 0)
            sSql = sSql & "cuaData " & fTpDado(8, 0, False, 0)
            sSql = sSql & "cuaValorInt " & fTpDado(4, 0, False, 0)
            sSql = sSql & "cuaValorDbl " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_CMPUSUARADM "
            sSql = sSql & "Primary Key(cuaCodPreCad,cuaUsuNroSeql,cuaCodLote)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Pilha.Push(7)
            GoTo dSql
        Else
            sProcesso = "Alterando CAMPO_USUARIO_ADM"
            sSql = "ALTER TABLE CAMPO_USUARIO_ADM" & sAlter & sAP
            sSql = sSql & "cuaString " & fTpDado(10, 250, False, 2)
            sSql = sSql & sFinal
            Pilha.Push(8)
            GoTo dSql
        End If
t8:
        ' Created only when absent. There is no else branch, so an existing table goes straight to
        ' the version step.
        If Not fSeJaExisteTabela("BNF_OPCAO_PESSOA_ADM") Then
            sProcesso = "Criando BNF_OPCAO_PESSOA_ADM"
            sSql = "CREATE " & mTableComplemento & " TABLE BNF_OPCAO_PESSOA_ADM ("
            sSql = sSql & "bpaCodPreCad " & fTpDado(4, 0, True, 0)
            sSql = sSql & "bpaNroDependente " & fTpDado(3, 0, True, 0)
            sSql = sSql & "bpaCodBeneficio " & fTpDado(10, 8, True, 0)
            sSql = sSql & "bpaCodPlano " & fTpDado(10, 8, True, 0)
            sSql = sSql & "bpaCodLote " & fTpDado(10, 10, True, 0)
            sSql = sSql & "bpaNroFaixa " & fTpDado(3, 0, False, 0)
            sSql = sSql & "bpaTipoBeneficiario " & fTpDado(10, 2, True, 0)
            sSql = sSql & "bpaLocalRepasse " & fTpDado(10, 10, False, 0)
            sSql = sSql & "bpaNegociacao " & fTpDado(10, 10, False, 0)
            sSql = sSql & "bpaEnquadramento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "Constraint PK_BNFOPPESSADM "
            sSql = sSql & "Primary Key(bpaCodPreCad,bpaCodBeneficio,bpaCodPlano,bpaNroDependente,bpaCodLote,bpaTipoBeneficiario)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            Pilha.Push(9)
            GoTo dSql
        End If
t9:
        sProcesso = "Alterando DB_VERSAO"
        ' Deleting before inserting leaves exactly one DB_VERSAO row for this version, even when
        ' the update runs again.
        sSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP3'"
        Pilha.Push(10)
        GoTo dSql
t10:
        sSql = "INSERT INTO DB_VERSAO VALUES("
        sSql = sSql & "'7700SP3',"
        ' Today's date is formatted as day/month/year and then turned by CR_fFormatDataEdit,
        ' according to mClasseBD, into the date value that closes the VALUES list.
        sSql = sSql & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        Pilha.Push(11)
        GoTo dSql
t11:
        ' Success path: the progress bar is forced to 100, the result is an empty string, and
        ' control falls into vSql to close the window.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack03 = ""
vSql:
        oProg.CR_Termina()
        Exit Function
vERRO:
        ' Builds the message from the error number and description, the step name and the SQL
        ' text. The same text is shown to the user and returned on abort.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
             "Processo: " & sProcesso & vbNewLine & _
             sSql
        ' Resume Next continues at the statement after the failing one. When Execute fails, this
        ' means the counter, the progress update and the stack pop in dSql still run, so the
        ' update moves on to the next step.
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        ' On abort the message becomes the result, and Resume vSql closes the progress window
        ' before the function exits.
        fSvcPack03 = sMsgErro
        Resume vSql
dSql:
        Call AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        ' For mClasseBD 0, each CREATE has its table name cut out of the SQL and passed to
        ' sSetPermiteStrNula. ALTER, DELETE and INSERT statements give p1 = 0 and skip this.
        If mClasseBD = 0 Then
            p1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If p1 <> 0 Then
                p2 = InStr(sSql, "(")
                ' The name lies between the end of the CREATE prefix and the first parenthesis.
                ' For example, with a 20-character prefix at position 1 and the parenthesis at 36,
                ' Mid takes 36 - 1 - 20 = 15 characters from position 21, " LOTE_INFO_ADM ", and
                ' Trim removes the spaces.
                Tabela = Trim(Mid(sSql, p1 + Len("CREATE " & mTableComplemento & " TABLE"), p2 - p1 - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(Tabela)
            End If
        End If
        ' The counter counts executed statements, not visited steps. On a fresh database only six
        ' statements run, so the bar stops near 66.7 until t11 sets it to 100.
        iContador += 1
        p1 = oProg.CR_SetProgresso(sProcesso, iContador * dPorcentagem)
        VB6Methods.DoEvents6()
dBloco:
        ' An empty stack leaves no step to return to, so an error is raised instead and vERRO
        ' handles it like a failed statement.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes map to labels: 1 skips to t5 because a new LOTE_INFO_ADM already has every column,
        ' 7 and 8 both lead to t8, and every other code goes to the label of the step after the
        ' one that pushed it.
        Select Case Pilha.Pop()
            Case 1
                GoTo t5
            Case 2
                GoTo t2
            Case 3
                GoTo t3
            Case 4
                GoTo t4
            Case 5
                GoTo t5
            Case 6
                GoTo t6
            Case 7
                GoTo t8
            Case 8
                GoTo t8
            Case 9
                GoTo t9
            Case 10
                GoTo t10
            Case 11
                GoTo t11
        End Select
        Exit Function
    End Function

End Module
