' Applies three numbered database schema updates, each to whichever engine the module-level
' mClasseBD selects. Each function sets up the shared oProg progress window and, for class 1, asks
' for tablespace names when either global is empty. It then builds engine-specific DDL and runs it
' through mHdlADO, either directly or via Executa. GoSub is imitated with a local Stack(Of
' Integer): a step pushes a code, jumps to a shared execution or return label, and that label pops
' the code to choose the next step. Each function returns an empty string on success, or the error
' text when the user stops after a failure.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' Database classes compared with mClasseBD (the code below shows which class each branch serves).
    Private Const cAccess As Short = 0
    ''' <summary>
    ''' This value is 1, and the tablespace checks in each function compare mClasseBD with the
    ''' literal 1, so those prompts and the TABLESPACE clauses serve this same class.
    ''' </summary>
    Private Const cOracle9i As Short = 1
    Private Const cSQLServer As Short = 2
    Private Const cPostgres As Short = 3
    Private Const cSybase As Short = 4

    ''' <summary>
    ''' Widens movim_lote.mvlcodlote to 50 characters by dropping the primary key, altering the
    ''' column and re-adding the six-column key. Access chains codes 1→2→3, Oracle9i and Sybase
    ''' chain 4→5→6, and SQL Server chains 7→8→9. Postgres sends one batch under code 10, and any
    ''' other class reaches AtuVer with no changes.
    ''' </summary>
    Function fSvcPack724() As String
        ' Holds at most one code at a time here. Each block pushes the label ExecSQL must jump to
        ' after the statement runs.
        Dim mPilhaGoSub As New Stack(Of Integer)
        On Error GoTo LerErro
        Dim mSP As String
        Dim mCont As Short
        Dim mCont2 As Short
        Dim mS As String
        
        mSP = ""
        
        Dim mTitulo As String
        Dim mTextoErro As String
        
        mTitulo = ""
        mS = ""
        mTextoErro = ""
        
        'Inicia Variáveis Progressão
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 724"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        
        Dim mpIncremento As Double
        Dim mpVlrCorrente As Short
            
        ' Ten steps of 10%. The first call shows 10, and each execution then shows mpVlrCorrente *
        ' 10, for example 30 after the second statement.
        mpIncremento = 100 / 10
        mpVlrCorrente = 0
        
        oProg.CR_SetProgresso("Verificação", mpIncremento * 1)
        DoEvents6()
        
        ' Runs only for class 1 with a missing data or index tablespace name. The form is shown
        ' modally, and if gfTSStatus is still False the progress window is closed and a message is
        ' returned instead of "".
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            'Tablespace
            mTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            
            If Not gfTSStatus Then
                fSvcPack724 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        
        Dim mNomeTabela As String
        Dim mNomeCampo As String
        Dim mTamanhoCampo As Integer
        Dim mNomeIndex As String
        Dim mNomeFieldsIndex As String
        
        mNomeTabela = "movim_lote"
        mNomeCampo = "mvlcodlote"
        mTamanhoCampo = 50
        ' Access uses its own constraint name, while the other engines share pk_movim_lote.
        If mClasseBD = cAccess Then
            mNomeIndex = "mvl1Idx"
        Else
            mNomeIndex = "pk_movim_lote"
        End If
        mNomeFieldsIndex = "mvlcodempresa, mvldatacompetencia, mvltipofolha, mvltipofolhasecund, mvldtinicvigencia, mvlcodlote"
        
        ' A missing table is not an error: control jumps to AtuVer and the function returns "".
        If (fSeJaExisteTabela(mNomeTabela)) Then
            
            Select Case mClasseBD
                
                Case cAccess
                
                    mTitulo = "Alterando " & mNomeTabela
                    
                    mSP = "ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex
                    ' Code 1 makes ExecSQL continue with AlterTamCampo once the drop has run.
                    mPilhaGoSub.Push(1)
                    GoTo ExecSQL
                    
                Case Else
                    GoTo SolNomeTab
                    
            End Select
            
        Else
            GoTo AtuVer
        End If
        
AlterTamCampo:
        ' Access form of the widening, which keeps NOT NULL so the column can be part of the
        ' primary key re-added next under code 2.
        mSP = "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  varchar(" & _
                mTamanhoCampo & ") NOT NULL"
        mPilhaGoSub.Push(2)
        GoTo ExecSQL
        
