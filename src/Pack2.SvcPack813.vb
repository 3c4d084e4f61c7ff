' Applies service update 813 to the database and returns "" on success or an error message. It
' creates SOC_CES_CARGO, SOC_LOTACAO, SOC_FILIAL and SOC_COLABORADOR when they are missing, then
' replaces the SIS_CONTROLE_SERVICO row for Versao '7770' and NroServico 813. Each step builds one
' SQL statement in TabelaCriar, pushes a return number on vPilhaRetorno and jumps to fimCase,
' which works like a GoSub. fimCase executes the statement, advances the progress window, pops the
' number and jumps back to the matching RetornoN label. Any runtime error goes to erro, where the
' user chooses to skip the failing statement or stop.
Imports ADODB
Imports VB = Microsoft.VisualBasic


Partial Module Pack2


    ''' <summary>
    ''' The result is "" after all steps finish, "Tablespaces não informadas!" when the tablespace
    ''' prompt is cancelled, or the error text when the user declines to continue.
    ''' </summary>
    Public Function fSvcPack813() As String

Dim TotalProgresso As Double
' Return numbers for the shared execution block. Each step pushes exactly one number before GoTo
' fimCase and fimCase pops it, so the stack holds at most one entry at a time.
Dim vPilhaRetorno As New Stack(Of Integer)
On Error GoTo erro
Dim TabelaCriar As String = ""
Dim vProcesso As String = ""
Dim nroProgresso As Short
Dim vTabelaAtuando As String = ""
Dim j As Short, n As Short
Dim vMsgErro As String = ""
Dim sInc As String = ""
Dim sAlt As String = ""
Dim sAP As String = ""
Dim sFP As String = ""

    ' The progress window is configured before any work starts: it is not global and cannot be
    ' interrupted by the user.
    With CRRotinas.oProg
        .CR_iAtivaGlobal = False
        .CR_iPermiteInterromper = False
        .CR_iTituloJanela = "Atualização #813"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    nroProgresso = 0
        
    ' The progress unit is one sixth of 100, because at most six statements run (four CREATEs, the
    ' DELETE and the INSERT). For example, the fourth executed statement sets CShort(4 * 16.67) =
    ' 67.
    TotalProgresso = 100 / 6
    CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(1 * TotalProgresso))
    
    ' Lets the window repaint before the possible modal prompt and the database work.
    VBLibrary.VB6Methods.DoEvents6()
    
    ' Only database class 1 uses tablespace clauses, so the SPTablespace form is shown only for
    ' that class and only when either name is empty. The code then reads gfTSStatus to decide
    ' whether to go on.
    If (CRRotinas.mClasseBD = 1) And ((CRRotinas.gsTSDADOS = "") Or (CRRotinas.gsTSINDEX = "")) Then
        vProcesso = "Solicitação Tablespaces"
        My.Forms.SPTablespace.Show(1, Nothing)
        If Not CRRotinas.gfTSStatus Then
            ' Stops before any SQL runs, so nothing has been changed in the database.
            fSvcPack813 = "Tablespaces não informadas!"
            CRRotinas.oProg.CR_Termina()
            Exit Function
        End If
    End If
    
    CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
    
    ' Each CREATE step is guarded by an existence check, which makes a rerun skip tables already
    ' created. A skipped table does not advance the progress counter.
    If Not CRRotinas.fSeJaExisteTabela("SOC_CES_CARGO") Then
        vProcesso = "Criando SOC_CES_CARGO"
        ' The prefix "CREATE " & mTableComplemento & " TABLE" must match the one fimCase searches
        ' for to extract the table name. The doubled space before the name is removed there by
        ' Trim.
        TabelaCriar = "CREATE " & CRRotinas.mTableComplemento & " TABLE " & " SOC_CES_CARGO ("
        ' The constraint clause is appended later with no comma, so the SQL relies on the text
        ' from fTpDado ending in a column separator.
        TabelaCriar = TabelaCriar & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
        TabelaCriar = TabelaCriar & "CodCargo " & CRRotinas.fTpDado(10, 8, True, 0)
        TabelaCriar = TabelaCriar & "Denominacao " & CRRotinas.fTpDado(10, 70, True, 0)
        TabelaCriar = TabelaCriar & "CodCBO " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "Habilitado " & CRRotinas.fTpDado(3, 0, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria1 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria2 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria3 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria4 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria5 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "DescrSumaria6 " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "Status " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "CodEmpresaSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "CodigoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Constraint PK_SOC_CES_CARGO "
        TabelaCriar = TabelaCriar & "Primary Key(CodEmpresa,CodCargo)"
        
        ' For class 1 the primary-key index goes to gsTSINDEX and the table to gsTSDADOS, giving
        ' "...Primary Key(CodEmpresa,CodCargo) USING INDEX TABLESPACE <idx>) TABLESPACE <dados>".
        ' Other classes only close the parenthesis.
        If CRRotinas.mClasseBD = 1 Then
            TabelaCriar = TabelaCriar & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
            TabelaCriar = TabelaCriar & ") TABLESPACE " & CRRotinas.gsTSDADOS
        Else
            TabelaCriar = TabelaCriar & ")"
        End If
        
        ' Return number 1 brings control back to Retorno1 after execution.
        vPilhaRetorno.Push(1)
        GoTo fimCase
    End If
Retorno1:
    ' Same pattern as the step above, with return number 2.
    If Not CRRotinas.fSeJaExisteTabela("SOC_LOTACAO") Then
        vProcesso = "Criando SOC_LOTACAO"
        TabelaCriar = "CREATE " & CRRotinas.mTableComplemento & " TABLE " & " SOC_LOTACAO ("
        TabelaCriar = TabelaCriar & "lotCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
        TabelaCriar = TabelaCriar & "lotCodlotacao " & CRRotinas.fTpDado(10, 17, True, 0)
        TabelaCriar = TabelaCriar & "lotDenominacao " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "Habilitado " & CRRotinas.fTpDado(3, 0, False, 0)
        TabelaCriar = TabelaCriar & "Status " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "CodEmpresaSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "CodigoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Constraint PK_SOC_LOTACAO "
        TabelaCriar = TabelaCriar & "Primary Key(lotCodEmpresa,lotCodlotacao)"
        
        If CRRotinas.mClasseBD = 1 Then
            TabelaCriar = TabelaCriar & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
            TabelaCriar = TabelaCriar & ") TABLESPACE " & CRRotinas.gsTSDADOS
        Else
            TabelaCriar = TabelaCriar & ")"
        End If
        
        vPilhaRetorno.Push(2)
        GoTo fimCase
    End If
Retorno2:
    ' Same pattern as the steps above, with return number 3.
    If Not CRRotinas.fSeJaExisteTabela("SOC_FILIAL") Then
        vProcesso = "Criando SOC_FILIAL"
        TabelaCriar = "CREATE " & CRRotinas.mTableComplemento & " TABLE " & " SOC_FILIAL ("
        TabelaCriar = TabelaCriar & "filCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
        TabelaCriar = TabelaCriar & "filNroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
        TabelaCriar = TabelaCriar & "filHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
        TabelaCriar = TabelaCriar & "filEndBairro " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "filEndCEP " & CRRotinas.fTpDado(10, 8, False, 0)
        TabelaCriar = TabelaCriar & "filEndCidade " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "filCGCCompleto " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "filCodMunIBGE " & CRRotinas.fTpDado(10, 15, False, 0)
        TabelaCriar = TabelaCriar & "filEndComplem " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "filTipoLogradouro " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "filEndRua " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "filEndEstado " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "filInscrEstadual " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "filInscrMunicipal " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "filNomeFilial " & CRRotinas.fTpDado(10, 40, False, 0)
        TabelaCriar = TabelaCriar & "filEndNumero " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "Status " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "CodEmpresaSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "CodigoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Constraint PK_SOC_FILIAL "
        TabelaCriar = TabelaCriar & "Primary Key(filCodEmpresa,filNroFilial)"
        
        If CRRotinas.mClasseBD = 1 Then
            TabelaCriar = TabelaCriar & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
            TabelaCriar = TabelaCriar & ") TABLESPACE " & CRRotinas.gsTSDADOS
        Else
            TabelaCriar = TabelaCriar & ")"
        End If
        
        vPilhaRetorno.Push(3)
        GoTo fimCase
    End If
Retorno3:
    ' The columns Filial, Cargo (8) and Lotacao (17) match the key sizes of SOC_FILIAL,
    ' SOC_CES_CARGO and SOC_LOTACAO. No foreign key constraints are declared.
    If Not CRRotinas.fSeJaExisteTabela("SOC_COLABORADOR") Then
        vProcesso = "Criando SOC_COLABORADOR"
        TabelaCriar = "CREATE " & CRRotinas.mTableComplemento & " TABLE " & " SOC_COLABORADOR ("
        TabelaCriar = TabelaCriar & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
        TabelaCriar = TabelaCriar & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
        TabelaCriar = TabelaCriar & "NomeExtenso " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "UltSituacao " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "EndRua " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "EndNumero " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "EndComplem " & CRRotinas.fTpDado(10, 50, False, 0)
        TabelaCriar = TabelaCriar & "EndBairro " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "EndCidade " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "EndEstado " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "EndCEP " & CRRotinas.fTpDado(10, 8, False, 0)
        TabelaCriar = TabelaCriar & "Email " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "TelCelular " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "TelComercial " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Telefone " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "TipoPessoa " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "NroCartNacSaude " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "RacaCor " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "CPFNumeroDigito " & CRRotinas.fTpDado(10, 15, False, 0)
        TabelaCriar = TabelaCriar & "DataNascim " & CRRotinas.fTpDado(8, 0, False, 0)
        TabelaCriar = TabelaCriar & "GrauInstrucao " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "EstadoCivil " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "LocalNascim " & CRRotinas.fTpDado(10, 30, False, 0)
        TabelaCriar = TabelaCriar & "NomeMae " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "PISNumeroDigito " & CRRotinas.fTpDado(10, 15, False, 0)
        TabelaCriar = TabelaCriar & "DINumero " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "DIDtEmissao " & CRRotinas.fTpDado(8, 0, False, 0)
        TabelaCriar = TabelaCriar & "DIOrgaoEmissor " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "DIEstado " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "CTPSNumero " & CRRotinas.fTpDado(10, 15, False, 0)
        TabelaCriar = TabelaCriar & "CTPSSerie " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "CTPSEstado " & CRRotinas.fTpDado(10, 2, False, 0)
        TabelaCriar = TabelaCriar & "CTPSDtEmissao " & CRRotinas.fTpDado(8, 0, False, 0)
        TabelaCriar = TabelaCriar & "Sexo " & CRRotinas.fTpDado(10, 1, False, 0)
        TabelaCriar = TabelaCriar & "ESNascCodPaisNascto " & CRRotinas.fTpDado(10, 10, False, 0)
        TabelaCriar = TabelaCriar & "ESCodCateg " & CRRotinas.fTpDado(10, 3, False, 0)
        TabelaCriar = TabelaCriar & "DtInicioContrato " & CRRotinas.fTpDado(8, 0, False, 0)
        TabelaCriar = TabelaCriar & "Observacao " & CRRotinas.fTpDado(10, 255, False, 0)
        TabelaCriar = TabelaCriar & "Observacao1 " & CRRotinas.fTpDado(10, 255, False, 0)
        TabelaCriar = TabelaCriar & "Observacao2 " & CRRotinas.fTpDado(10, 255, False, 0)
        TabelaCriar = TabelaCriar & "Observacao3 " & CRRotinas.fTpDado(10, 255, False, 0)
        TabelaCriar = TabelaCriar & "pffDtRescisao " & CRRotinas.fTpDado(8, 0, False, 0)
        TabelaCriar = TabelaCriar & "pffValorSalario " & CRRotinas.fTpDado(7, 0, False, 0)
        TabelaCriar = TabelaCriar & "Denominacao " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "empRazaoSocial " & CRRotinas.fTpDado(10, 70, False, 0)
        TabelaCriar = TabelaCriar & "filCGCCompleto " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Status " & CRRotinas.fTpDado(10, 250, False, 0)
        TabelaCriar = TabelaCriar & "CodEmpresaSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "CodigoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Filial " & CRRotinas.fTpDado(3, 0, False, 0)
        TabelaCriar = TabelaCriar & "FilialSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Cargo " & CRRotinas.fTpDado(10, 8, False, 0)
        TabelaCriar = TabelaCriar & "CargoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Lotacao " & CRRotinas.fTpDado(10, 17, False, 0)
        TabelaCriar = TabelaCriar & "LotacaoSoc " & CRRotinas.fTpDado(10, 20, False, 0)
        TabelaCriar = TabelaCriar & "Constraint PK_SOC_COLABORADOR "
        TabelaCriar = TabelaCriar & "Primary Key(CodEmpresa,CodPessoa)"
        
        If CRRotinas.mClasseBD = 1 Then
            TabelaCriar = TabelaCriar & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
            TabelaCriar = TabelaCriar & ") TABLESPACE " & CRRotinas.gsTSDADOS
        Else
            TabelaCriar = TabelaCriar & ")"
        End If
        
        vPilhaRetorno.Push(4)
        GoTo fimCase
    End If
Retorno4:
        ' This DELETE runs unconditionally, before the INSERT. A rerun therefore leaves a single
        ' control row for version '7770', service 813.
        TabelaCriar = "DELETE FROM " & "SIS_CONTROLE_SERVICO WHERE " & "Versao = '7770' AND " & _
                      "NroServico = 813"
        vPilhaRetorno.Push(5)
        GoTo fimCase
Retorno5:
        ' The INSERT has no column list, so it depends on the table's column order: version,
        ' service number, then date.
        TabelaCriar = "INSERT INTO " & "SIS_CONTROLE_SERVICO"
        TabelaCriar = TabelaCriar & " VALUES "
        TabelaCriar = TabelaCriar & "("
        TabelaCriar = TabelaCriar & "'" & "7770" & "'"
        TabelaCriar = TabelaCriar & "," & "813"
        ' Today's date is formatted as dd/mm/yyyy and handed to CR_fFormatDataEdit together with
        ' mClasseBD to obtain the date literal for the current database class.
        TabelaCriar = TabelaCriar & "," & CRRotinas.oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), CRRotinas.mClasseBD, "")
        TabelaCriar = TabelaCriar & ")"
        vPilhaRetorno.Push(6)
        GoTo fimCase
