' Applies schema updates #511, #512 and #513 to Access or Oracle databases. Each update is one
' function that shows progress through oProg and returns an empty string on success or the error
' text otherwise. Each function checks the database step by step and builds a CREATE, ALTER or
' DROP statement only where the change is missing. It then pushes the step's number onto a local
' stack and jumps to a shared ExecutarInstrucao block, which runs the statement and pops the
' number to jump back to the next check. Errors go to TrataErro, where the user chooses to
' continue or stop. fSvcPack513 also rebuilds LOTACAO_MDO with lmoCodMaoObra in its primary key,
' copying rows out and back through T_LOTACAO_MDO with fConverteFase1LotMDO and then
' fConverteFase2LotMDO.
Imports ADODB
Imports CRRotinas
Imports VBLibrary.VB6Methods

Partial Module Pack1
' Database classes (mClasseBD): 0 Access, 1 Oracle.
Private Const CR_cAccessDB As Short = 0
Private Const CR_cOracleDB As Short = 1
' CR_iNao serves as False and as the fTpDado separator code 0; CR_iSim serves as True.
Private Const CR_iNao As Short = 0
Private Const CR_iSim As Short = -1
' fTpDado type codes: 3 small integer, 7 NUMERIC(18,6).
Private Const CR_cNumeroIN As Short = 3
Private Const CR_cNumeroFL As Short = 7

''' <summary>
''' Adds the tables FORMATRN, METODTEC and TIPOTRN, three columns to TRN_CURSO, and pslTotalVagas
''' and pcaNotaConcurso, and redefines itrEndEMail and itrEndInternet. Steps run in source order,
''' and each is skipped when its check finds the change already done, so a run after an earlier stop
''' only does what is left.
''' </summary>
Public Function fSvcPack511() As String
    ' Pilha works as a return address: a step pushes its own number before jumping to
    ' ExecutarInstrucao, and the pop there picks the label that follows that step, so it holds at
    ' most one entry at a time.
    Dim Pilha As New Stack(Of Integer)
    On Error GoTo TrataErro
    Dim Sql As String = ""
    Dim Ini As Short
    Dim Fim As Short
    Dim Processo As String = ""
    Dim Tabela As String = ""
    Dim MsgErro As String = ""
    Dim Passo As Short
    Dim PercPasso As Double
    Dim strInc As String = ""
    Dim strAlt As String = ""
    Dim strAP As String = ""
    Dim strFP As String = ""
    
    With oProg
        .CR_iAtivaGlobal = CR_iNao
        .CR_iPermiteInterromper = CR_iNao
        .CR_iTituloJanela = "Atualização #511"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    ' With eight possible statements each is worth 100 / 8 = 12.5: the bar opens at 12.5 and shows
    ' k * 12.5 after the k-th executed statement, so it reaches 100 only if all eight run;
    ' Setar_versao sets 100 in any case.
    PercPasso = 100 / 8
    Passo = 0
    oProg.CR_SetProgresso("Verificação", PercPasso * 1)
    DoEvents6()
    
    If mClasseBD = CR_cOracleDB Then
        ' On CR_cOracleDB every CREATE names gsTSDADOS and gsTSINDEX, so both must be filled before
        ' any step. If either is empty, the modal dialog asks for them, and a False gfTSStatus
        ' ends the update with a message before anything runs.
        If gsTSDADOS = "" Or gsTSINDEX = "" Then
            Processo = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack511 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
    End If
    
    'inicializando variaveis
    InicializaVariaveis(strAlt, strInc, strAP, strFP)
    
        
    '-----
    If Not fSeJaExisteTabela("FORMATRN") Then
        Processo = "Criando FORMATRN"
        Sql = "CREATE " & mTableComplemento & " TABLE FORMATRN ("
        ' In every CREATE here, the columns passed CR_iSim as third argument to fTpDado are the
        ' same ones named in the primary key; keep the two in step when adding key columns.
        Sql = Sql & "cadCodDetAssunto " & fTpDado(10, 10, CR_iSim, CR_iNao)
        Sql = Sql & "cadDenominacao " & fTpDado(10, 50, CR_iNao, CR_iNao)
        Sql = Sql & "cadReserva " & fTpDado(10, 20, CR_iNao, CR_iNao)
        Sql = Sql & "Constraint PK_FORMATRN "
        Sql = Sql & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If
        ' The pushed 1 makes ExecutarInstrucao come back to Formatrn, the check for METODTEC; each
        ' later step pushes the number of its own follow-on label the same way.
        Pilha.Push(1)
        GoTo ExecutarInstrucao
    End If
    
