' Applies three numbered schema updates to the database dictionary, each as a separate function
' that returns an empty string on success, or a message saying why it stopped. Each function sets
' up the shared oProg progress window. When mClasseBD is 1 and no tablespaces are set, it asks for
' them through SPTablespace, then calls InicializaVariaveis to fill the SQL fragments sAlt, sInc,
' sAP and sFP. Each schema statement is guarded by an existence check, so rerunning an update
' skips work already done. Statements go through a local ExecutaSql block that emulates GoSub: the
' caller pushes a return number onto PilhaRetorno and jumps, and ExecutaSql pops that number to
' jump back.
Imports VBLibrary.VB6Methods

Partial Module Pack2

    ''' <summary>
    ''' Creates RGL_HIST_EXM_CAGED when it is missing, and runs an ALTER on cgaParte2 when
    ''' CAGED_APOIO already has that column; returns an empty string once both steps have run or
    ''' been skipped.
    ''' </summary>
    Public Function fSvcPack764() As String
        'Essa rotina efetua alterações/inclusões no dicionário através de instruções 
        'SQL, sem interferir em dados das tabelas do Sistema, use para o bloco de manutenção 
        'do dicionário. Não há retorno de registros.
        Dim PilhaRetorno As New Stack(Of Integer)
        ' Every runtime error from here on lands in trata_erro, which lets the user continue or
        ' stop; this includes the deliberate Err.Raise(3) in ExecutaSql.
        On Error GoTo trata_erro

        Dim sSql As String = ""
        Dim sAlt As String = ""
        Dim sTblNova As String = ""
        Dim lPos As Short
        Dim lPosAux As Short
        Dim sInc As String = ""
        Dim sCol As String = ""

        Dim iVersao As Short
        Dim fAtu7 As Double
        Dim sSql3 As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 764"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Two statements can run, so each is worth half the bar; the initial Verificação call
        ' already shows 50, and the first executed statement reports 50 again (1 * 50).
        fAtu7 = 100 / 2
        iVersao = 0
        oProg.CR_SetProgresso("Verificação", fAtu7 * 1)
        DoEvents6()

        'Checar tablespace ao executar CREATE tabela
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sCol = "Solicitação Tablespaces"
            ' The form is shown modally and reports back through gfTSStatus; when that is False
            ' the progress window is closed here, because this Return bypasses Saida.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        'Inicializar as Variaveis de Controle
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The table is created only when missing; if it already exists, control falls straight to
        ' Retorno1 without touching PilhaRetorno or the progress count.
        If (fSeJaExisteTabela("RGL_HIST_EXM_CAGED") = False) Then
            'tabela
            sCol = "Criando RGL_HIST_EXM_CAGED"

            sSql = "CREATE " & mTableComplemento & " TABLE RGL_HIST_EXM_CAGED "
            sSql = sSql & "("
            sSql = sSql & "rheCodPessoa " & fTpDado(4, 0, True)
            sSql = sSql & "rheDataOcorrencia " & fTpDado(8, 0, True)
            sSql = sSql & "rheOcorrencia " & fTpDado(10, 2, True)
            sSql = sSql & "rheNroExame " & fTpDado(10, 17, False)
            sSql = sSql & "rheDataExame " & fTpDado(8, 0, True)
            sSql = sSql & "rheCNPJLab " & fTpDado(10, 14, False)
            sSql = sSql & "rheUFCRM " & fTpDado(10, 2, False)
            sSql = sSql & "rheCRM " & fTpDado(10, 10, False)
            sSql = sSql & "CONSTRAINT PK_HST_EXCAGED "
            sSql = sSql & "PRIMARY KEY (rheCodPessoa , rheDataOcorrencia, rheOcorrencia) "
            ' For mClasseBD 1 the primary-key index and the table are placed in the tablespaces
            ' collected above; both branches add the parenthesis that closes the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Each step pushes exactly one number before jumping and ExecutaSql pops it at once,
            ' so the stack never holds more than one entry; 1 resumes at Retorno1.
            PilhaRetorno.Push(1)
            GoTo ExecutaSql
        End If
Retorno1:

        ' This ALTER runs only when cgaParte2 already exists and is built with sAlt, unlike the
        ' column additions in fSvcPack765, which use sInc when the column is absent.
        If (fSeJaExisteColuna("CAGED_APOIO", "cgaParte2")) Then
            sCol = "Alterando CAGED_APOIO"
            sSql = "ALTER TABLE CAGED_APOIO" & sAlt & sAP
            sSql = sSql & "cgaParte2 " & fTpDado(10, 250, False, 2)
            sSql = sSql & sFP
            PilhaRetorno.Push(2)
            GoTo ExecutaSql
        End If
Retorno2:

        fSvcPack764 = ""
Saida:
        oProg.CR_Termina()
        Exit Function

trata_erro:
        ' The message carries the error number, the description, the step label in sCol and the
        ' last statement built, so the user can see which SQL failed.
        sSql3 = "(" & Err.Number & ")-" & Err.Description & _
                    vbNewLine & _
                    "Processo: " & sCol & vbNewLine & sSql

        ' Yes resumes at the statement after the failing one, so a failed Execute inside
        ' ExecutaSql still reaches the progress update and the pop back to the caller's label; No
        ' returns the message and exits through Saida, which closes the progress window.
        If MsgBox6(sSql3 & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack764 = sSql3
        Resume Saida

ExecutaSql:
        'Acertar os comandos quando os S.O forem diferentes
        AtualizaPostgres(sSql)
        'Executar o Comando
        mHdlADO.Execute(sSql)

        'Para tabelas Novas
        If mClasseBD = 0 Then
            ' This runs only for mClasseBD 0 and only for statements that still contain the CREATE
            ' prefix. The table name is the text between that prefix and the first "(", so for the
            ' statement above the trimmed slice is RGL_HIST_EXM_CAGED. ALTER statements give InStr
            ' 0 and are skipped.
            lPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lPos Then
                lPosAux = InStr(sSql, "(")
                sTblNova = Trim(Mid(sSql, lPos + Len("CREATE " & mTableComplemento & " TABLE"), lPosAux - lPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTblNova)
            End If
        End If

        iVersao = iVersao + 1
        ' Each executed statement adds fAtu7 (100 / 2) to the progress value, so the second
        ' statement reports 100.
        lPos = oProg.CR_SetProgresso(sCol, iVersao * fAtu7)
        DoEvents6()
        ' An empty stack means ExecutaSql was reached without a pushed return number; raising
        ' error 3 sends that case to trata_erro instead of falling through.
        If PilhaRetorno.Count = 0 Then
            ' emulando a gosub para o EndFunction
            Err.Raise(3)
        End If
        ' Popping the number jumps back to the label right after the step that pushed it.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
        End Select

    End Function


    ''' <summary>
    ''' Follows the same sequence as fSvcPack764 with a single step: when ESO_S1050_TAB_HORARIO
    ''' already has idEvento, an ALTER built with sAlt runs on that column.
    ''' </summary>
    Public Function fSvcPack773() As String
        'Essa rotina efetua alterações/inclusões no dicionário através de instruções 
        'SQL, sem interferir em dados das tabelas do Sistema, use para o bloco de manutenção 
        'do dicionário. Não há retorno de registros.
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo trata_erro

        Dim sSql As String = ""
        Dim sAlt As String = ""
        Dim sTblNova As String = ""
        Dim lPos As Short
        Dim lPosAux As Short
        Dim sInc As String = ""
        Dim sCol As String = ""

        Dim iVersao As Short
        Dim fAtu7 As Double
        Dim sSql3 As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 773"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With only one possible statement, fAtu7 is the whole bar, so the initial Verificação
        ' call already shows 100 and the single step reports 100 again.
        fAtu7 = 100
        iVersao = 0
        oProg.CR_SetProgresso("Verificação", fAtu7 * 1)
        DoEvents6()

        'Checar tablespace ao executar CREATE tabela
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sCol = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        'Inicializar as Variaveis de Controle
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If (fSeJaExisteColuna("ESO_S1050_TAB_HORARIO", "idEvento")) Then
            sCol = "Alterando ESO_S1050_TAB_HORARIO"
            sSql = "ALTER TABLE ESO_S1050_TAB_HORARIO" & sAlt & sAP
            sSql = sSql & "idEvento " & fTpDado(10, 50, False, 2)
            sSql = sSql & sFP
            PilhaRetorno.Push(1)
            GoTo ExecutaSql
        End If
Retorno1:

        fSvcPack773 = ""
Saida:
        oProg.CR_Termina()
        Exit Function

trata_erro:
        sSql3 = "(" & Err.Number & ")-" & Err.Description & _
                    vbNewLine & _
                    "Processo: " & sCol & vbNewLine & sSql

        If MsgBox6(sSql3 & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack773 = sSql3
        Resume Saida

ExecutaSql:
        'Acertar os comandos quando os S.O forem diferentes
        AtualizaPostgres(sSql)
        'Executar o Comando
        mHdlADO.Execute(sSql)

        'Para tabelas Novas
        If mClasseBD = 0 Then
            lPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lPos Then
                lPosAux = InStr(sSql, "(")
                sTblNova = Trim(Mid(sSql, lPos + Len("CREATE " & mTableComplemento & " TABLE"), lPosAux - lPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTblNova)
            End If
        End If

        iVersao = iVersao + 1
        lPos = oProg.CR_SetProgresso(sCol, iVersao * fAtu7)
        DoEvents6()
        If PilhaRetorno.Count = 0 Then
            ' emulando a gosub para o EndFunction
            Err.Raise(3)
        End If
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
        End Select

    End Function


    ''' <summary>
    ''' Creates RGL_HISTORICO_SINDICATO and seeds it from existing contracts. Then, when CPA_PESSOA
    ''' exists, it adds Sindicato and TpPessoa to CPA_OCORRENCIA_PONTO and Sindicato to
    ''' CPA_IMAGEM_PONTO, and fills them from pffCodSindicato and pesTipoPessoa.
    ''' </summary>
    Public Function fSvcPack765() As String
        Dim PilhaRetorno As New Stack(Of Integer)
        On Error GoTo trata_erro

        Dim sSql As String = ""
        Dim sAlt As String = ""
        Dim sTblNova As String = ""
        Dim lPos As Short
        Dim lPosAux As Short
        Dim sInc As String = ""
        Dim sCol As String = ""

        Dim iVersao As Short
        Dim fAtu7 As Double
        Dim sSql3 As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Set when either column addition runs; it gates the fill-in pass below, so the updates
        ' happen only on a run that added columns.
        Dim lAtualizado As Boolean
        Dim oRs As ADODB.Recordset

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 765"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Up to three statements go through ExecutaSql, each worth about 33.33: the first reports
        ' 33.33 (the same as the initial Verificação value), the second 66.67 and the third 100.
        fAtu7 = 100 / 3
        iVersao = 0
        lAtualizado = False
        oProg.CR_SetProgresso("Verificação", fAtu7 * 1)
        DoEvents6()

        'Checar tablespace ao executar CREATE tabela
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sCol = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return ("Tablespaces não informadas!")
            End If
        End If
        'Inicializar as Variaveis de Controle
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The creation and the import that follows both sit inside this If, so an existing table
        ' is neither recreated nor reseeded.
        If (fSeJaExisteTabela("RGL_HISTORICO_SINDICATO") = False) Then
            sCol = "Criando RGL_HISTORICO_SINDICATO"
            sSql = "CREATE " & mTableComplemento & " TABLE RGL_HISTORICO_SINDICATO ("
            'Codigo
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, True)
            sSql = sSql & "DataAlteracao " & fTpDado(8, 0, True)
            'Codigo do Sindicato
            sSql = sSql & "CodSindicato " & fTpDado(10, 3, True)
            'Observação
            sSql = sSql & "Observacao " & fTpDado(10, 250, False)
            'Chaves primárias
            sSql = sSql & "Constraint PK_HIST_SINDICATO "
            sSql = sSql & "Primary Key(CodPessoa,DataAlteracao,CodSindicato)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            PilhaRetorno.Push(1)
            GoTo ExecutaSql
