' Five database update routines, for service packs 823, 824, 833, 834 and 835, each add columns to
' one table when a probe column is absent and then replace the pack's row in SIS_CONTROLE_SERVICO
' with today's date. Each function drives its steps with a local integer stack used as a return
' address. A step builds sSQL, pushes the number of the label to resume at, and jumps to
' PROXIMO_CMD, which runs the statement through AtualizaPostgres and mHdlADO. Control then falls
' into PROX_PASSO, which advances the progress bar and pops the stack to choose the next label.
' The routines share module state: the oProg progress window, the mClasseBD database class, the
' tablespace globals and the mHdlADO connection. Any runtime error goes to trata_erro, which lets
' the user continue or stop, and each function returns an empty string on success or a message
' otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods

Partial Module Pack2

    ''' <summary>
    ''' Adds tpProcessoCPRP8 and nrProcessoCPRP10 to ESO_S1010_TAB_RUBRICA, each only when missing,
    ''' then records service 823. Returns an empty string on success. Returns the tablespace message
    ''' when the tablespace form is left unconfirmed, or the composed error text when the user
    ''' declines to continue after a failure.
    ''' </summary>
    Public Function fSvcPack823() As String

        'Criação dos campos tpProcessoCPRP8 e nrProcessoCPRP10 na tabela ESO_S1010_TAB_RUBRICA
        '----------------------------------------------------------------------------------------------------

        Dim sSQL As String, Processo As String, mIndice As Short
        Dim sOwner As String, sTabela As String, mInicio As Short, mFim As Short
        Dim SQL_CMD As String, SQL_PK As String, SQL_FK As String, SQL_CONST As String, SQL_INC As String
        Dim sW As String, sCamp As String, sValor As String, sTabelaOrig As String, fPassoAPasso As Boolean
        Dim SQL_ERRO As String, ErrSQL As String, Ouvidor As String, SQL_ALT As String, SQL_AP As String, SQL_FP As String

        Dim i As Short, f As Short, mIncr As Double
        ' Holds the number of the label to jump to after PROXIMO_CMD has run the current
        ' statement. Each step pushes once after sSQL is complete and before its GoTo, and
        ' PROX_PASSO pops that value.
        Dim vPilha As New Stack(Of Integer)
        ' Runtime errors from here on, including a failed Execute or the Err.Raise at PROX_PASSO,
        ' go to trata_erro.
        On Error GoTo trata_erro

        'Informacoes Referenciais **************************************
        sSQL = "" : Processo = ""
        SQL_ERRO = "" : ErrSQL = ""
        SQL_CMD = "" : SQL_PK = "" : SQL_FK = "" : sW = "" : SQL_CONST = ""
        sOwner = "" : sTabela = "" : sCamp = "" : sValor = "" : sTabelaOrig = ""
        Ouvidor = "" : SQL_ALT = "" : SQL_AP = "" : SQL_INC = "" : SQL_FP = ""

        'Setar Objeto de Progresso Geral
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #823"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' mIncr is 100 / 4 and f counts the statements executed, so the value passed at PROX_PASSO
        ' is a quarter per statement, 100 after the fourth.
        mIncr = 100 / 4 : f = 0
        'Inicializacao o Progresso
        oProg.CR_SetProgresso("Verificação", CShort((mIncr * 1)))
        DoEvents6()

        'Verificacao se Tablespaces foram setadas
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' The tablespace form opens only when mClasseBD = 1 and a tablespace global is empty.
            ' gfTSStatus is read after the form returns to decide whether to go on.
            Processo = "Solicitação Tablespaces"
            Call My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                ' Returning here closes the progress window before any statement has run, so the
                ' database is left unchanged.
                fSvcPack823 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializacao de variaveis
        Call InicializaVariaveis(SQL_ALT, SQL_INC, SQL_AP, SQL_FP)

        '***************************************************************************************
        'Início do roteiro
        '***************************************************************************************

        'Criacao do campo tpProcessoCPRP8
        If Not fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "tpProcessoCPRP8") Then
            ' Processo names the step both in the progress window and in the error text built at
            ' trata_erro. When the column already exists this block is skipped and f does not
            ' advance.
            Processo = "Alterando ESO_S1010_TAB_RUBRICA"
            sSQL = "ALTER TABLE " & "ESO_S1010_TAB_RUBRICA" & SQL_INC & SQL_AP
            ' The two columns added by this function call fTpDado with the same arguments except
            ' the second one, 1 here and 50 for nrProcessoCPRP10.
            sSQL = sSQL & "tpProcessoCPRP8 " & fTpDado(10, 1, False, 4)
            sSQL = sSQL & SQL_FP
            ' A pop of 1 at PROX_PASSO resumes at ROTINA_1, the second column check.
            vPilha.Push(1)
            GoTo PROXIMO_CMD
        End If

        '--------------------------------------------------------------------------------
