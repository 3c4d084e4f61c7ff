' Two database upgrade routines that report through the shared oProg progress window and return ""
' on success or an error text otherwise. fSvcPack767 fills missing address fields (street type,
' municipality code) and birth-place fields (municipality, country) for people whose
' registration's last situation is not '3'. It looks these values up in postal and locality tables
' and runs a count query before each pass to scale the progress bar. fSvcPack768 creates
' CST_TITULO_FORNECEDOR when it is absent, running the statement through a label block that
' returns by popping a Stack of Integer. Both ask for tablespaces first when mClasseBD is 1, and
' both let the user continue or abort after any error.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods

Partial Module Pack2
    ''' <summary>
    ''' Runs an address pass over PESSOA_PESS and then a birth-place pass over PESSOA_FISICA.
    ''' Returns "" when both passes finish, the tablespace message when the prompt is not confirmed,
    ''' or the error log when the user stops after an error.
    ''' </summary>
    Function fSvcPack767() As String
        'Projeto SAAS -  Tarefa nr.:212724 emp,pess,matr - 20.02.2014
        On Error GoTo TrataErro
        Dim sSQL As String = ""
        ' rs is reused for the count and row queries of both passes, and the error handler reads
        ' the current registration from it.
        Dim rs As ADODB.Recordset
        Dim rsEndLocalidade As ADODB.Recordset
        Dim rsCadCodDetAssunto As ADODB.Recordset
        Dim sProcesso As String = ""
        Dim iPos1, iPos2 As Int16
        Dim sNomeTabela As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 767"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress increment per row; it starts at 100, so the first call below shows 100.
        Dim dPercentualExec As Double = 100
        Dim dContador As Integer = 0

        oProg.CR_SetProgresso("Verificação", CShort(1 * dPercentualExec))
        DoEvents6()

        ' Tablespace names are needed only for database class 1. When either global is empty, the
        ' prompt form is shown, and the run stops unless gfTSStatus is true after it returns.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sProcesso = "Solicitação Tablespaces"

            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack767 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If


        Dim sLogErro As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim sTipoLogradDetalheAssunto As String = ""
        Dim sMunicipio_Nro_Cod As String = ""
        Dim sCodEstado As String = ""

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'Update Tipo Logradouro e cod municipio
        'Recupera pessoatodas com matricula ativa e endereco nao nulo e campo Tp logradouro nulo
        oProg.CR_SetProgresso("Atualização Endereço (Tipo Logradouro e Cód. Município", 0)

        ' The count uses the same filter as the row query below, so counter times increment
        ' reaches 100 on the last row.
        sSQL = "SELECT COUNT(pesCodPessoa) As TotReg"
        sSQL = sSQL & " FROM PESSOA_PESS, MATRICULA_EXTERNA"
        sSQL = sSQL & " WHERE pesCodPessoa = mteCodPessoa"
        sSQL = sSQL & " AND mteUltSituacao <> '3'"
        ' For class 1 only NULL counts as missing, while other classes also count '' as missing;
        ' the loop tests use Trim and IsNull6 to cover both cases.
        If mClasseBD = 1 Then
            sSQL = sSQL & " AND (pesESEndTpLogradouro IS Null " & " OR pesESEndCodMunicipio Is Null )"
        Else
            sSQL = sSQL & " AND (pesESEndTpLogradouro IS Null OR pesESEndTpLogradouro = ''"
            sSQL = sSQL & " OR pesESEndCodMunicipio Is Null or pesESEndCodMunicipio = '')"
        End If
        sSQL = sSQL & " AND Not pesEndCEP Is Null"

        rs = mHdlADO.Execute(sSQL, , 0)
        If Not rs.EOF Then
            ' Prefixing "0" turns a Null count into "0", so Val gives 0 and the increment keeps
            ' its previous value instead of dividing by zero. Example: 400 rows give 0.25 per row,
            ' so row 200 shows 50.
            If Val(0 & rs.Fields("TotReg").Value) > 0 Then
                dPercentualExec = 100 / rs.Fields("TotReg").Value
            End If
        End If
        dContador = 0

        sSQL = "SELECT pesCodPessoa, mteCodEmpresa, mteNomeExtenso, mteNroMatrExterno, pesESEndCodMunicipio, pesESEndTpLogradouro, pesEndCEP"
        sSQL = sSQL & " FROM PESSOA_PESS, MATRICULA_EXTERNA"
        sSQL = sSQL & " WHERE pesCodPessoa = mteCodPessoa"
        sSQL = sSQL & " AND mteUltSituacao <> '3'"
        If mClasseBD = 1 Then
            sSQL = sSQL & " AND (pesESEndTpLogradouro IS Null " & " OR pesESEndCodMunicipio Is Null )"
        Else
            sSQL = sSQL & " AND (pesESEndTpLogradouro IS Null OR pesESEndTpLogradouro = ''"
            sSQL = sSQL & " OR pesESEndCodMunicipio Is Null or pesESEndCodMunicipio = '')"
        End If
        sSQL = sSQL & " AND Not pesEndCEP Is Null"

        rs = mHdlADO.Execute(sSQL, , 0)

        If Not rs.EOF Then

            Do While Not rs.EOF

                sMunicipio_Nro_Cod = ""
                sTipoLogradDetalheAssunto = ""

                'Recupera o cod. municipio (mun_nu) e o tipo de logradouro (log_no)
                'no "cad_end_logradouro", "cad_end_bairro", "cad_end_localidade".

                sSQL = "SELECT LO.TLO_TX, LO.LOG_NO, BA.BAI_NO, CI.LOC_NO, LO.UFE_SG, CI.MUN_NU"
                sSQL = sSQL & " FROM CAD_END_LOGRADOURO LO,CAD_END_BAIRRO BA, CAD_END_LOCALIDADE CI"
                sSQL = sSQL & " WHERE LO.LOC_NU = CI.LOC_NU"
                sSQL = sSQL & " AND LO.BAI_NU_INI = BA.BAI_NU"
                ' The CEP is quoted with single quotes doubled. If several street rows share the
                ' CEP, only the first is read. A CEP with no match leaves the person unchanged but
                ' still advances the progress bar.
                sSQL = sSQL & " AND LO.CEP = '" & Replace("" & rs.Fields("pesEndCEP").Value, "'", "''") & "'"

                rsEndLocalidade = mHdlADO.Execute(sSQL, , 0)

                If Not rsEndLocalidade.EOF Then

                    ' The municipality code comes from MUN_NU only when the person's own field is
                    ' Null or blank, so an existing code is never overwritten.
                    If IsNull6(rs.Fields("pesESEndCodMunicipio").Value) OrElse Trim(rs.Fields("pesESEndCodMunicipio").Value) = "" Then
                        sMunicipio_Nro_Cod = "" & rsEndLocalidade.Fields("MUN_NU").Value
                    End If

                    ' The street-type text TLO_TX is translated into a code through TPLOGRAD. If
                    ' no row has that denomination, the code stays empty and only the municipality
                    ' can be written.
                    If IsNull6(rs.Fields("pesESEndTpLogradouro").Value) OrElse Trim(rs.Fields("pesESEndTpLogradouro").Value) = "" Then

                        'Recupera o cod. lado do log_no no "tplograd" -> Tabela de/para
                        sSQL = "SELECT cadCodDetAssunto FROM TPLOGRAD"
                        sSQL = sSQL & " WHERE cadDenominacao='" & Replace("" & rsEndLocalidade.Fields("TLO_TX").Value, "'", "''") & "'"

                        rsCadCodDetAssunto = mHdlADO.Execute(sSQL, , 0)

                        If Not rsCadCodDetAssunto.EOF Then
                            sTipoLogradDetalheAssunto = "" & rsCadCodDetAssunto.Fields("cadCodDetAssunto").Value
                        Else
                            sTipoLogradDetalheAssunto = ""
                        End If
                    End If

                    ' Each branch writes only the fields that received a non-empty value, so when
                    ' neither did, no UPDATE runs. The person key is concatenated unquoted.
                    If sMunicipio_Nro_Cod <> "" And sTipoLogradDetalheAssunto <> "" Then
                        'update pesESEndCodMunicipio e pesESEndTpLogradouro
                        sSQL = "UPDATE PESSOA_PESS SET pesESEndCodMunicipio = '" & sMunicipio_Nro_Cod & "',"
                        sSQL = sSQL & " pesESEndTpLogradouro = '" & sTipoLogradDetalheAssunto & "'"
                        sSQL = sSQL & " WHERE pesCodPessoa = " & rs.Fields("pesCodpessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)

                    ElseIf sMunicipio_Nro_Cod <> "" Then
                        'update pesESEndCodMunicipio
                        sSQL = "UPDATE PESSOA_PESS SET pesESEndCodMunicipio = '" & sMunicipio_Nro_Cod & "'"
                        sSQL = sSQL & " WHERE pesCodPessoa = " & rs.Fields("pesCodpessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)

                    ElseIf sTipoLogradDetalheAssunto <> "" Then
                        'update pesESEndTpLogradouro
                        sSQL = "UPDATE PESSOA_PESS SET"
                        sSQL = sSQL & " pesESEndTpLogradouro = '" & sTipoLogradDetalheAssunto & "'"
                        sSQL = sSQL & " WHERE pesCodPessoa = " & rs.Fields("pesCodpessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)
                    End If

                End If  'rs_EndLocalidade


                ' The counter advances for every selected row, matched or not, so the bar follows
                ' rows read. iPos1 only receives the return value.
                dContador += 1
                iPos1 = oProg.CR_SetProgresso("Atualização Endereço (Tipo Logradouro e Cód. Município", CShort(dContador * dPercentualExec))
                rs.MoveNext()
            Loop
        End If

        ' Second pass, same pattern: count first, then fill the birth municipality and country for
        ' matching people.
        oProg.CR_SetProgresso("Atualização Local Nascimento (Cód. Município e País Nascimento", 0)

        sSQL = "SELECT COUNT(pfiCodPessoa) As TotReg"
        sSQL = sSQL & " FROM PESSOA_FISICA, MATRICULA_EXTERNA"
        sSQL = sSQL & " WHERE pfiCodPessoa = mteCodPessoa"
        sSQL = sSQL & " AND mteUltSituacao <> '3'"
        If mClasseBD = 1 Then
            sSQL = sSQL & " AND (pfiESNascCodMunicipio IS Null " & " OR PFIESNascCodPaisNascto IS Null )"
        Else
            sSQL = sSQL & " AND (pfiESNascCodMunicipio IS Null OR pfiESNascCodMunicipio = ''"
            sSQL = sSQL & " OR PFIESNascCodPaisNascto IS Null OR PFIESNascCodPaisNascto = '')"
        End If
        sSQL = sSQL & " AND Not pfiLocalNascim Is Null AND Not pfiEstadoNascim Is Null"

        rs = mHdlADO.Execute(sSQL, , 0)
        If Not rs.EOF Then
            ' If this count is zero, dPercentualExec keeps the increment from the first pass; the
            ' row query then returns nothing to scale.
            If Val(0 & rs.Fields("TotReg").Value) > 0 Then
                dPercentualExec = 100 / rs.Fields("TotReg").Value
            End If
        End If
        dContador = 0

        sSQL = "SELECT pfiCodPessoa, mteNroMatrExterno, pfiESNascCodMunicipio, PFIESNascCodPaisNascto,"
        sSQL = sSQL & " pfiLocalNascim, pfiEstadoNascim, pfiESNascCodMunicipio"
        sSQL = sSQL & " FROM PESSOA_FISICA, MATRICULA_EXTERNA"
        sSQL = sSQL & " WHERE pfiCodPessoa = mteCodPessoa"
        sSQL = sSQL & " AND mteUltSituacao <> '3'"
        If mClasseBD = 1 Then
            sSQL = sSQL & " AND (pfiESNascCodMunicipio IS Null " & " OR pfiESNascCodPaisNascto IS Null )"
        Else
            sSQL = sSQL & " AND (pfiESNascCodMunicipio IS Null OR pfiESNascCodMunicipio = ''"
            sSQL = sSQL & " OR pfiESNascCodPaisNascto IS Null OR pfiESNascCodPaisNascto = '')"
        End If
        sSQL = sSQL & " AND Not pfiLocalNascim Is Null AND Not pfiEstadoNascim Is Null"

        rs = mHdlADO.Execute(sSQL, , 0)

        If Not rs.EOF Then

            Do While Not rs.EOF

                sMunicipio_Nro_Cod = ""
                sCodEstado = ""

                'Recupera o cod. municipio (mun_nu)
                'no "cad_end_localidade".

                sSQL = "SELECT * FROM CAD_END_LOCALIDADE "
                ' The locality is matched by name and state abbreviation together. Only the first
                ' match is used.
                sSQL = sSQL & " WHERE LOC_NO = '" & Replace("" & rs.Fields("pfiLocalNascim").Value, "'", "''") & "'"
                sSQL = sSQL & " AND UFE_SG = '" & Replace("" & rs.Fields("pfiEstadoNascim").Value, "'", "''") & "'"

                rsEndLocalidade = mHdlADO.Execute(sSQL, , 0)

                If Not rsEndLocalidade.EOF Then

                    If IsNull6(rs.Fields("pfiESNascCodMunicipio").Value) OrElse Trim(rs.Fields("pfiESNascCodMunicipio").Value) = "" Then
                        sMunicipio_Nro_Cod = "" & rsEndLocalidade.Fields("MUN_NU").Value
                    End If

                    ' The country is filled only when the person ends up with a municipality,
                    ' either just found or already present. Example: blank municipality and blank
                    ' country with the locality found give one UPDATE setting both. If the
                    ' municipality is already set, only the country is written. If the locality is
                    ' not found, neither field is written, not even the country.
                    If sMunicipio_Nro_Cod <> "" Or Trim("" & rs.Fields("pfiESNascCodMunicipio").Value) <> "" Then

                        If IsNull6(rs.Fields("pfiESNascCodPaisNascto").Value) OrElse Trim(rs.Fields("pfiESNascCodPaisNascto").Value) = "" Then
                            sCodEstado = "105" 'Brasil  @codigo no cad_end_pais
                        End If

                    End If

                    If sMunicipio_Nro_Cod <> "" And sCodEstado <> "" Then
                        'update PFIESNascCodPaisNascto e pfiESNascCodMunicipio
                        sSQL = "UPDATE PESSOA_FISICA SET pfiESNascCodMunicipio = '" & sMunicipio_Nro_Cod & "',"
                        sSQL = sSQL & " pfiESNascCodPaisNascto = '" & sCodEstado & "'"
                        sSQL = sSQL & " WHERE pfiCodPessoa = " & rs.Fields("pfiCodPessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)

                    ElseIf sMunicipio_Nro_Cod <> "" Then
                        'update pfiESNascCodMunicipio
                        sSQL = "UPDATE PESSOA_FISICA SET pfiESNascCodMunicipio = '" & sMunicipio_Nro_Cod & "'"
                        sSQL = sSQL & " WHERE pfiCodPessoa = " & rs.Fields("pfiCodPessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)

                    ElseIf sCodEstado <> "" Then
                        'update pfiESNascCodPaisNascto
                        sSQL = "UPDATE PESSOA_FISICA SET "
                        sSQL = sSQL & " pfiESNascCodPaisNascto = '" & sCodEstado & "'"
                        sSQL = sSQL & " WHERE pfiCodPessoa = " & rs.Fields("pfiCodPessoa").Value

                        mHdlADO.Execute(sSQL, , ADODB.CommandTypeEnum.adCmdUnspecified)
                    End If

                End If  'rs_EndLocalidade

                dContador += 1
                iPos1 = oProg.CR_SetProgresso("Atualização Local Nascimento (Cód. Município e País Nascimento", CShort(dContador * dPercentualExec))
                rs.MoveNext()
            Loop
        End If

        ' Final 100 and an empty result mark success.
        oProg.CR_SetProgresso("Atualização", 100)

        fSvcPack767 = ""

' Common exit that closes the progress window, reached after success and after the user chooses to
' stop.
L990:
        oProg.CR_Termina()
        Exit Function
TrataErro:
        ' The log holds the error number, the description, the current row's registration from
        ' fMatrExternoLog and the last SQL text built, so the failing statement can be seen as it
        ' was sent.
        sLogErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Matrícula: " & fMatrExternoLog(rs) & vbNewLine & sSQL
        ' Yes resumes at the statement after the one that failed; for example, a failed UPDATE
        ' skips that person and the loop goes on. No returns the log and jumps to L990.
        If MsgBox6(sLogErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        Else
            fSvcPack767 = sLogErro
            Resume L990
        End If
        Resume

        AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        dContador += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(dContador * dPercentualExec))
        DoEvents6()
        Err.Raise(3)
        Exit Function

    End Function
    'fim Projeto SAAS -  Tarefa nr.:212724 emp,pess,matr

    Private Function fMatrExternoLog(ByVal rs As ADODB.Recordset) As String
        ' Any failure reading the field returns "". This covers rs being Nothing before the first
        ' query, a count recordset that holds only TotReg, and a recordset past its last row.
        Try
            Return "" & rs.Fields("mteNroMatrExterno").Value
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Creates CST_TITULO_FORNECEDOR when missing. Pilha holds return numbers so the label block
    ''' sb_Executa can be entered with GoTo and left by jumping back, since the language has no
    ''' GoSub.
    ''' </summary>
    Function fSvcPack768() As String
        Dim Pilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim iPos1, iPos2 As Int16
        Dim sNomeTabela As String = ""
        Dim sLogErro As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 768"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim dPercentualExec As Double = 100
        ' With one statement and dPercentualExec left at 100, a single step shows 100.
        Dim dContador As Int16 = 0

        oProg.CR_SetProgresso("Verificação", CShort(1 * dPercentualExec))
        DoEvents6()

        ' Same tablespace prompt as in fSvcPack767; class 1 needs both names for the CREATE below.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then

            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)

            If Not gfTSStatus Then
                fSvcPack768 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If

        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The existence check makes the step rerunnable: if the table exists, control falls
        ' through to sb_Saida and returns "".
        If Not fSeJaExisteTabela("CST_TITULO_FORNECEDOR") Then
            sProcesso = "Criando CST_TITULO_FORNECEDOR"


            ' mTableComplemento sits between CREATE and TABLE. sb_Executa rebuilds the same prefix
            ' to locate the table name, so both strings must be built identically.
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_TITULO_FORNECEDOR "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodTitulo " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodFornecedor " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "NomeFornecedor " & fTpDado(10, 255, False, 0)

            sSQL = sSQL & "CONSTRAINT PK_CST_TIT_FORN "
            sSQL = sSQL & "PRIMARY KEY (CodTitulo) "
            ' Class 1 places the primary key index and the table in the prompted tablespaces;
            ' other classes only close the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Push 1 records where sb_Executa must return; its Select Case pops the number and
            ' jumps to sb_Saida. A further statement needs a new number and a matching Case.
            Pilha.Push(1)
            GoTo sb_Executa
        End If