Formatrn:
    '-----
    If Not fSeJaExisteTabela("METODTEC") Then
        Processo = "Criando METODTEC"
        Sql = "CREATE " & mTableComplemento & " TABLE METODTEC ("
        Sql = Sql & "cadCodDetAssunto " & fTpDado(10, 10, CR_iSim, CR_iNao)
        Sql = Sql & "cadDenominacao " & fTpDado(10, 50, CR_iNao, CR_iNao)
        Sql = Sql & "cadReserva " & fTpDado(10, 20, CR_iNao, CR_iNao)
        Sql = Sql & "Constraint PK_METODTEC "
        Sql = Sql & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If
        Pilha.Push(2)
        GoTo ExecutarInstrucao
    End If
    
Metodtec:
    '-----
    If Not fSeJaExisteTabela("TIPOTRN") Then
        Processo = "Criando TIPOTRN"
        Sql = "CREATE " & mTableComplemento & " TABLE TIPOTRN ("
        Sql = Sql & "cadCodDetAssunto " & fTpDado(10, 10, CR_iSim, CR_iNao)
        Sql = Sql & "cadDenominacao " & fTpDado(10, 50, CR_iNao, CR_iNao)
        Sql = Sql & "cadReserva " & fTpDado(10, 20, CR_iNao, CR_iNao)
        Sql = Sql & "Constraint PK_TIPOTRN "
        Sql = Sql & "Primary Key(cadCodDetAssunto)"
        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If
        Pilha.Push(3)
        GoTo ExecutarInstrucao
    End If
    
Tiporn:
    '-----
    If Not fSeJaExisteColuna("TRN_CURSO", "crsFormaTreinamento") Then
        Processo = "Alterando TRN_CURSO"
        ' One ALTER adds all three columns, but only crsFormaTreinamento is tested, so a table
        ' that already has it gets none of the three. strInc, strAlt, strAP and strFP are filled
        ' by InicializaVariaveis; here strInc is used where a column is missing and strAlt where
        ' it exists.
        Sql = "ALTER TABLE TRN_CURSO" & strInc & strAP
        Sql = Sql & "crsFormaTreinamento " & fTpDado(10, 10, CR_iNao, 3)
        Sql = Sql & "crsMetodoTreinamento " & fTpDado(10, 10, CR_iNao, 3)
        Sql = Sql & "crsTipoTreinamento " & fTpDado(10, 10, CR_iNao, 4)
        Sql = Sql & strFP
        
        Pilha.Push(4)
        GoTo ExecutarInstrucao
    End If
    
TrnCrs:
    '-----
    If fSeJaExisteColuna("TRN_INSTRUTOR", "itrEndEMail") Then
        ' This step runs only when itrEndEMail already exists, and redefines it through strAlt
        ' rather than adding it; on a database without the column nothing is done.
        Processo = "Alterando TRN_INSTRUTOR"
        Sql = "ALTER TABLE TRN_INSTRUTOR" & strAlt & strAP
        Sql = Sql & "itrEndEMail " & fTpDado(10, 100, CR_iNao, 2)
        Sql = Sql & strFP
        
        Pilha.Push(5)
        GoTo ExecutarInstrucao
    End If
    
TrnInstr:
    '-----
    If fSeJaExisteColuna("TRN_INSTRUTOR", "itrEndInternet") Then
        Processo = "Alterando TRN_INSTRUTOR"
        Sql = "ALTER TABLE TRN_INSTRUTOR" & strAlt & strAP
        Sql = Sql & "itrEndInternet " & fTpDado(10, 100, CR_iNao, 2)
        Sql = Sql & strFP
        
        Pilha.Push(6)
        GoTo ExecutarInstrucao
    End If
    
TrnInstr1:
    '-----
    If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslTotalVagas") Then
        Processo = "Alterando RES_PROC_SELETIVO"
        Sql = "ALTER TABLE RES_PROC_SELETIVO" & strInc & strAP
        Sql = Sql & "pslTotalVagas " & fTpDado(CR_cNumeroIN, 0, CR_iNao, 4)
        Sql = Sql & strFP
        Sql = Sql
        Pilha.Push(7)
        GoTo ExecutarInstrucao
    End If
    
