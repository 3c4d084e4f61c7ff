' Brings the database up to update 819 by creating each SAU_BRGDI table that is missing, replacing
' SAU_BRGDI_ANEXO when it lacks the ChavePrincipal column, and then rewriting the
' SIS_CONTROLE_SERVICO row for service 819. fSvcPack819 builds one SQL statement per step, pushes
' that step's number on the PC stack and jumps to TrataSSQL, which runs the statement, advances
' the progress bar and jumps back to the label that the popped number selects. A step whose table
' already exists runs nothing and falls through to the next label, so a second run only creates
' what is still missing. Any runtime error goes to Erro_Servico, where the user chooses to
' continue or stop. The function returns an empty string on success and a message otherwise.
Imports VBLibrary

Partial Module Pack2
    ' fTpDado type codes.
    Private Const TpBanco1 As Short = 1
    Private Const TpBanco3 As Short = 3
    Private Const TpBanco4 As Short = 4
    Private Const TpBanco7 As Short = 7
    Private Const TpBanco8 As Short = 8
    ''' <summary>
    ''' TpBanco10 is the only code passed with a nonzero length in the second argument of fTpDado
    ''' (3, 8, 60, 250 and so on); every other code is passed with 0.
    ''' </summary>
    Private Const TpBanco10 As Short = 10

    ''' <summary>
    ''' The return value is the outcome: an empty string when every step ran, the tablespace message
    ''' when the prompt is cancelled, or the error text when the user declines to continue after an
    ''' error.
    ''' </summary>
    Public Function fSvcPack819() As String
        Dim vPrevisao As Double
        ' PC serves as a return address for the shared TrataSSQL block. Each step pushes exactly
        ' one number before jumping there, and ProximoSSQL pops exactly one, so the stack holds at
        ' most one entry at a time.
        Dim PC As New Stack(Of Integer)

        ' From here on, every runtime error, including the one raised at the end for an empty
        ' stack, goes to Erro_Servico instead of leaving the function.
        On Error GoTo Erro_Servico

        Dim sSql As String = ""
        Dim sProcesso As String = ""
        Dim sNomeTabela As String = ""
        Dim iFimW As Int16
        Dim iPosParentese As Int16
        Dim sInc As String = ""
        Dim sAviso As String = ""
        Dim sFP As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""

        With oProg
            .CR_iAtivaGlobal = 0
            .CR_iPermiteInterromper = 0
            .CR_iTituloJanela = "Atualização #819"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Montagem da Progressbar do andamento da atualização
        vPrevisao = 100 / 15

        Dim iContProc As Int16 = 0
        ' The first share (100 / 15, about 6.67) is shown before any statement runs. Each executed
        ' statement then sets the bar to its own count times the share, so this first position is
        ' overwritten rather than added to.
        oProg.CR_SetProgresso("Verificação", vPrevisao * 1)
        VB6Methods.DoEvents6()

        ' Tablespace names are needed only when mClasseBD is 1, because only that branch appends
        ' TABLESPACE clauses. The form is shown modally, so execution waits here until gfTSStatus
        ' has been set.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' The progress window is closed before this early return, because this path
                ' bypasses Fim_Servico.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Each create step follows the same pattern. The third argument of fTpDado is True on
        ' exactly the columns listed in that table's Primary Key. No commas are written between
        ' column definitions here, so the text returned by fTpDado is the only separator before
        ' the next column name and before "Constraint".
        If fSeJaExisteTabela("SAU_BRGDI_CADASTRO") = False Then
            sProcesso = "Criando SAU_BRGDI_CADASTRO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_CADASTRO ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "DescBrigada " & fTpDado(TpBanco10, 60, False, 0)
            sSql = sSql & "CodTime " & fTpDado(TpBanco10, 17, False, 0)
            sSql = sSql & "CodLotacao " & fTpDado(TpBanco10, 30, False, 0)
            sSql = sSql & "CodBrigadaAnt " & fTpDado(TpBanco10, 8, False, 0)
            sSql = sSql & "dtFormacao " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "dtVigIni " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "dtVigFim " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "Constraint PK_BRGDI "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada)"
            ' When mClasseBD is 1, the primary key index goes to gsTSINDEX and the table to
            ' gsTSDADOS, and the closing parenthesis comes between the two clauses. Any other
            ' value just closes the column list.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            ' The pushed 1 makes ProximoSSQL return to NextStep1 after the statement runs. Every
            ' later step pushes the number of the label that follows it.
            PC.Push(1)
            GoTo TrataSSQL
        End If

' This label is reached in two ways: by falling through when SAU_BRGDI_CADASTRO already existed,
' and through the Select Case after it was created.
NextStep1:
        If fSeJaExisteTabela("SAU_BRGDI_MEMBRO") = False Then
            sProcesso = "Criando SAU_BRGDI_MEMBRO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_MEMBRO ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "dtEngajamento " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(TpBanco4, 0, True, 0)
            sSql = sSql & "CodFuncao " & fTpDado(TpBanco10, 10, False, 0)
            sSql = sSql & "CodMotSaida " & fTpDado(TpBanco10, 10, False, 0)
            sSql = sSql & "dtsaida " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "Obs1 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs2 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs3 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs4 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Constraint PK_BRGDIME "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, dtEngajamento, CodPessoa)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(2)
            GoTo TrataSSQL
        End If

NextStep2:
        If fSeJaExisteTabela("SAU_BRGDI_ATIVIDADE") = False Then
            sProcesso = "Criando SAU_BRGDI_ATIVIDADE"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_ATIVIDADE ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "CodAtividade " & fTpDado(TpBanco10, 10, True, 0)
            sSql = sSql & "dtInicio " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "dtFim " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "hrInicio " & fTpDado(TpBanco10, 4, False, 0)
            sSql = sSql & "hrFim " & fTpDado(TpBanco10, 4, False, 0)
            sSql = sSql & "dtRegistro " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "CodPessoaResp " & fTpDado(TpBanco4, 0, False, 0)
            sSql = sSql & "Local " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Custo " & fTpDado(TpBanco7, 0, False, 0)
            sSql = sSql & "Obs1 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs2 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs3 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Obs4 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "AtivConcluida " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "Constraint PK_BRGDIATIV "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, CodAtividade, dtInicio)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(3)
            GoTo TrataSSQL
        End If

NextStep3:
        If fSeJaExisteTabela("SAU_BRGDI_CALENDARIO") = False Then
            sProcesso = "Criando SAU_BRGDI_CALENDARIO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_CALENDARIO ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "DataReuniao " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "HoraReuniao " & fTpDado(TpBanco10, 4, False, 0)
            sSql = sSql & "DataReuniaoEfetiva " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "ReuniaoRealizada " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "NroReuniao " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "Descricao " & fTpDado(TpBanco10, 70, False, 0)
            sSql = sSql & "Local " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto1 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto2 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto3 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto4 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto5 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto6 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto7 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Assunto8 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Constraint PK_BRGDIREU "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, DataReuniao)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(4)
            GoTo TrataSSQL
        End If

NextStep4:
        If fSeJaExisteTabela("SAU_BRGDI_PRESENCA") = False Then
            sProcesso = "Criando SAU_BRGDI_PRESENCA"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_PRESENCA ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "DataReuniao " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "NroReuniao " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(TpBanco4, 0, True, 0)
            sSql = sSql & "Presenca " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "Constraint PK_BRGDIPRE "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, DataReuniao, NroReuniao, CodPessoa)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(5)
            GoTo TrataSSQL
        End If

NextStep5:
        If fSeJaExisteTabela("SAU_BRGDI_REUNIAO") = False Then
            sProcesso = "Criando SAU_BRGDI_REUNIAO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_REUNIAO ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "DataReuniao " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "NroReuniao " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "TipoReuniao " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "Constraint PK_BRGDIROE "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, DataReuniao, NroReuniao)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(6)
            GoTo TrataSSQL
        End If

NextStep6:
        If fSeJaExisteTabela("SAU_BRGDI_ATA") = False Then
            sProcesso = "Criando SAU_BRGDI_ATA"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_ATA ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "DataReuniao " & fTpDado(TpBanco8, 0, True, 0)
            sSql = sSql & "NroReuniao " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "Sequencial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "TextoAta " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Constraint PK_BRGDIATA "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, DataReuniao, NroReuniao, Sequencial)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(7)
            GoTo TrataSSQL
        End If

NextStep7:
        ' An existing SAU_BRGDI_ANEXO that lacks ChavePrincipal is dropped together with its rows.
        ' Step 8 then finds it missing and recreates it with ChavePrincipal as the only primary
        ' key column. A table that already has the column is kept as it is.
        If fSeJaExisteTabela("SAU_BRGDI_ANEXO") = True Then
            If fSeJaExisteColuna("SAU_BRGDI_ANEXO", "ChavePrincipal") = False Then
                sSql = "DROP TABLE SAU_BRGDI_ANEXO"
                PC.Push(8)
                GoTo TrataSSQL
            End If
        End If

NextStep8:
        If fSeJaExisteTabela("SAU_BRGDI_ANEXO") = False Then
            sProcesso = "Criando SAU_BRGDI_ANEXO"
            ' Unlike the brigade tables, this table has a single-column key. CodEmpresa, NroFilial
            ' and the other identifying columns are passed False and are not part of the key.
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_ANEXO ("
            sSql = sSql & "ChavePrincipal " & fTpDado(TpBanco10, 50, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, False, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, False, 0)
            sSql = sSql & "DataReuniao " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "NroReuSimu " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "TelaOrigem " & fTpDado(TpBanco10, 1, False, 0)
            sSql = sSql & "Sequencial " & fTpDado(TpBanco3, 0, False, 0)
            sSql = sSql & "NomeArquivo " & fTpDado(TpBanco10, 30, False, 0)
            sSql = sSql & "ExtArquivo " & fTpDado(TpBanco10, 10, False, 0)
            sSql = sSql & "Constraint PK_BRGDIANE "
            sSql = sSql & "Primary Key(ChavePrincipal)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(9)
            GoTo TrataSSQL
        End If

NextStep9:
        If fSeJaExisteTabela("SAU_BRGDI_ARQUIVO") = False Then
            sProcesso = "Criando SAU_BRGDI_ARQUIVO"
            ' SAU_BRGDI_ARQUIVO uses the same ChavePrincipal key as SAU_BRGDI_ANEXO, with one
            ' Arquivo column built from TpBanco1, which no other column in this update uses.
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_ARQUIVO ("
            sSql = sSql & "ChavePrincipal " & fTpDado(TpBanco10, 50, True, 0)
            sSql = sSql & "Arquivo " & fTpDado(TpBanco1, 0, False, 0)
            sSql = sSql & "Constraint PK_BRGDIARQ "
            sSql = sSql & "Primary Key(ChavePrincipal)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(10)
            GoTo TrataSSQL
        End If

NextStep10:
        If fSeJaExisteTabela("SAU_BRGDI_SIMULADO") = False Then
            sProcesso = "Criando SAU_BRGDI_SIMULADO"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_SIMULADO ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "SeqSimulado " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodSimulado " & fTpDado(TpBanco10, 10, False, 0)
            sSql = sSql & "DataRealiz " & fTpDado(TpBanco8, 0, False, 0)
            sSql = sSql & "Descricao1 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao2 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao3 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao4 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao5 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao6 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao7 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao8 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao9 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao10 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao11 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Descricao12 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Constraint PK_BRGDISIM "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, SeqSimulado)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(11)
            GoTo TrataSSQL
        End If

NextStep11:
        If fSeJaExisteTabela("SAU_BRGDI_SIMULAPART") = False Then
            sProcesso = "Criando SAU_BRGDI_SIMULAPART"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_SIMULAPART ("
            sSql = sSql & "CodEmpresa " & fTpDado(TpBanco10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodBrigada " & fTpDado(TpBanco10, 8, True, 0)
            sSql = sSql & "SeqSimulado " & fTpDado(TpBanco3, 0, True, 0)
            sSql = sSql & "CodPessoa " & fTpDado(TpBanco4, 0, True, 0)
            sSql = sSql & "Constraint PK_BRGDISIPA "
            sSql = sSql & "Primary Key(CodEmpresa, NroFilial, CodBrigada, SeqSimulado, CodPessoa)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(12)
            GoTo TrataSSQL
        End If

NextStep12:

        If fSeJaExisteTabela("SAU_BRGDI_CADAUX") = False Then
            sProcesso = "Criando SAU_BRGDI_CADAUX"
            sSql = "CREATE " & mTableComplemento & " TABLE SAU_BRGDI_CADAUX ("
            sSql = sSql & "TipoCad " & fTpDado(TpBanco10, 50, True, 0)
            sSql = sSql & "CodDesc " & fTpDado(TpBanco10, 10, True, 0)
            sSql = sSql & "Sequencial " & fTpDado(TpBanco4, 0, True, 0)
            sSql = sSql & "DescCadAux " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum1 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum2 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum3 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum4 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum5 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum6 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum7 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum8 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum9 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum10 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum11 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "DescSum12 " & fTpDado(TpBanco10, 250, False, 0)
            sSql = sSql & "Constraint PK_BRGDICAUX "
            sSql = sSql & "Primary Key(TipoCad, CodDesc, Sequencial)"
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If

            PC.Push(13)
            GoTo TrataSSQL
        End If

NextStep13:

        ' The row for this version and service number is deleted before the insert at NextStep14,
        ' so repeated runs leave a single control row instead of adding another.
        sSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND " & "NroServico = 819"
        PC.Push(14)
        GoTo TrataSSQL

NextStep14:

        sSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSql = sSql & " VALUES "
        sSql = sSql & "("
        sSql = sSql & "'7770'"
        sSql = sSql & ",819"
        ' Today's date is formatted as dd/mm/yyyy and passed to CR_fFormatDataEdit together with
        ' mClasseBD, which produces the date value written into the VALUES list.
        sSql = sSql & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSql = sSql & ")"
        PC.Push(15)
        GoTo TrataSSQL

NextStep15:

        ' The bar is forced to 100 here because steps that were skipped never advanced it.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack819 = ""

' Both the successful fall-through and the declined-error path arrive here, so the progress window
' is closed in both cases.
Fim_Servico:
        oProg.CR_Termina()


        ' Exit Function keeps the success path from running into the error handler and TrataSSQL
        ' blocks that follow.
        Exit Function

Erro_Servico:
        ' The warning combines the error number, the description, the label of the step being
        ' processed and the full SQL text. sProcesso holds the last create step's label, because
        ' the drop, delete and insert steps do not set it.
        sAviso = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSql
        If VB6Methods.MsgBox6(sAviso & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues at the statement after the one that failed. When Execute
            ' fails, that is the mClasseBD check in TrataSSQL, so the progress update and the pop
            ' still happen and the update moves on to the next step.
            Resume Next
        Else
            fSvcPack819 = sAviso
            ' Choosing No records the warning as the return value and jumps to Fim_Servico, so the
            ' remaining steps are not run.
            Resume Fim_Servico
        End If

TrataSSQL:
        CRRotinas.AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        ' After a CREATE statement runs, and only when mClasseBD is 0, the table name is cut out
        ' of the statement and passed to sSetPermiteStrNula. The drop, delete and insert
        ' statements do not contain the CREATE prefix, so InStr returns 0 for them and they skip
        ' this block.
        If mClasseBD = 0 Then
            iFimW = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iFimW <> 0 Then
                iPosParentese = InStr(sSql, "(")
                ' The name is the text between the end of the prefix and the first "(". For
                ' example, with the prefix at 1, a prefix 13 characters long and "(" at 29, Mid
                ' starts at 14 and takes 29 - 1 - 13 = 15 characters, which is the name plus a
                ' space on each side. Trim then removes those two spaces.
                sNomeTabela = Trim(Mid(sSql, iFimW + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iFimW - Len("CREATE " & mTableComplemento & " TABLE")))
                CRRotinas.sSetPermiteStrNula(sNomeTabela)
            End If
        End If


ProximoSSQL:
        ' iContProc counts only statements that actually ran. For example, after three executed
        ' statements, the bar is set to 3 * 100 / 15 = 20.
        iContProc = iContProc + 1
        ' vPrevisao is 100 / 15, one share for each of the 15 statements this update can run, so
        ' the bar moves with every statement and NextStep15 sets 100 at the end.
        iFimW = oProg.CR_SetProgresso(sProcesso, iContProc * vPrevisao)
        VB6Methods.DoEvents6()

        ' Popping an empty Stack would fail with a runtime exception. This check turns that
        ' situation into error 3, which goes to Erro_Servico.
        If PC.Count = 0 Then Err.Raise(3)

        ' The popped number picks the label to continue from. Numbers 1 to 15 are the only values
        ' pushed, so every pop matches one Case.
        Select Case PC.Pop()
            Case 1
                GoTo NextStep1
            Case 2
                GoTo NextStep2
            Case 3
                GoTo NextStep3
            Case 4
                GoTo NextStep4
            Case 5
                GoTo NextStep5
            Case 6
                GoTo NextStep6
            Case 7
                GoTo NextStep7
            Case 8
                GoTo NextStep8
            Case 9
                GoTo NextStep9
            Case 10
                GoTo NextStep10
            Case 11
                GoTo NextStep11
            Case 12
                GoTo NextStep12
            Case 13
                GoTo NextStep13
            Case 14
                GoTo NextStep14
            Case 15
                GoTo NextStep15
        End Select
    End Function

End Module