HabilitaIndice:
        mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
            mNomeFieldsIndex & ")"
        mPilhaGoSub.Push(3)
        GoTo ExecSQL
        
' Reached only for non-Access classes. Oracle9i and Sybase drop the key without naming it, and
' every other class falls through to the SQL Server dispatch.
SolNomeTab:
        Select Case mClasseBD
            
            Case cOracle9i, cSybase
                
                mTitulo = "Alterando " & mNomeTabela
                mSP = "ALTER TABLE " & mNomeTabela & " DROP PRIMARY KEY"
                mPilhaGoSub.Push(4)
                GoTo ExecSQL
            
            Case Else
                GoTo SQLServer
                
        End Select
                
SolAlterTamCampo:
        ' MODIFY syntax for Oracle9i and Sybase, with no NULL clause, after which code 5 leads to
        ' re-adding the key.
        mSP = "ALTER TABLE " & mNomeTabela & " MODIFY  " & mNomeCampo & "  varchar(" _
                & mTamanhoCampo & ");"
        mPilhaGoSub.Push(5)
        GoTo ExecSQL
                
SolHabilitaIndice:
        mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                mNomeFieldsIndex & ");"
        mPilhaGoSub.Push(6)
        GoTo ExecSQL
        
SQLServer:
        Select Case mClasseBD
            
            Case cSQLServer
                
                mTitulo = "Alterando " & mNomeTabela
                ' The drop is guarded by a sysindexes lookup on the constraint name, so SQL Server
                ' skips it instead of failing when the constraint is absent.
                mSP = "IF EXISTS (SELECT name FROM sysindexes WHERE Name = '" & mNomeIndex & "') ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex & " ;"
                mPilhaGoSub.Push(7)
                GoTo ExecSQL
                
            Case Else
                GoTo Postgres
                
        End Select
        
SQLAlterTamCampo:
        ' Appends to the text still in mSP rather than replacing it, so this execution re-sends
        ' the guarded drop plus the alter. Under code 9 the third execution sends drop, alter and
        ' add together, and the guard makes the repeated drops harmless once the constraint is
        ' gone.
        mSP = mSP & "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  varchar(" & _
                mTamanhoCampo & ") NOT NULL;"
        mPilhaGoSub.Push(8)
        GoTo ExecSQL
        
SQLHabilitaIndice:
        mSP = mSP & "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                mNomeFieldsIndex & ");"
        mPilhaGoSub.Push(9)
        GoTo ExecSQL
        
' Postgres sends drop, type change, SET NOT NULL and re-add in one string, so the progress bar
' advances only once for it.
Postgres:
        Select Case mClasseBD
        
            Case cPostgres
        
                mTitulo = "Alterando " & mNomeTabela
                mSP = "ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex & " ; "
                mSP = mSP & "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  TYPE character varying(" & _
                        mTamanhoCampo & "); "
                mSP = mSP & "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  SET NOT NULL; "
                mSP = mSP & "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                    mNomeFieldsIndex & ")"
                ' Only this branch reaches the GoTo ExecSQL after End Select, because the Case
                ' Else branch leaves for AtuVer first.
                mPilhaGoSub.Push(10)
                
            Case Else
                GoTo AtuVer
                
        End Select
        
        GoTo ExecSQL

' Common exit for success and for a missing table. This function writes no control row before
' returning "".
AtuVer:
        'Atualiza versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        
        fSvcPack724 = ""

Termina:
        oProg.CR_Termina()
        Exit Function