ResProSel:
    '-----
    If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaNotaConcurso") Then
        Processo = "Alterando PESSOA_CANDIDATO"
        Sql = "ALTER TABLE PESSOA_CANDIDATO" & strInc & strAP
        Sql = Sql & "pcaNotaConcurso " & fTpDado(CR_cNumeroFL, 0, CR_iNao, 4)
        Sql = Sql & strFP
        Sql = Sql
        Pilha.Push(8)
        GoTo ExecutarInstrucao
    End If
    
    ' Reached when the PESSOA_CANDIDATO check finds the column present; the jump passes over the
    ' TrataErro and ExecutarInstrucao blocks that sit between here and Setar_versao.
    GoTo Setar_versao

TrataErro:
    ' The message carries the error number and text, the current Processo and the statement last
    ' built in Sql.
    MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & Processo & vbNewLine & _
            Sql
    ' Yes resumes at the statement after the one that failed, so a failed Execute is skipped while
    ' the flow still pops Pilha and goes on to the next check. No returns the message and resumes
    ' at Inclusao_msg, which never passes through Setar_versao.
    If MsgBox6(MsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
    fSvcPack511 = MsgErro
    Resume Inclusao_msg
    
ExecutarInstrucao:
    ' Every statement goes to AtualizaPostgres before it runs on mHdlADO; an error from either
    ' call reaches TrataErro with Sql still holding that statement.
    AtualizaPostgres(Sql)
    mHdlADO.Execute(Sql)
    If mClasseBD = CR_cAccessDB Then
        Ini = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
        If Ini Then
            Fim = InStr(Sql, "(")
            ' Only CREATE statements on CR_cAccessDB get here; ALTER and DROP do not match. The
            ' slice runs from the end of the searched text up to the first "(", then is trimmed.
            Tabela = Trim(Mid(Sql, Ini + Len("CREATE " & mTableComplemento & " TABLE"), Fim - Ini - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(Tabela)
        End If
    End If
    Passo = Passo + 1
    ' Progress is Passo * 50: 50 after the first executed statement, 100 after the second, 150
    ' after the third. Ini is reused to hold the return value.
    Ini = oProg.CR_SetProgresso(Processo, Passo * PercPasso)
    DoEvents6()
    ' An empty stack means ExecutarInstrucao was entered without a step pushing a number; raising
    ' error 3 routes that case to TrataErro instead of letting Pop throw.
    If Pilha.Count = 0 Then
        Err.Raise(3)
    End If
    Select Case Pilha.Pop
        Case 1
            GoTo Formatrn
        Case 2
            GoTo Metodtec
        Case 3
            GoTo Tiporn
        Case 4
            GoTo TrnCrs
        Case 5
            GoTo TrnInstr
        Case 6
            GoTo TrnInstr1
        Case 7
            GoTo ResProSel
        Case 8
            GoTo Setar_versao
    End Select
    ' Reached only if the popped number matches no Case; every number pushed above has one.
    Exit Function
    
Setar_versao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    ' An empty return string marks success; every other exit path sets a message.
    fSvcPack511 = ""
Inclusao_msg:
    oProg.CR_Termina()
End Function

''' <summary>
''' Creates CES_LOTACAO_LOCAL if it is missing. This is the only step of this update, and it uses
''' the same stack and ExecutarInstrucao pattern as fSvcPack511.
''' </summary>
Public Function fSvcPack512() As String
    Dim Pilha As New Stack(Of Integer)
    On Error GoTo TrataErro
    Dim Sql As String = ""
    Dim Ini As Short
    Dim Fim As Short
    Dim Processo As String = ""
    Dim Tabela As String = ""
    Dim MsgErro As String = ""
    Dim Passo As Short
    Dim PercPasso As Double
    Dim strInc As String = ""
    Dim strAlt As String = ""
    Dim strAP As String = ""
    Dim strFP As String = ""
    
    With oProg
        .CR_iAtivaGlobal = CR_iNao
        .CR_iPermiteInterromper = CR_iNao
        .CR_iTituloJanela = "Atualização #512"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    ' PercPasso is 50, so the bar shows 50 at Verificação and still 50 after the CREATE (Passo 1 *
    ' 50); only Setar_versao moves it to 100.
    PercPasso = 50
    Passo = 0
    oProg.CR_SetProgresso("Verificação", PercPasso * 1)
    DoEvents6()
    
    If mClasseBD = CR_cOracleDB Then
        If gsTSDADOS = "" Or gsTSINDEX = "" Then
            Processo = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack512 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
    End If
    
    'inicializando variaveis
    InicializaVariaveis(strAlt, strInc, strAP, strFP)
    
    If Not fSeJaExisteTabela("CES_LOTACAO_LOCAL") Then
        Processo = "Criando CES_LOTACAO_LOCAL"
        Sql = "CREATE " & mTableComplemento & " TABLE CES_LOTACAO_LOCAL ("
        ' The four columns passed CR_iSim make up the composite primary key below, so a row is
        ' identified only by all four values together.
        Sql = Sql & "cllCodEmpresa " & fTpDado(10, 3, CR_iSim, CR_iNao)
        Sql = Sql & "cllNroFilial " & fTpDado(CR_cNumeroIN, 0, CR_iSim, CR_iNao)
        Sql = Sql & "cllCodLotacao " & fTpDado(10, 17, CR_iSim, CR_iNao)
        Sql = Sql & "cllCodCargo " & fTpDado(10, 8, CR_iSim, CR_iNao)
        Sql = Sql & "cllDescricaoLocal1 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal2 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal3 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal4 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal5 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal6 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal7 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal8 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "cllDescricaoLocal9 " & fTpDado(10, 250, CR_iNao, CR_iNao)
        Sql = Sql & "Constraint PK_CESLOTLOC "
        Sql = Sql & "Primary Key(cllCodEmpresa,cllNroFilial,cllCodLotacao,cllCodCargo)"

        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If
        Pilha.Push(1)
        GoTo ExecutarInstrucao
    End If
      
    GoTo Setar_versao

TrataErro:
    MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & Processo & vbNewLine & _
            Sql
    If MsgBox6(MsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
    fSvcPack512 = MsgErro
    Resume Inclusao_msg
    
ExecutarInstrucao:
    AtualizaPostgres(Sql)
    mHdlADO.Execute(Sql)
    If mClasseBD = CR_cAccessDB Then
        Ini = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
        If Ini Then
            Fim = InStr(Sql, "(")
            ' For the CES_LOTACAO_LOCAL statement, Ini is 1 because Sql starts with the searched
            ' text, and Fim is the position of the first "("; the slice between them is "
            ' CES_LOTACAO_LOCAL ", trimmed to the name passed to sSetPermiteStrNula.
            Tabela = Trim(Mid(Sql, Ini + Len("CREATE " & mTableComplemento & " TABLE"), Fim - Ini - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(Tabela)
        End If
    End If
    Passo = Passo + 1
    Ini = oProg.CR_SetProgresso(Processo, Passo * PercPasso)
    DoEvents6()
    If Pilha.Count = 0 Then
        Err.Raise(3)
    End If
    Select Case Pilha.Pop
        Case 1
            ' The single Case leads straight to Setar_versao.
            GoTo Setar_versao
    End Select
    Exit Function
    
Setar_versao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack512 = ""
Inclusao_msg:
    oProg.CR_Termina()
End Function

''' <summary>
''' Rebuilds LOTACAO_MDO so that lmoCodMaoObra joins its primary key, then adds lotVincProjeto to
''' LOTACAO and creates LOTACAO_TIME. The rebuild drops any old T_LOTACAO_MDO and creates it again,
''' then copies LOTACAO_MDO into it. It then drops LOTACAO_MDO, recreates it with the three-column
''' key and copies the rows back. T_LOTACAO_MDO is kept afterwards, so a later run that finds both
''' tables drops it and repeats the whole rebuild.
''' </summary>
Public Function fSvcPack513() As String
    Dim Pilha As New Stack(Of Integer)
    On Error GoTo TrataErro
    Dim Sql As String = ""
    Dim Ini As Short
    Dim Fim As Short
    Dim Processo As String = ""
    Dim Tabela As String = ""
    Dim MsgErro As String = ""
    Dim Passo As Short
    Dim PercPasso As Double
    Dim strInc As String = ""
    Dim strAlt As String = ""
    Dim strAP As String = ""
    Dim strFP As String = ""
    
    With oProg
        .CR_iAtivaGlobal = CR_iNao
        .CR_iPermiteInterromper = CR_iNao
        .CR_iTituloJanela = "Atualização #513"
        .CR_iTituloProcesso = "Atualizando tabelas..."
    End With
    
    ' Up to six statements, so each is worth 100 / 6, about 16.67. The bar opens at 16.67 and
    ' reaches 100 only when all six run, which needs a leftover T_LOTACAO_MDO to drop.
    PercPasso = 100 / 6
    Passo = 0
    oProg.CR_SetProgresso("Verificação", PercPasso * 1)
    DoEvents6()
    
    If mClasseBD = CR_cOracleDB Then
        If gsTSDADOS = "" Or gsTSINDEX = "" Then
            Processo = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If gfTSStatus = False Then
                fSvcPack513 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
    End If
    
    'inicializando variaveis
    InicializaVariaveis(strAlt, strInc, strAP, strFP)
    
    '------------------------------------------------------------------------------------
    '--alteração em lotação
    
    If fSeJaExisteTabela("T_LOTACAO_MDO") Then
        ' Without LOTACAO_MDO an earlier run stopped after dropping it, so T_LOTACAO_MDO holds the
        ' only copy of its rows: the table is created again and refilled from it.
        If Not fSeJaExisteTabela("LOTACAO_MDO") Then GoTo fazerfase2
        ' Otherwise a leftover T_LOTACAO_MDO is dropped first, so the copy of LOTACAO_MDO starts empty.
        Processo = "Removendo T_LOTACAO_MDO"
        Sql = "DROP TABLE T_LOTACAO_MDO"
        
        ' Pushing 1 returns to tabtemp1, where the table is now absent and is created fresh.
        Pilha.Push(1)
        GoTo ExecutarInstrucao
    End If
    
tabtemp1:
    ' T_LOTACAO_MDO can still exist here only when its DROP failed and the user chose to continue;
    ' the rebuild is then skipped and the run goes on at equalotac.
    If Not fSeJaExisteTabela("T_LOTACAO_MDO") Then
        Processo = "Criando tabela temporária para LOTACAO_MDO"
        Sql = "CREATE " & mTableComplemento & " TABLE T_LOTACAO_MDO ("
        Sql = Sql & "lmoCodEmpresa " & fTpDado(10, 3, CR_iSim, CR_iNao)
        Sql = Sql & "lmoCodLotacao " & fTpDado(10, 17, CR_iSim, CR_iNao)
        ' lmoCodMaoObra is outside this table's key, so the copy holds one row per lmoCodEmpresa
        ' and lmoCodLotacao pair; a second row with the same pair fails its INSERT in
        ' fConverteFase1LotMDO.
        Sql = Sql & "lmoCodMaoObra " & fTpDado(10, 2, CR_iNao, CR_iNao)
        Sql = Sql & " CONSTRAINT PK_T_LOTACAO_MDO"
        Sql = Sql & " PRIMARY KEY (lmoCodEmpresa,lmoCodLotacao)"

        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If

        Pilha.Push(2)
        GoTo ExecutarInstrucao
    Else
        GoTo equalotac
    End If
    
    'fobrando um aux
fazerfase1:
    ' Copies every LOTACAO_MDO row into the new T_LOTACAO_MDO. On failure, the message left in
    ' mMsgErro becomes the return value and LOTACAO_MDO is not dropped.
    If Not fConverteFase1LotMDO() Then
        fSvcPack513 = mMsgErro
        GoTo Inclusao_msg
    End If
    
    ' The DROP comes only after the copy succeeded, because T_LOTACAO_MDO then holds the only copy
    ' of the rows until fazerconv puts them back.
    Sql = "DROP TABLE LOTACAO_MDO"
    Pilha.Push(3)
    GoTo ExecutarInstrucao
    
    '------
    'refazendo tabela oficial
fazerfase2:
    Processo = "Criando nova tabela para LOTACAO_MDO"
    Sql = "CREATE " & mTableComplemento & " TABLE LOTACAO_MDO ("
    Sql = Sql & "lmoCodEmpresa " & fTpDado(10, 3, CR_iSim, CR_iNao)
    Sql = Sql & "lmoCodLotacao " & fTpDado(10, 17, CR_iSim, CR_iNao)
    ' All three columns are now passed CR_iSim and named in the key, so one lmoCodEmpresa and
    ' lmoCodLotacao pair may have several lmoCodMaoObra values.
    Sql = Sql & "lmoCodMaoObra " & fTpDado(10, 2, CR_iSim, CR_iNao)
    Sql = Sql & " CONSTRAINT PK_LOTACAO_MDO"
    Sql = Sql & " PRIMARY KEY (lmoCodEmpresa,lmoCodLotacao,lmoCodMaoObra)"

    If mClasseBD = CR_cOracleDB Then
        Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
        Sql = Sql & ") TABLESPACE " & gsTSDADOS
    Else
        Sql = Sql & ")"
    End If

    Pilha.Push(4)
    GoTo ExecutarInstrucao
    
fazerconv:
    ' Copies the rows back from T_LOTACAO_MDO. A failure returns mMsgErro and stops before
    ' equalotac, leaving the new LOTACAO_MDO with whatever rows were already inserted.
    If Not fConverteFase2LotMDO() Then
        fSvcPack513 = mMsgErro
        GoTo Inclusao_msg
    End If
    
equalotac:
    ' Reached after the rebuild or directly from tabtemp1; lotVincProjeto is added only when
    ' LOTACAO lacks it.
    If Not fSeJaExisteColuna("LOTACAO", "lotVincProjeto") Then
        Processo = "Alterando LOTACAO"
        Sql = "ALTER TABLE LOTACAO" & strInc & strAP
        Sql = Sql & "lotVincProjeto " & fTpDado(CR_cNumeroIN, 0, CR_iNao, 4)
        Sql = Sql & strFP
        
        Pilha.Push(5)
        GoTo ExecutarInstrucao
    End If
    
lottime:
    ' All three columns are in the key, so one ltmCodEmpresa and ltmCodLotacao pair can be tied to
    ' several ltmCodTime values.
    If Not fSeJaExisteTabela("LOTACAO_TIME") Then
        Processo = "Criando tabela temporária para LOTACAO_TIME"
        Sql = "CREATE " & mTableComplemento & " TABLE LOTACAO_TIME ("
        Sql = Sql & "ltmCodEmpresa " & fTpDado(10, 3, CR_iSim, CR_iNao)
        Sql = Sql & "ltmCodLotacao " & fTpDado(10, 17, CR_iSim, CR_iNao)
        Sql = Sql & "ltmCodTime " & fTpDado(10, 17, CR_iSim, CR_iNao)
        Sql = Sql & " CONSTRAINT PK_LOTACAO_TIME"
        Sql = Sql & " PRIMARY KEY (ltmCodEmpresa,ltmCodLotacao,ltmCodTime)"

        If mClasseBD = CR_cOracleDB Then
            Sql = Sql & " USING INDEX TABLESPACE " & gsTSINDEX
            Sql = Sql & ") TABLESPACE " & gsTSDADOS
        Else
            Sql = Sql & ")"
        End If

        Pilha.Push(6)
        GoTo ExecutarInstrucao
        
    End If
   
    GoTo Setar_versao

TrataErro:
    MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & Processo & vbNewLine & _
            Sql
    If MsgBox6(MsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
    fSvcPack513 = MsgErro
    Resume Inclusao_msg
    
ExecutarInstrucao:
    AtualizaPostgres(Sql)
    mHdlADO.Execute(Sql)
    If mClasseBD = CR_cAccessDB Then
        Ini = InStr(Sql, "CREATE " & mTableComplemento & " TABLE")
        If Ini Then
            Fim = InStr(Sql, "(")
            Tabela = Trim(Mid(Sql, Ini + Len("CREATE " & mTableComplemento & " TABLE"), Fim - Ini - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(Tabela)
        End If
    End If
    Passo = Passo + 1
    Ini = oProg.CR_SetProgresso(Processo, Passo * PercPasso)
    DoEvents6()
    If Pilha.Count = 0 Then
        Err.Raise(3)
    End If
    ' Case 3 continues at fazerfase2 and Case 4 at fazerconv, so each copy routine runs between
    ' the statements whose tables it reads and writes.
    Select Case Pilha.Pop
        Case 1
            GoTo tabtemp1
        Case 2
            GoTo fazerfase1
        Case 3
            GoTo fazerfase2
        Case 4
            GoTo fazerconv
        Case 5
            GoTo lottime
        Case 6
            GoTo Setar_versao
    End Select
    Exit Function
    
Setar_versao:
    oProg.CR_SetProgresso("Setando Versão", 100)
    fSvcPack513 = ""
Inclusao_msg:
    oProg.CR_Termina()
End Function

''' <summary>
''' Copies every row of T_LOTACAO_MDO into LOTACAO_MDO, one INSERT per row, and returns True when
''' the loop ends. An error the user refuses to continue past returns False and leaves its text in
''' mMsgErro for fSvcPack513.
''' </summary>
Public Function fConverteFase2LotMDO() As Boolean

    On Error GoTo TrataErro

    Dim rs As ADODB.Recordset
    Dim Comando As String = "SELECT * FROM T_LOTACAO_MDO"
    Dim Processo As String = ""
    Dim MsgErro As String = ""

    ' The recordset is read forward once with MoveNext until EOF; an empty table skips the loop
    ' and still returns True.
    rs = mHdlADO.Execute(Comando, , 0)
    
    Do While rs.EOF = False
        ' VALUES has no column list, so the three values must follow the column order
        ' lmoCodEmpresa, lmoCodLotacao, lmoCodMaoObra that both CREATE statements define.
        Comando = "INSERT INTO LOTACAO_MDO VALUES("
        ' Appending "" turns a Null field into an empty string, and Replace doubles each
        ' apostrophe, so a value A'B is written as 'A''B'.
        Comando = Comando & "'" & Replace(rs.Fields("lmoCodEmpresa").Value & "", "'", "''")
        Comando = Comando & "','" & Replace(rs.Fields("lmoCodLotacao").Value & "", "'", "''")
        Comando = Comando & "','" & Replace(rs.Fields("lmoCodMaoObra").Value & "", "'", "''") & "')"
        mHdlADO.Execute(Comando)
        
        rs.MoveNext()
        DoEvents6()
    Loop
    
    fConverteFase2LotMDO = True
TerminarDlt:
    ' rs is released on both the success path and the refused-error path, since TrataErro resumes
    ' at TerminarDlt.
    rs = Nothing
    Exit Function
TrataErro:
    MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & Processo & vbNewLine & _
            Comando
    ' Yes resumes after the failing line, so a rejected INSERT skips only that row and the copy
    ' carries on.
    If MsgBox6(MsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
    fConverteFase2LotMDO = False
    ' mMsgErro is how fSvcPack513 receives the text, since this function returns only a Boolean.
    mMsgErro = MsgErro
    Resume TerminarDlt
End Function

''' <summary>
''' Works like fConverteFase2LotMDO in the other direction, copying every LOTACAO_MDO row into
''' T_LOTACAO_MDO with the same quoting, return value and mMsgErro handling.
''' </summary>
Public Function fConverteFase1LotMDO() As Boolean

    On Error GoTo TrataErro

    Dim rs As ADODB.Recordset
    Dim Comando As String = "SELECT * FROM LOTACAO_MDO"
    Dim Processo As String = ""
    Dim MsgErro As String = ""

    rs = mHdlADO.Execute(Comando, , 0)
    
    Do While rs.EOF = False
        ' Column order matters here as well: T_LOTACAO_MDO is created with the same three columns
        ' in the same order.
        Comando = "INSERT INTO T_LOTACAO_MDO VALUES("
        Comando = Comando & "'" & Replace(rs.Fields("lmoCodEmpresa").Value & "", "'", "''")
        Comando = Comando & "','" & Replace(rs.Fields("lmoCodLotacao").Value & "", "'", "''")
        Comando = Comando & "','" & Replace(rs.Fields("lmoCodMaoObra").Value & "", "'", "''") & "')"
        mHdlADO.Execute(Comando)
        
        rs.MoveNext()
        DoEvents6()
    Loop
    
    fConverteFase1LotMDO = True
TerminarDlt:
    rs = Nothing
    Exit Function
TrataErro:
    MsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
            "Processo: " & Processo & vbNewLine & _
            Comando
    If MsgBox6(MsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
    fConverteFase1LotMDO = False
    mMsgErro = MsgErro
    Resume TerminarDlt
End Function
End Module