' ExecutaSql jumps back here only after the CREATE has run, so the import happens exactly once,
' right after the table is created.
Retorno1:
            'Importação dos históricos de sindicato.
            sSql = "SELECT pfuCodPessoa,pfuDtInicioContrato,pffCodSindicato"
            sSql = sSql & " FROM PESSOA_FUNC,PESSOA_FIS_FUNC,MATRICULA_EXTERNA,CPA_PESSOA"
            sSql = sSql & " WHERE pfuCodPessoa=pffCodPessoa"
            sSql = sSql & " AND pfuCodPessoa=mteCodPessoa"
            sSql = sSql & " AND codpessoa=pfuCodPessoa"
            sSql = sSql & " AND mteUltSituacao <> '3'"
            ' Reads a four-table join limited to rows whose mteUltSituacao differs from '3'. The
            ' inserts below go straight to mHdlADO.Execute, so they skip AtualizaPostgres and do
            ' not advance the progress bar.
            oRs = mHdlADO.Execute(sSql, , 0)
            Do While Not oRs.EOF
                ' Rows with an empty start date or an empty pffCodSindicato are skipped;
                ' concatenating with "" turns a Null field into text before the comparison.
                If "" & oRs.Fields("pfuDtInicioContrato").Value <> "" And "" & oRs.Fields("pffCodSindicato").Value <> "" Then
                    ' Values follow the table's column order: person, start date as a literal from
                    ' oLib.CR_fFormatDataEdit for the current mClasseBD, the sindicato code with
                    ' single quotes doubled, and the fixed observation text.
                    sSql = "Insert into RGL_HISTORICO_SINDICATO values (" & oRs.Fields("pfuCodPessoa").Value & ","
                    sSql = sSql & oLib.CR_fFormatDataEdit(oRs.Fields("pfuDtInicioContrato").Value, mClasseBD, "") & ",'"
                    sSql = sSql & Replace("" & oRs.Fields("pffCodSindicato").Value, "'", "''") & "',"
                    sSql = sSql & "'Sindicato na admissão')"
                    mHdlADO.Execute(sSql)
                End If
                oRs.MoveNext()
            Loop
            oRs.Close()
        End If


        ' Both column additions require CPA_PESSOA; without it, control falls through to Retorno3
        ' with lAtualizado still False, so the fill-in pass is skipped as well.
        If (fSeJaExisteTabela("CPA_PESSOA")) Then
            ' The check looks only at Sindicato, yet the ALTER adds both Sindicato and TpPessoa.
            If (fSeJaExisteColuna("CPA_OCORRENCIA_PONTO", "Sindicato") = False) Then
                lAtualizado = True
                sCol = "Alterando CPA_OCORRENCIA_PONTO"
                sSql = "ALTER TABLE CPA_OCORRENCIA_PONTO" & sInc & sAP
                sSql = sSql & "Sindicato " & fTpDado(10, 3, False, 3)
                sSql = sSql & "TpPessoa " & fTpDado(10, 2, False, 4)
                sSql = sSql & sFP
                PilhaRetorno.Push(2)
                GoTo ExecutaSql
            End If