sb_Saida:
        fSvcPack768 = ""

sb_Saida2:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Unlike fSvcPack767, the log names the current step through sProcesso instead of a
        ' registration.
        sLogErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        If MsgBox6(sLogErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' After a failed CREATE, Resume Next continues inside sb_Executa with the name
            ' extraction and progress, then returns through the stack as usual.
            Resume Next
        Else
            fSvcPack768 = sLogErro
            Resume sb_Saida2
        End If

' Shared runner: sSQL must hold the statement and a return number must be pushed before jumping
' here. The text goes to AtualizaPostgres before it is executed.
sb_Executa:
        AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        ' For class 0, the table name is cut from between the CREATE ... TABLE prefix and the
        ' first "(", then trimmed. With the statement built above, this yields "
        ' CST_TITULO_FORNECEDOR ", trimmed to the bare name, which is passed to
        ' sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 <> 0 Then
                iPos2 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Each executed statement advances the bar by dPercentualExec under the current sProcesso
        ' caption.
        dContador += 1
        iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(dContador * dPercentualExec))
        DoEvents6()
        ' Arriving here with no return number raises an error, so control goes to TrataErro
        ' instead of an empty Pop.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case Pilha.Pop
            Case 1
                GoTo sb_Saida
        End Select
        Exit Function

    End Function

End Module