' Builds a message from the error number, description, current step title and the SQL in mSP, so
' the user can see which statement failed.
LerErro:
        'Monta o texto do erro
        mTextoErro = _
            "(" & Err.Number & ")-" & Err.Description & _
            vbNewLine & _
            "Processo: " & mTitulo & vbNewLine & _
            mSP
        'Pergunta se continua ou aborta a execução da procedure corrente
        'Caso Yes, não pára a atualização e continua, No, pára tudo abandona!
        If MsgBox6(mTextoErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' With Yes, execution continues at the statement after the failing one. A failed
            ' Execute in ExecSQL still reaches the progress update and the stack pop, so the chain
            ' moves on to its next step.
            Resume Next
        End If
        ' With No, the error text becomes the result, and Resume Termina closes the progress
        ' window.
        fSvcPack724 = mTextoErro
        
        Resume Termina
        
ExecSQL:
        
        'Atualiza somente se não exitir tabela, por isso controla a erro!
        AtualizaPostgres(mSP)
        ' AtualizaPostgres receives the statement just before it is run on the shared ADO
        ' connection.
        mHdlADO.Execute(mSP)
        
        ' Access only: when the statement is a CREATE TABLE, the table name between the keyword
        ' phrase and the first "(" is trimmed and passed to sSetPermiteStrNula. No statement in
        ' this function is a CREATE, so this branch never matches here.
        If mClasseBD = cAccess Then
            mCont = InStr(mSP, "CREATE " & mTableComplemento & " TABLE")
            If mCont Then
                mCont2 = InStr(mSP, "(")
                mS = Trim(Mid(mSP, mCont + Len("CREATE " & mTableComplemento & " TABLE"), mCont2 - mCont - Len("CREATE " & mTableComplemento & " TABLE")))
                
                sSetPermiteStrNula(mS)
                
            End If
        End If
        
        'Atualiza página de progressão
        mpVlrCorrente = mpVlrCorrente + 1
        ' mCont is reused to hold the return value of CR_SetProgresso, and its earlier InStr
        ' meaning is no longer needed.
        mCont = oProg.CR_SetProgresso(mTitulo, mpVlrCorrente * mpIncremento)
        DoEvents6()
        
        ' An empty stack would mean a jump to ExecSQL with no return code. Raising error 3 (Return
        ' without GoSub) routes that case to LerErro.
        If mPilhaGoSub.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes 3, 6, 9 and 10 end their engine's chain at AtuVer. The others advance to the next
        ' statement of the same engine.
        Select Case mPilhaGoSub.Pop()
            Case 1
                GoTo AlterTamCampo
            Case 2
                GoTo HabilitaIndice
            Case 3
                GoTo AtuVer
            Case 4
                GoTo SolAlterTamCampo
            Case 5
                GoTo SolHabilitaIndice
            Case 6
                GoTo AtuVer
            Case 7
                GoTo SQLAlterTamCampo
            Case 8
                GoTo SQLHabilitaIndice
            Case 9
                GoTo AtuVer
            Case 10
                GoTo AtuVer
        End Select

    End Function
    
    ''' <summary>
    ''' Widens CodCompetencia to 30 characters in nine tables, each with its own key name and key
    ''' column list. Each table block sets the shared variables, pushes its sequence number 1–9 and
    ''' jumps to AltTabCodCompetencia, which runs the DDL through Executa and goes to RetornaGoSub.
    ''' RetornaGoSub then jumps to the next block, and code 9 leads to AtuVer, which records service
    ''' 842 in SIS_CONTROLE_SERVICO.
    ''' </summary>
    Function fSvcPack842() As String
        Dim mPilhaGoSub As New Stack(Of Integer)
        On Error GoTo LerErro
        Dim mSP As String
        Dim mS As String
        
        mSP = ""
        mS = ""
        
        Dim mTitulo As String
        Dim mTextoErro As String
        
        mTitulo = ""
        mTextoErro = ""
        
        'Inicia Variáveis Progressão
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 842"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        
        Dim mpIncremento As Double
        Dim mpVlrCorrente As Short
            
        ' About 11.11% per step, for nine steps.
        mpIncremento = 100 / 9
        mpVlrCorrente = 0
        
        oProg.CR_SetProgresso("Verificação", mpIncremento * 1)
        DoEvents6()
        
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            'Tablespace
            mTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            
            If Not gfTSStatus Then
                fSvcPack842 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        
        Dim mNomeTabela As String
        Dim mNomeCampo As String
        Dim mTamanhoCampo As Integer
        Dim mNomeIndex As String
        Dim mNomeFieldsIndex As String
        
        Dim mRS As ADODB.Recordset
        
' First of nine blocks that fill mNomeTabela, mNomeCampo, mTamanhoCampo, mNomeIndex and
' mNomeFieldsIndex before AltTabCodCompetencia reads them. The order of blocks is fixed by the
' codes handled in RetornaGoSub.
CompetAv:
        mNomeTabela = "ADC_COMPETENCIA"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkcavIdx"
        Else
            mNomeIndex = "PK_COMPETAV"
        End If
        mNomeFieldsIndex = "CodCompetencia"
        mPilhaGoSub.Push(1)
        GoTo AltTabCodCompetencia
        
CompetItemAv:
        mNomeTabela = "ADC_COMPETENCIA_ITEM"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkciavIdx"
        Else
            mNomeIndex = "PK_COMPETIAV"
        End If
        mNomeFieldsIndex = "CodCompetencia, CodItem"
        mPilhaGoSub.Push(2)
        GoTo AltTabCodCompetencia
        
FichaTab:
        mNomeTabela = "ADC_FICHA_TAB"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbIdx"
        Else
            mNomeIndex = "PK_ADCTAB"
        End If
        mNomeFieldsIndex = "Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, CodAvaliado, CodAvaliador, TipoAvaliador"
        mPilhaGoSub.Push(3)
        GoTo AltTabCodCompetencia
        
FichaTabComplem:
        mNomeTabela = "ADC_FICHA_TAB_COMPLEM"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_ADCTABC"
        End If
        mNomeFieldsIndex = "Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, CodAvaliado, CodAvaliador, TipoAvaliador, TipoComplemento, NroSequencial"
        mPilhaGoSub.Push(4)
        GoTo AltTabCodCompetencia
        
ParamDet:
        mNomeTabela = "ADC_PARAM_DET"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            ' On Access this block and every later one reuse the constraint name pkadtbcIdx from
            ' FichaTabComplem.
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_ADCPDET"
        End If
        mNomeFieldsIndex = "CodEmpresa, Edicao, ChvIdentificacao, CodCompetencia, CodItemCompet, TipoAvaliacao"
        mPilhaGoSub.Push(5)
        GoTo AltTabCodCompetencia
        
ResumoDet:
        mNomeTabela = "ADC_RESUMO_DETALHE"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_ADC_RESUMO_DET"
            ' Chooses between two possible key names: if PK_ADC_RESUMO_DET does not exist on the
            ' table, the longer name is used for both the drop and the re-add.
            If Not fSeJaExisteConstraint(mNomeTabela, mNomeIndex) Then
                mNomeIndex = "PK_ADC_RESUMO_DETALHE"
            End If
        End If
        mNomeFieldsIndex = "NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia"
        mPilhaGoSub.Push(6)
        GoTo AltTabCodCompetencia
        
ResumoDetItem:
        mNomeTabela = "ADC_RESUMO_DETALHE_ITEM"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_ADC_RES_DET_ITEM"
            If Not fSeJaExisteConstraint(mNomeTabela, mNomeIndex) Then
                mNomeIndex = "PK_ADC_RESUMO_DETALHE_ITEM"
            End If
        End If
        mNomeFieldsIndex = "NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia, CodItemCompet"
        mPilhaGoSub.Push(7)
        GoTo AltTabCodCompetencia
        
ResumoDetItemAval:
        mNomeTabela = "ADC_RESUMO_DETALHE_ITEM_AVAL"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_ADC_RES_DET_ITEM_AVAL"
            If Not fSeJaExisteConstraint(mNomeTabela, mNomeIndex) Then
                mNomeIndex = "PK_ADC_RESUMO_DET_ITEM_AVAL"
            End If
        End If
        mNomeFieldsIndex = "NroEstacao, Edicao, ChvAgrup, CodPessoa, TipoFicha, CodCompetencia, CodItemCompet, CodAvaliador"
        mPilhaGoSub.Push(8)
        GoTo AltTabCodCompetencia
        
WebCompItemAv:
        mNomeTabela = "WEB_ADC_COMPETENCIA_ITEM"
        mNomeCampo = "CodCompetencia"
        mTamanhoCampo = 30
        If mClasseBD = cAccess Then
            mNomeIndex = "pkadtbcIdx"
        Else
            mNomeIndex = "PK_WCOMPIAV"
        End If
        mNomeFieldsIndex = "CodCompetencia, CodItem"
        mPilhaGoSub.Push(9)
        GoTo AltTabCodCompetencia
        
AltTabCodCompetencia:
        
        ' When the table does not exist, no DDL runs and the chain continues at RetornaGoSub with
        ' the next table.
        If (fSeJaExisteTabela(mNomeTabela)) Then
            
            Select Case mClasseBD
                
                Case cAccess
                
                    mTitulo = "Alterando " & mNomeTabela
                    
                    ' Access always runs the three steps, with no check of the current column
                    ' width.
                    mSP = "ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    mSP = "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  varchar(" & _
                            mTamanhoCampo & ") NOT NULL"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                            mNomeFieldsIndex & ")"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    
                Case cOracle9i
                    
                    ' Oracle9i reads the column's current data_length and changes the table only
                    ' when it is 8. A second run after widening to 30 therefore finds nothing to
                    ' do.
                    mSP = "SELECT data_length AS MaxLen "
                    mSP = mSP & " FROM dba_tab_columns WHERE "
                    mSP = mSP & " table_name = '" & mNomeTabela & "' "
                    mSP = mSP & " AND UPPER(column_name) = 'CODCOMPETENCIA'"
                    mRS = mHdlADO.Execute(mSP, , 0)
                    
                    If Not mRS.EOF Then
                        If mRS.Fields("MaxLen").Value = 8 Then
                            ' The key is dropped only if USER_CONSTRAINTS lists a primary key
                            ' ('P') for the table, so a table without one goes straight to MODIFY.
                            mSP = "SELECT * FROM USER_CONSTRAINTS WHERE TABLE_NAME = '" & mNomeTabela & "'"
                            mSP = mSP & "And constraint_type = 'P'"
                            sFechaRecordset769(mRS)
                            mRS = mHdlADO.Execute(mSP, , 0)
                            
                            If Not mRS.EOF Then
                                mTitulo = "Alterando " & mNomeTabela
                                mSP = "ALTER TABLE " & mNomeTabela & " DROP PRIMARY KEY"
                                Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            End If
                            
                            mSP = "ALTER TABLE " & mNomeTabela & " MODIFY  " & mNomeCampo & "  varchar(" & _
                                    mTamanhoCampo & ");"
                            Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                                    mNomeFieldsIndex & ");"
                            Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            
                        End If
                    End If
                    sFechaRecordset769(mRS)
                    
                Case cSybase
                    
                    mTitulo = "Alterando " & mNomeTabela
                    ' Sybase always runs the drop, the parenthesised ALTER form and the re-add,
                    ' with no width check.
                    mSP = "ALTER TABLE " & mNomeTabela & " DROP PRIMARY KEY"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    mSP = "ALTER TABLE " & mNomeTabela & " ALTER  (" & mNomeCampo & "  varchar(" & _
                            mTamanhoCampo & "));"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                            mNomeFieldsIndex & ");"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    
                Case cSQLServer
                    
                    ' SQL Server reads max_length from sys.columns for the table resolved by
                    ' OBJECT_ID, and, as on Oracle9i, alters only when the value is 8.
                    mSP = "SELECT C.max_length MaxLen"
                    mSP = mSP & " FROM sys.columns C WHERE"
                    mSP = mSP & " C.object_id = OBJECT_ID('" & mNomeTabela & "') And C.name = 'CodCompetencia'"
                    mRS = mHdlADO.Execute(mSP, , 0)
                    
                    If Not mRS.EOF Then
                        If mRS.Fields("MaxLen").Value = 8 Then
                            mTitulo = "Alterando " & mNomeTabela
                            mSP = "IF EXISTS (SELECT name FROM sysindexes WHERE Name = '" & mNomeIndex & "') ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex & " ;"
                            Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            mSP = "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  varchar(" & _
                                    mTamanhoCampo & ") NOT NULL;"
                            Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            mSP = "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                                    mNomeFieldsIndex & ");"
                            Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                            
                        End If
                    End If
                    sFechaRecordset769(mRS)
                    
                Case cPostgres
        
                    ' Postgres runs drop, type change, SET NOT NULL and re-add as one Executa
                    ' call, unconditionally.
                    mTitulo = "Alterando " & mNomeTabela
                    mSP = "ALTER TABLE " & mNomeTabela & " DROP CONSTRAINT  " & mNomeIndex & " ; "
                    mSP = mSP & "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  TYPE character varying(" & _
                            mTamanhoCampo & "); "
                    mSP = mSP & "ALTER TABLE " & mNomeTabela & " ALTER COLUMN  " & mNomeCampo & "  SET NOT NULL; "
                    mSP = mSP & "ALTER TABLE " & mNomeTabela & " ADD CONSTRAINT  " & mNomeIndex & "  PRIMARY KEY(" & _
                        mNomeFieldsIndex & ")"
                    Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
                    
            End Select
            
        End If
        
        ' Every table block, altered or skipped, returns through the dispatch at RetornaGoSub.
        GoTo RetornaGoSub
        
AtuVer:
        'Atualiza versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        
        ' Deleting any earlier row for version '7770' and service 842 before inserting keeps a
        ' single control row when the update is run again.
        mSP = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 842"
        Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
        
        ' The INSERT names no columns, so it depends on the table's column order matching the
        ' version, service number and date shown.
        mSP = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSP = mSP & " VALUES "
        mSP = mSP & "("
        mSP = mSP & "'7770'"                                                                                'Cod_versao
        mSP = mSP & ",842"                                                                                  'NroServico
        ' Today's date is formatted as dd/mm/yyyy and then converted by oLib for the current
        ' database class.
        mSP = mSP & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")      'Data_atualiz
        mSP = mSP & ")"
        Executa(mSP, mS, mpVlrCorrente, mTitulo, mpIncremento, 100)
        
        fSvcPack842 = ""

Termina:
        oProg.CR_Termina()
        Exit Function

LerErro:
        'Monta o texto do erro
        mTextoErro = _
            "(" & Err.Number & ")-" & Err.Description & _
            vbNewLine & _
            "Processo: " & mTitulo & vbNewLine & _
            mSP
        'Pergunta se continua ou aborta a execução da procedure corrente
        'Caso Yes, não pára a atualização e continua, No, pára tudo abandona!
        If MsgBox6(mTextoErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' With Yes, a failing statement inside AltTabCodCompetencia is skipped and the next
            ' DDL for the same table still runs.
            Resume Next
        End If
        fSvcPack842 = mTextoErro
        
        Resume Termina
        
RetornaGoSub:
        ' Error 3 here catches a return with no pushed code, in the same way as in fSvcPack724.
        If mPilhaGoSub.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code n leads to table block n+1, and code 9 leads to the version step.
        Select Case mPilhaGoSub.Pop()
            Case 1
                GoTo CompetItemAv
            Case 2
                GoTo FichaTab
            Case 3
                GoTo FichaTabComplem
            Case 4
                GoTo ParamDet
            Case 5
                GoTo ResumoDet
            Case 6
                GoTo ResumoDetItem
            Case 7
                GoTo ResumoDetItemAval
            Case 8
                GoTo WebCompItemAv
            Case 9
                GoTo AtuVer
        End Select
        
    End Function
    
    ''' <summary>
    ''' Creates the table CPA_SALVA_FILTROS when it is missing, then finishes at AtuVer. Because
    ''' there is at most one statement, the progress step is the full 100%.
    ''' </summary>
    Function fSvcPack725() As String
        Dim mPilhaGoSub As New Stack(Of Integer)
        On Error GoTo LerErro
        
        Dim mSP As String
        Dim mCont As Short
        Dim mCont2 As Short
        Dim mS As String
        
        mSP = ""
        
        Dim mTitulo As String
        Dim mTextoErro As String
        
        mTitulo = ""
        mS = ""
        mTextoErro = ""
        
        'Inicia Variáveis Progressão
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 725"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        
        Dim mpIncremento As Double
        Dim mpVlrCorrente As Short
            
        ' A single step, so the initial "Verificação" call already shows 100.
        mpIncremento = 100
        mpVlrCorrente = 0
        
        oProg.CR_SetProgresso("Verificação", mpIncremento * 1)
        DoEvents6()
        
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            'Tablespace
            mTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            
            If Not gfTSStatus Then
                fSvcPack725 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        
        Dim mInc As String
        Dim mAlt As String
        Dim mAP As String
        Dim mFP As String
        
        mInc = ""
        mAlt = ""
        mAP = ""
        mFP = ""
        
        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)
                
        ' When the table already exists, nothing runs and control drops straight through to
        ' AtuVer.
        If Not fSeJaExisteTabela("CPA_SALVA_FILTROS") Then
            mTitulo = "Criando CPA_SALVA_FILTROS"
            mSP = "CREATE " & mTableComplemento & " TABLE CPA_SALVA_FILTROS ("
            ' No comma is written between column definitions, so the text fTpDado returns has to
            ' carry the separator before the next column name.
            mSP = mSP & "csfNomeTela " & fTpDado(10, 50, True, 0)
            mSP = mSP & "csfCodConsulta " & fTpDado(10, 8, True, 0)
            mSP = mSP & "csfNomeConsulta " & fTpDado(10, 100, False, 0)
            mSP = mSP & "csfCampoFiltro " & fTpDado(10, 100, True, 0)
            mSP = mSP & "csfCampoIndex " & fTpDado(4, 0, True, 0)
            mSP = mSP & "csfConteudoFiltro " & fTpDado(10, 250, False, 0)
            mSP = mSP & " CONSTRAINT PK_SALVA_FILTROS"
            mSP = mSP & " PRIMARY KEY (csfNomeTela, csfCodConsulta, csfCampoFiltro, csfCampoIndex)"
            ' For class 1, the key index goes to gsTSINDEX and the table to gsTSDADOS, which is
            ' why the earlier prompt requires both names.
            If (mClasseBD = 1) Then
                mSP = mSP & " USING INDEX TABLESPACE " & gsTSINDEX
                mSP = mSP & ") TABLESPACE " & gsTSDADOS
            Else
                mSP = mSP & ")"
            End If
            ' Code 1 sends ExecSQL back to AtuVer after the CREATE has run.
            mPilhaGoSub.Push(1)
            GoTo ExecSQL
        End If
        
        
' Reached either after the CREATE or when the table already exists. No version row is written
' before returning "".
AtuVer:
        'Atualiza versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        
        fSvcPack725 = ""
        
Termina:
        oProg.CR_Termina()
        Exit Function

LerErro:
        'Monta o texto do erro
        mTextoErro = _
            "(" & Err.Number & ")-" & Err.Description & _
            vbNewLine & _
            "Processo: " & mTitulo & vbNewLine & _
            mSP
        'Pergunta se continua ou aborta a execução da procedure corrente
        'Caso Yes, não pára a atualização e continua, No, pára tudo abandona!
        If MsgBox6(mTextoErro + "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' With Yes, a failed CREATE still passes through the Access handling and the stack
            ' pop, and so reaches AtuVer.
            Resume Next
        End If
        fSvcPack725 = mTextoErro
        
        Resume Termina
        
        'Em caso de execução SQL
ExecSQL:
                
        'Atualiza somente se não exitir tabela, por isso controla a erro!
        AtualizaPostgres(mSP)
        ' The statement runs on the shared connection after AtualizaPostgres has been called with
        ' it.
        mHdlADO.Execute(mSP)
        
        ' Here the Access branch does apply. mCont finds the "CREATE … TABLE" phrase at position
        ' 1, and mCont2 is the first "(". Mid takes the text between them, " CPA_SALVA_FILTROS ",
        ' and Trim leaves the table name passed to sSetPermiteStrNula.
        If mClasseBD = cAccess Then
            mCont = InStr(mSP, "CREATE " & mTableComplemento & " TABLE")
            If mCont Then
                mCont2 = InStr(mSP, "(")
                mS = Trim(Mid(mSP, mCont + Len("CREATE " & mTableComplemento & " TABLE"), mCont2 - mCont - Len("CREATE " & mTableComplemento & " TABLE")))
                
                sSetPermiteStrNula(mS)
                
            End If
        End If
        
        'Atualiza página de progressão
        mpVlrCorrente = mpVlrCorrente + 1
        ' After the single statement mpVlrCorrente is 1, so the bar shows 1 * 100 = 100.
        mCont = oProg.CR_SetProgresso(mTitulo, mpVlrCorrente * mpIncremento)
        DoEvents6()
        
        If mPilhaGoSub.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 is the only return code this function pushes.
        Select Case mPilhaGoSub.Pop()
            Case 1
                GoTo AtuVer
        End Select

    End Function
    
End Module