' Retorno2 sits inside the CPA_PESSOA block, so the CPA_IMAGEM_PONTO check runs whether or not the
' first ALTER was needed.
Retorno2:

            If (fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Sindicato") = False) Then

                lAtualizado = True
                sCol = "Alterando CPA_IMAGEM_PONTO"
                sSql = "ALTER TABLE CPA_IMAGEM_PONTO" & sInc & sAP
                sSql = sSql & "Sindicato " & fTpDado(10, 3, False, 2)
                sSql = sSql & sFP
                PilhaRetorno.Push(3)
                GoTo ExecutaSql
            End If
        End If
' Retorno3 is outside the CPA_PESSOA block, so every path from the block above reaches this point.
Retorno3:

        'Preenchendo as colunas sindicato e tp pessoa a partir da tabela cpa_pessoa
        If lAtualizado Then

            'CPa_OcorrenciaPonto
            sCol = "Atualizando CPA_OCORRENCIA_PONTO"
            ' Both fill-in passes run whenever either column was added, and each updates its table
            ' per CodPessoa from the same four-table join.
            sSql = "select CodPessoa, pffCodSindicato, pesTipoPessoa from CPA_PESSOA, MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_PESS "
            sSql = sSql & " Where CodPessoa = mteCodPessoa"
            sSql = sSql & " and pesCodPessoa = mteCodPessoa"
            sSql = sSql & " and pffCodPessoa = mteCodPessoa"

            oRs = mHdlADO.Execute(sSql, , 0)
            If Not oRs.EOF Then

                Do While Not oRs.EOF

                    ' A person listed more than once by the join is updated once per row, so the
                    ' last row read wins; quotes in both values are doubled.
                    sSql = "update CPA_OCORRENCIA_PONTO set Sindicato = '" & Replace("" & oRs.Fields("pffCodSindicato").Value, "'", "''") & "',"
                    sSql = sSql & " TpPessoa = '" & Replace("" & oRs.Fields("pesTipoPessoa").Value, "'", "''") & "'"
                    sSql = sSql & " Where CodPessoa = " & oRs.Fields("CodPessoa").Value

                    mHdlADO.Execute(sSql)

                    oRs.MoveNext()
                Loop
            End If
            ' The recordset is handed to sFechaRecordset769 before oRs is reassigned for the
            ' second query.
            sFechaRecordset769(oRs)
            'CPa_ImagemPonto
            sCol = "Atualizando CPA_IMAGEM_PONTO"
            sSql = "select CodPessoa, pffCodSindicato, pesTipoPessoa  from CPA_PESSOA, MATRICULA_EXTERNA, PESSOA_FIS_FUNC, PESSOA_PESS "
            sSql = sSql & " Where CodPessoa = mteCodPessoa"
            sSql = sSql & " and pesCodPessoa = mteCodPessoa"
            sSql = sSql & " and pffCodPessoa = mteCodPessoa"

            oRs = mHdlADO.Execute(sSql, , 0)
            If Not oRs.EOF Then

                Do While Not oRs.EOF

                    ' Only Sindicato is set here, since CPA_IMAGEM_PONTO gets no TpPessoa column
                    ' above.
                    sSql = "update CPA_IMAGEM_PONTO set Sindicato = '" & Replace("" & oRs.Fields("pffCodSindicato").Value, "'", "''") & "'"
                    sSql = sSql & " Where CodPessoa = " & oRs.Fields("CodPessoa").Value

                    mHdlADO.Execute(sSql)

                    oRs.MoveNext()
                Loop
            End If
            sFechaRecordset769(oRs)

        End If

        ' Forces the bar to 100 because, depending on what already existed, anywhere from zero to
        ' three statements passed through ExecutaSql.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack765 = ""
Saida:
        oProg.CR_Termina()
        Exit Function

trata_erro:
        sSql3 = "(" & Err.Number & ")-" & Err.Description & _
                    vbNewLine & _
                    "Processo: " & sCol & vbNewLine & sSql

        If MsgBox6(sSql3 & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack765 = sSql3
        Resume Saida

ExecutaSql:
        'Acertar os comandos quando os S.O forem diferentes
        AtualizaPostgres(sSql)
        'Executar o Comando
        mHdlADO.Execute(sSql)

        'Para tabelas Novas
        If mClasseBD = 0 Then
            lPos = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If lPos Then
                lPosAux = InStr(sSql, "(")
                sTblNova = Trim(Mid(sSql, lPos + Len("CREATE " & mTableComplemento & " TABLE"), lPosAux - lPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTblNova)
            End If
        End If

        iVersao = iVersao + 1
        lPos = oProg.CR_SetProgresso(sCol, iVersao * fAtu7)
        DoEvents6()
        If PilhaRetorno.Count = 0 Then
            ' emulando a gosub para o EndFunction
            Err.Raise(3)
        End If
        ' Return number 1 maps to Retorno1 inside the table-creation block, 2 to Retorno2 inside
        ' the CPA_PESSOA block, and 3 to Retorno3 before the fill-in pass.
        Select Case PilhaRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
        End Select

    End Function

End Module