Retorno6:
        ' Progress is forced to 100 here because skipped tables leave nroProgresso below six.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack813 = ""
Termino:

        ' Reached on success and through Resume Termino after a declined error, so the progress
        ' window is closed on both paths.
        CRRotinas.oProg.CR_Termina()
        Exit Function
erro:
        ' TabelaCriar still holds the last statement built. If the error came before a new
        ' statement was built, the message shows the previous one.
        vMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & TabelaCriar
        'Verifica se é para continuar
        If VBLibrary.VB6Methods.MsgBox6(vMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement. If that was the Execute in
            ' fimCase, the rest of fimCase runs, the stack is popped and the next step proceeds.
            Resume Next
        End If
        fSvcPack813 = vMsgErro
        ' Clears the error state and leaves through Termino, returning the message.
        Resume Termino
' The shared execution block. TabelaCriar is passed to AtualizaPostgres and then executed on the
' mHdlADO connection.
fimCase:
    
    'Atualizando tabela...
    CRRotinas.AtualizaPostgres(TabelaCriar)
    CRRotinas.mHdlADO.Execute(TabelaCriar)
    
    ' Only for database class 0, and only after a CREATE, the table name is cut out and passed to
    ' sSetPermiteStrNula. The DELETE and INSERT give j = 0 and skip this.
    If CRRotinas.mClasseBD = 0 Then
        
        j = InStr(TabelaCriar, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
        If j <> 0 Then
            n = InStr(TabelaCriar, "(")
            ' The name is the text between the end of the CREATE prefix and the first "(",
            ' trimmed. For a SOC_LOTACAO statement, the slice is "  SOC_LOTACAO " and Trim leaves
            ' "SOC_LOTACAO".
            vTabelaAtuando = Trim(VB.Mid(TabelaCriar, j + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), n - j - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
            CRRotinas.sSetPermiteStrNula(vTabelaAtuando)
        End If
        
    End If
    
    ' Counts only the statements actually executed, which drives the bar in sixths.
    nroProgresso = nroProgresso + 1
    
    ' j is reused only to receive the return value and is not read afterwards.
    j = CRRotinas.oProg.CR_SetProgresso(vProcesso, CShort(nroProgresso * TotalProgresso))
    
    VBLibrary.VB6Methods.DoEvents6()
    
    ' An empty stack means fimCase was entered without a pushed return number. Error 3 (Return
    ' without GoSub) is raised and handled by erro.
    If vPilhaRetorno.Count = 0 Then
        Err.Raise(3)
    End If

    ' Jumps back to the step that pushed the number. Steps 1 to 4 then check the next table, 5
    ' builds the INSERT and 6 finishes.
    Select Case vPilhaRetorno.Pop()
        Case 1
            GoTo Retorno1
        Case 2
            GoTo Retorno2
        Case 3
            GoTo Retorno3
        Case 4
            GoTo Retorno4
        Case 5
            GoTo Retorno5
        Case 6
            GoTo Retorno6
    End Select

End Function

End Module