ROTINA_1:

        'Criacao do campo nrProcessoCPRP10
        If Not fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "nrProcessoCPRP10") Then
            Processo = "Alterando ESO_S1010_TAB_RUBRICA"
            sSQL = "ALTER TABLE " & "ESO_S1010_TAB_RUBRICA" & SQL_INC & SQL_AP
            sSQL = sSQL & "nrProcessoCPRP10 " & fTpDado(10, 50, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(2)
            GoTo PROXIMO_CMD
        End If

' Reached either by a pop of 2 or by falling through when nrProcessoCPRP10 already exists. From
' here the DELETE and INSERT run whatever the column checks found.
ROTINA_2:

        '--------------------------------------------------------------------------------
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 823"
        ' The DELETE runs before the INSERT, so rerunning the pack leaves a single row for version
        ' '7770' and service 823 instead of adding another.
        vPilha.Push(3)
        GoTo PROXIMO_CMD

ROTINA_3:

        '--------------------------------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        ' VALUES has no column list, so the three values must match the table's column order:
        ' version text, service number, then date.
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",823"
        ' Today is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit, which
        ' produces the text placed in the statement.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        vPilha.Push(4)
        GoTo PROXIMO_CMD

ROTINA_PADRAO:

        '--------------------------------------------------------------------------------
        'Final da atualização... setar versão
        '--------------------------------------------------------------------------------

        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Reached after the pop of 4. Progress is set to 100 here because f counts only the
        ' statements actually run. For example, with both columns already present only the DELETE
        ' and INSERT run, so f stops at 2 and the bar at 50 before this line.
        fSvcPack823 = ""

FIM:
        ' Success and a declined error both exit through this label, so the progress window is
        ' closed on either path.
        oProg.CR_Termina()
        Exit Function

trata_erro:

        ' Combines the error number, description, current step name and the last SQL text built.
        ' sSQL can still hold an earlier statement if the error came before a new one was
        ' assigned.
        SQL_ERRO = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & sSQL

        ' Yes resumes at the statement after the one that failed. When that was mHdlADO.Execute,
        ' control reaches PROX_PASSO with the pushed value still on the stack, so the failed step
        ' is counted and the sequence moves on.
        If MsgBox6(SQL_ERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        ' No returns the error text in place of an empty string and leaves through FIM.
        fSvcPack823 = SQL_ERRO
        Resume FIM

PROXIMO_CMD:

        'FORMATANDO PARA POSTGRES
        AtualizaPostgres(sSQL)

        ' Runs the statement on mHdlADO, and a database error here jumps to trata_erro.
        mHdlADO.Execute(sSQL)

        '/////////////////////////////////////////////////////////////////////////////////////////
        If mClasseBD = 0 Then
            ' This block acts only when mClasseBD = 0 and sSQL contains the CREATE TABLE keyword
            ' built with mTableComplemento. Otherwise InStr returns 0 and nothing happens.
            mInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If mInicio Then
                mFim = InStr(sSQL, "(")
                ' Takes the text between the end of the keyword and the first '(' and trims it.
                ' Example: keyword of length L found at position 1 and '(' at position 30. Mid
                ' starts at L + 1 and reads 29 - L characters, positions L + 1 to 29, which is the
                ' table name with its surrounding spaces.
                sTabela = Trim(Mid(sSQL, mInicio + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

PROX_PASSO:

        ' Column checks that found their column present never reach this line, so they add nothing
        ' to f.
        f = f + 1

        mInicio = oProg.CR_SetProgresso(Processo, CShort(f * mIncr))
        DoEvents6()

        'Ok agora iremos dar continuidade ao processo de atualização
        If vPilha.Count = 0 Then Err.Raise(3)

        ' The popped value picks where to continue: 1 and 2 go to the remaining steps, 3 to the
        ' INSERT, and 4 to the closing step.
        Select Case vPilha.Pop
            Case 1
                GoTo ROTINA_1
            Case 2
                GoTo ROTINA_2
            Case 3
                GoTo ROTINA_3
            Case 4
                GoTo ROTINA_PADRAO
        End Select

    End Function

    ''' <summary>
    ''' Adds cnoObra to ESO_S5011_CSCC when missing and records service 824. The flow and return
    ''' values follow fSvcPack823, but with three counted statements instead of four.
    ''' </summary>
    Public Function fSvcPack824() As String

        'Criação do campo cnoObra, com 20 posições, na tabela ESO_S5011_CSCC
        '----------------------------------------------------------------------------------------------------

        Dim sSQL As String, Processo As String, mIndice As Short
        Dim sOwner As String, sTabela As String, mInicio As Short, mFim As Short
        Dim SQL_CMD As String, SQL_PK As String, SQL_FK As String, SQL_CONST As String, SQL_INC As String
        Dim sW As String, sCamp As String, sValor As String, sTabelaOrig As String, fPassoAPasso As Boolean
        Dim SQL_ERRO As String, ErrSQL As String, Ouvidor As String, SQL_ALT As String, SQL_AP As String, SQL_FP As String

        Dim i As Short, f As Short, mIncr As Double
        Dim vPilha As New Stack(Of Integer)
        On Error GoTo trata_erro

        'Informacoes Referenciais **************************************
        sSQL = "" : Processo = ""
        SQL_ERRO = "" : ErrSQL = ""
        SQL_CMD = "" : SQL_PK = "" : SQL_FK = "" : sW = "" : SQL_CONST = ""
        sOwner = "" : sTabela = "" : sCamp = "" : sValor = "" : sTabelaOrig = ""
        Ouvidor = "" : SQL_ALT = "" : SQL_AP = "" : SQL_INC = "" : SQL_FP = ""

        'Setar Objeto de Progresso Geral
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #824"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With three statements mIncr is 33.33, so the bar starts at CShort(33.33) = 33.
        ' PROX_PASSO then reports 33, 67 and 100 as f goes 1, 2, 3, because CShort rounds 66.67 up
        ' to 67.
        mIncr = 100 / 3 : f = 0
        'Inicializacao o Progresso
        oProg.CR_SetProgresso("Verificação", CShort((mIncr * 1)))
        DoEvents6()

        'Verificacao se Tablespaces foram setadas
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Processo = "Solicitação Tablespaces"
            Call My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack824 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializacao de variaveis
        Call InicializaVariaveis(SQL_ALT, SQL_INC, SQL_AP, SQL_FP)

        '***************************************************************************************
        'Início do roteiro
        '***************************************************************************************
        '
        ''Criacao do Campo CnoObra
        If Not fSeJaExisteColuna("ESO_S5011_CSCC", "cnoObra") Then
            ' When cnoObra is present only the DELETE and INSERT run, so the bar shows 33 and 67
            ' before ROTINA_PADRAO sets 100.
            Processo = "Alterando ESO_S5011_CSCC"
            sSQL = "ALTER TABLE " & "ESO_S5011_CSCC" & SQL_INC & SQL_AP
            ' The second argument 20 matches the 20 positions in the heading comment. fSvcPack835
            ' repeats this same call for the same column.
            sSQL = sSQL & "cnoObra " & fTpDado(10, 20, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(1)
            GoTo PROXIMO_CMD
        End If

        '
        '--------------------------------------------------------------------------------
ROTINA_1:

        '--------------------------------------------------------------------------------
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 824"
        ' A pop of 2 leads to ROTINA_2, the INSERT.
        vPilha.Push(2)
        GoTo PROXIMO_CMD

ROTINA_2:

        '--------------------------------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",824"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        vPilha.Push(3)
        GoTo PROXIMO_CMD

' This label has no statements and falls straight into ROTINA_PADRAO. The Select below has no case
' for a fourth label, so the pop of 3 is how this function reaches its closing step.
ROTINA_3:


ROTINA_PADRAO:

        '--------------------------------------------------------------------------------
        'Final da atualização... setar versão
        '--------------------------------------------------------------------------------

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack824 = ""

FIM:
        oProg.CR_Termina()
        Exit Function

trata_erro:

        SQL_ERRO = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & sSQL

        If MsgBox6(SQL_ERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack824 = SQL_ERRO
        Resume FIM

PROXIMO_CMD:

        'FORMATANDO PARA POSTGRES
        AtualizaPostgres(sSQL)

        mHdlADO.Execute(sSQL)

        '/////////////////////////////////////////////////////////////////////////////////////////
        If mClasseBD = 0 Then
            mInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If mInicio Then
                mFim = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, mInicio + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

PROX_PASSO:

        f = f + 1

        mInicio = oProg.CR_SetProgresso(Processo, CShort(f * mIncr))
        DoEvents6()

        'Ok agora iremos dar continuidade ao processo de atualização
        If vPilha.Count = 0 Then Err.Raise(3)

        ' Only 1 to 3 are pushed in this function, mapping to the DELETE, the INSERT and the empty
        ' ROTINA_3.
        Select Case vPilha.Pop
            Case 1
                GoTo ROTINA_1
            Case 2
                GoTo ROTINA_2
            Case 3
                GoTo ROTINA_3
        End Select


    End Function

    ''' <summary>
    ''' Adds rubRubDepara, rubCodRubProv and rubCodRubDesc to RUBRICA in one ALTER TABLE and records
    ''' service 833. It uses the same stack-driven sequence and return values as the functions
    ''' above.
    ''' </summary>
    Public Function fSvcPack833() As String

        'ROTINA PARA ALTERAR A TABELA RUBRICAS E ADICIONAR OS CAMPOS rubRubDepara rubCodRubProv rubCodRubDesc ...

        'INICIO DO PADRÃO -----------------------------------------------------------------------------------
        'TODO PROGRAMA DE ATUALIZAÇÃO DEVE TER O INICIO DO PADRÃO PARA QUE SEJA UNIFICADO E NÃO OCORRA FALHAS

        Dim sSQL As String, Processo As String, mIndice As Short
        Dim sOwner As String, sTabela As String, mInicio As Short, mFim As Short
        Dim SQL_CMD As String, SQL_PK As String, SQL_FK As String, SQL_CONST As String, SQL_INC As String
        Dim sW As String, sCamp As String, sValor As String, sTabelaOrig As String, fPassoAPasso As Boolean
        Dim SQL_ERRO As String, ErrSQL As String, Ouvidor As String, SQL_ALT As String, SQL_AP As String, SQL_FP As String

        Dim i As Short, f As Short, mIncr As Double
        Dim vPilha As New Stack(Of Integer)
        On Error GoTo trata_erro

        'Informacoes Referenciais **************************************
        sSQL = "" : Processo = ""
        SQL_ERRO = "" : ErrSQL = ""
        SQL_CMD = "" : SQL_PK = "" : SQL_FK = "" : sW = "" : SQL_CONST = ""
        sOwner = "" : sTabela = "" : sCamp = "" : sValor = "" : sTabelaOrig = ""
        Ouvidor = "" : SQL_ALT = "" : SQL_AP = "" : SQL_INC = "" : SQL_FP = ""

        'Setar Objeto de Progresso Geral
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #833"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mIncr = 100 / 3 : f = 0
        'Inicializacao o Progresso
        oProg.CR_SetProgresso("Verificação", CShort((mIncr * 1)))
        DoEvents6()

        'Verificacao se Tablespaces foram setadas
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Processo = "Solicitação Tablespaces"
            Call My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack833 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializacao de variaveis
        Call InicializaVariaveis(SQL_ALT, SQL_INC, SQL_AP, SQL_FP)

        '***************************************************************************************
        'Início do roteiro
        '***************************************************************************************

        'Criacao dos campos rubRubDepara, rubCodRubProv, rubCodRubDesc
        If Not fSeJaExisteColuna("RUBRICA", "rubRubDepara") Then
            ' Only rubRubDepara is checked. If it exists the whole three-column ALTER is skipped,
            ' and if it is missing all three are added in one statement, without checking the
            ' other two.
            Processo = "Alterando RUBRICA"
            sSQL = "ALTER TABLE " & "RUBRICA" & SQL_INC & SQL_AP
            ' Within one ALTER, every column but the last passes 3 as the final fTpDado argument
            ' and the last passes 4. A column appended to the list has to follow that pattern.
            sSQL = sSQL & "rubRubDepara " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "rubCodRubProv " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubCodRubDesc " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(1)
            GoTo PROXIMO_CMD
        End If

        '--------------------------------------------------------------------------------
ROTINA_1:

        '--------------------------------------------------------------------------------
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 833"
        ' As in fSvcPack824, the pushes run 1 to 3, and the pop of 3 reaches ROTINA_PADRAO by
        ' falling through the empty ROTINA_3.
        vPilha.Push(2)
        GoTo PROXIMO_CMD

ROTINA_2:

        '--------------------------------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",833"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        vPilha.Push(3)
        GoTo PROXIMO_CMD

ROTINA_3:


ROTINA_PADRAO:

        '--------------------------------------------------------------------------------
        'Final da atualização... setar versão
        '--------------------------------------------------------------------------------

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack833 = ""

FIM:
        oProg.CR_Termina()
        Exit Function

trata_erro:

        SQL_ERRO = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & sSQL

        If MsgBox6(SQL_ERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack833 = SQL_ERRO
        Resume FIM

PROXIMO_CMD:

        'FORMATANDO PARA POSTGRES
        AtualizaPostgres(sSQL)

        'Atualização dos dados
        mHdlADO.Execute(sSQL)

        ' This CREATE TABLE scan runs after every statement executed, but it only matters for
        ' statements that create a table.
        If mClasseBD = 0 Then
            mInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If mInicio Then
                mFim = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, mInicio + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

PROX_PASSO:

        f = f + 1

        ' The three executed statements give 33, 67 and 100. When rubRubDepara already exists only
        ' the last two run, and the bar reaches 33 and 67 before the final 100.
        mInicio = oProg.CR_SetProgresso(Processo, CShort(f * mIncr))
        DoEvents6()

        'Ok agora iremos dar continuidade ao processo de atualização
        If vPilha.Count = 0 Then Err.Raise(3)

        Select Case vPilha.Pop
            Case 1
                GoTo ROTINA_1
            Case 2
                GoTo ROTINA_2
            Case 3
                GoTo ROTINA_3
        End Select

    End Function

    ''' <summary>
    ''' Runs the same RUBRICA column additions as fSvcPack833 and differs only in the window title
    ''' and the service number 834. If fSvcPack833 already added rubRubDepara, only the DELETE and
    ''' INSERT run here.
    ''' </summary>
    Public Function fSvcPack834() As String

        'ROTINA PARA ALTERAR A TABELA RUBRICAS E ADICIONAR OS CAMPOS rubRubDepara rubCodRubProv rubCodRubDesc ...

        'INICIO DO PADRÃO -----------------------------------------------------------------------------------
        'TODO PROGRAMA DE ATUALIZAÇÃO DEVE TER O INICIO DO PADRÃO PARA QUE SEJA UNIFICADO E NÃO OCORRA FALHAS

        Dim sSQL As String, Processo As String, mIndice As Short
        Dim sOwner As String, sTabela As String, mInicio As Short, mFim As Short
        Dim SQL_CMD As String, SQL_PK As String, SQL_FK As String, SQL_CONST As String, SQL_INC As String
        Dim sW As String, sCamp As String, sValor As String, sTabelaOrig As String, fPassoAPasso As Boolean
        Dim SQL_ERRO As String, ErrSQL As String, Ouvidor As String, SQL_ALT As String, SQL_AP As String, SQL_FP As String

        Dim i As Short, f As Short, mIncr As Double
        Dim vPilha As New Stack(Of Integer)
        On Error GoTo trata_erro

        'Informacoes Referenciais **************************************
        sSQL = "" : Processo = ""
        SQL_ERRO = "" : ErrSQL = ""
        SQL_CMD = "" : SQL_PK = "" : SQL_FK = "" : sW = "" : SQL_CONST = ""
        sOwner = "" : sTabela = "" : sCamp = "" : sValor = "" : sTabelaOrig = ""
        Ouvidor = "" : SQL_ALT = "" : SQL_AP = "" : SQL_INC = "" : SQL_FP = ""

        'Setar Objeto de Progresso Geral
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #834"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mIncr = 100 / 3 : f = 0
        'Inicializacao o Progresso
        oProg.CR_SetProgresso("Verificação", CShort((mIncr * 1)))
        DoEvents6()

        'Verificacao se Tablespaces foram setadas
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Processo = "Solicitação Tablespaces"
            Call My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack834 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializacao de variaveis
        Call InicializaVariaveis(SQL_ALT, SQL_INC, SQL_AP, SQL_FP)

        '***************************************************************************************
        'Início do roteiro
        '***************************************************************************************

        'Criacao dos campos rubRubDepara, rubCodRubProv, rubCodRubDesc
        If Not fSeJaExisteColuna("RUBRICA", "rubRubDepara") Then
            ' The probe is the same column fSvcPack833 checks, so running both packs adds the
            ' RUBRICA columns at most once.
            Processo = "Alterando RUBRICA"
            sSQL = "ALTER TABLE " & "RUBRICA" & SQL_INC & SQL_AP
            sSQL = sSQL & "rubRubDepara " & fTpDado(4, 0, False, 3)
            sSQL = sSQL & "rubCodRubProv " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubCodRubDesc " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(1)
            GoTo PROXIMO_CMD
        End If

        '--------------------------------------------------------------------------------
ROTINA_1:

        '--------------------------------------------------------------------------------
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 834"
        vPilha.Push(2)
        GoTo PROXIMO_CMD

ROTINA_2:

        '--------------------------------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",834"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        vPilha.Push(3)
        GoTo PROXIMO_CMD

ROTINA_3:


ROTINA_PADRAO:

        '--------------------------------------------------------------------------------
        'Final da atualização... setar versão
        '--------------------------------------------------------------------------------

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack834 = ""

FIM:
        oProg.CR_Termina()
        Exit Function

trata_erro:

        SQL_ERRO = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & sSQL

        If MsgBox6(SQL_ERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack834 = SQL_ERRO
        Resume FIM

PROXIMO_CMD:

        'FORMATANDO PARA POSTGRES
        AtualizaPostgres(sSQL)

        'Atualização dos dados
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            mInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If mInicio Then
                mFim = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, mInicio + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

PROX_PASSO:

        f = f + 1

        mInicio = oProg.CR_SetProgresso(Processo, CShort(f * mIncr))
        DoEvents6()

        'Ok agora iremos dar continuidade ao processo de atualização
        If vPilha.Count = 0 Then Err.Raise(3)

        ' Values 1 to 3 are the only ones pushed here. ROTINA_3 is empty and hands over to
        ' ROTINA_PADRAO.
        Select Case vPilha.Pop
            Case 1
                GoTo ROTINA_1
            Case 2
                GoTo ROTINA_2
            Case 3
                GoTo ROTINA_3
        End Select

    End Function

    ''' <summary>
    ''' Adds cnoObra and eight value columns to ESO_S5011_CSCC in two separately guarded ALTER
    ''' statements, then records service 835. It runs four counted statements and finishes on the
    ''' pop of 4, as fSvcPack823 does.
    ''' </summary>
    Public Function fSvcPack835() As String

        '### Crição dos campos cnoObra, ESO_S5011_CSCC. vrBcCp00VA, vrBcCp15VA, vrBcCp20VA, vrBcCp25VA, 
        '#####  vrSuspBcCp00VA,vrSuspBcCp15VA,vrSuspBcCp20VA, vrSuspBcCp25VA do S-5011.

        'INICIO DO PADRÃO -----------------------------------------------------------------------------------
        'TODO PROGRAMA DE ATUALIZAÇÃO DEVE TER O INICIO DO PADRÃO PARA QUE SEJA UNIFICADO E NÃO OCORRA FALHAS

        Dim sSQL As String, Processo As String, mIndice As Short
        Dim sOwner As String, sTabela As String, mInicio As Short, mFim As Short
        Dim SQL_CMD As String, SQL_PK As String, SQL_FK As String, SQL_CONST As String, SQL_INC As String
        Dim sW As String, sCamp As String, sValor As String, sTabelaOrig As String, fPassoAPasso As Boolean
        Dim SQL_ERRO As String, ErrSQL As String, Ouvidor As String, SQL_ALT As String, SQL_AP As String, SQL_FP As String

        Dim i As Short, f As Short, mIncr As Double
        Dim vPilha As New Stack(Of Integer)
        On Error GoTo trata_erro

        'Informacoes Referenciais **************************************
        sSQL = "" : Processo = ""
        SQL_ERRO = "" : ErrSQL = ""
        SQL_CMD = "" : SQL_PK = "" : SQL_FK = "" : sW = "" : SQL_CONST = ""
        sOwner = "" : sTabela = "" : sCamp = "" : sValor = "" : sTabelaOrig = ""
        Ouvidor = "" : SQL_ALT = "" : SQL_AP = "" : SQL_INC = "" : SQL_FP = ""

        'Setar Objeto de Progresso Geral
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #835"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' If cnoObra already exists, for instance from fSvcPack824, three statements run. The bar
        ' then shows 25, 50 and 75 before ROTINA_PADRAO sets 100.
        mIncr = 100 / 4 : f = 0
        'Inicializacao o Progresso
        oProg.CR_SetProgresso("Verificação", CShort((mIncr * 1)))
        DoEvents6()

        'Verificacao se Tablespaces foram setadas
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            Processo = "Solicitação Tablespaces"
            Call My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack835 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        'Inicializacao de variaveis
        Call InicializaVariaveis(SQL_ALT, SQL_INC, SQL_AP, SQL_FP)

        '***************************************************************************************
        'Início do roteiro
        '***************************************************************************************

        'Criacao do Campo CnoObra
        If Not fSeJaExisteColuna("ESO_S5011_CSCC", "cnoObra") Then
            ' cnoObra has its own guard, so it is skipped when present even if the eight value
            ' columns are still missing.
            Processo = "Alterando ESO_S5011_CSCC"
            sSQL = "ALTER TABLE " & "ESO_S5011_CSCC" & SQL_INC & SQL_AP
            sSQL = sSQL & "cnoObra " & fTpDado(10, 20, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(1)
            GoTo PROXIMO_CMD
        End If

        '--------------------------------------------------------------------------------
ROTINA_1:

        'Criacao Dos Campos vrBcCp00VA, vrBcCp15VA, vrBcCp20VA, vrBcCp25VA, vrSuspBcCp00VA, vrSuspBcCp15VA, vrSuspBcCp20VA, vrSuspBcCp25VA
        If Not fSeJaExisteColuna("ESO_S5011_CSCC", "vrBcCp00VA") Then
            ' Only vrBcCp00VA is checked, so the eight columns are added together in one ALTER or
            ' not at all.
            Processo = "Alterando ESO_S5011_CSCC"
            sSQL = "ALTER TABLE " & "ESO_S5011_CSCC" & SQL_INC & SQL_AP
            sSQL = sSQL & "vrBcCp00VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrBcCp15VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrBcCp20VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrBcCp25VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrSuspBcCp00VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrSuspBcCp15VA " & fTpDado(7, 0, False, 3)
            sSQL = sSQL & "vrSuspBcCp20VA " & fTpDado(7, 0, False, 3)
            ' The last of the eight columns passes 4 while the seven before it pass 3, the same
            ' pattern as in the RUBRICA functions.
            sSQL = sSQL & "vrSuspBcCp25VA " & fTpDado(7, 0, False, 4)
            sSQL = sSQL & SQL_FP
            vPilha.Push(2)
            GoTo PROXIMO_CMD
        End If

ROTINA_2:

        '--------------------------------------------------------------------------------
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 835"
        ' A pop of 3 leads to ROTINA_3, the INSERT, which pushes 4 so the function finishes at
        ' ROTINA_PADRAO.
        vPilha.Push(3)
        GoTo PROXIMO_CMD

ROTINA_3:

        '--------------------------------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",835"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        vPilha.Push(4)
        GoTo PROXIMO_CMD

ROTINA_PADRAO:

        '--------------------------------------------------------------------------------
        'Final da atualização... setar versão
        '--------------------------------------------------------------------------------

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack835 = ""

FIM:
        oProg.CR_Termina()
        Exit Function

trata_erro:

        SQL_ERRO = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & Processo & vbNewLine & sSQL

        ' A Yes after a failed ALTER moves on to the next step, so the DELETE and INSERT for
        ' service 835 still run.
        If MsgBox6(SQL_ERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then Resume Next
        fSvcPack835 = SQL_ERRO
        Resume FIM

PROXIMO_CMD:

        'FORMATANDO PARA POSTGRES
        AtualizaPostgres(sSQL)

        'Atualização dos dados
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            mInicio = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If mInicio Then
                mFim = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, mInicio + Len("CREATE " & mTableComplemento & " TABLE"), mFim - mInicio - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabela)
            End If
        End If

PROX_PASSO:

        f = f + 1

        mInicio = oProg.CR_SetProgresso(Processo, CShort(f * mIncr))
        DoEvents6()

        'Ok agora iremos dar continuidade ao processo de atualização
        If vPilha.Count = 0 Then Err.Raise(3)

        ' Cases 1 to 4 cover every value pushed in this function. Each pop removes the entry
        ' pushed by the step just run.
        Select Case vPilha.Pop
            Case 1
                GoTo ROTINA_1
            Case 2
                GoTo ROTINA_2
            Case 3
                GoTo ROTINA_3
            Case 4
                GoTo ROTINA_PADRAO
        End Select

    End Function

End Module
