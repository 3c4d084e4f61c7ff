' Applies two database update steps, 603 and 604, each creating whichever of its fixed tables are
' missing and returning an empty string on success or an error message otherwise. Each routine
' first sets up the progress window in oProg. On Oracle, when either gsTSDADOS or gsTSINDEX is
' empty, it then asks for them through SPTablespace, since every Oracle CREATE embeds both. Each
' table block checks existence, builds the CREATE TABLE text in vSql, pushes its step number on
' voPilha and jumps to the shared FimTable block. FimTable runs the SQL through AtualizaPostgres
' and mHdlADO, advances the progress bar and pops the number to choose which check comes next. Any
' runtime error goes to RotErro, which lets the user continue from the next statement or stop with
' the message as the result.
Imports VBLibrary

Partial Module Pack1

    ''' <summary>
    ''' Holds only the two enums whose values are compared with mClasseBD and passed to fTpDado;
    ''' fTpDado is also called with the raw codes 3 and 4, which have no member here.
    ''' </summary>
    Private Class Conexao
        ' Database class (mClasseBD) 1: Oracle.
        Enum enumTipo
            ORACL = 1
        End Enum
        ' fTpDado type codes: 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
        Enum enumTipoParm
            tMonetario = 7
            tData = 8
            tTexto = 10
        End Enum
    End Class

    '603
    Public Function fSvcPack603() As String
        ' Returns "" when every missing table of step 603 was created or already existed. Returns
        ' "Tablespaces não informadas!" when the tablespace prompt is not confirmed, and otherwise
        ' the error text built in RotErro.
        Dim vSql As String
        Dim vPosIni As Short, vPosFin As Short
        Dim vTabNome As String
        Dim vProcesso As String
        Dim viCount As Short, viMax As Double
        Dim vMsg As String
        ' Holds at most one step number at a time, because each table block pushes once before
        ' reaching FimTable and FimTable pops once before jumping onward.
        Dim voPilha As New Stack(Of Int32)
        Dim vAlt As String
        Dim vInc As String
        Dim vAP As String
        Dim vFP As String

        On Error GoTo RotErro

        vSql = ""
        vTabNome = ""

        'iniciando contadores
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 603"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' One slice per table step: 100 / 11 is about 9.09, so the "Verificação" call below
        ' already shows one slice before any table is handled.
        viMax = 100 / 11
        viCount = 0
        oProg.CR_SetProgresso("Verificação", 1 * viMax)

        VB6Methods.DoEvents6()
        'Coleta as tablespaces dos dados e indices
        If mClasseBD = Conexao.enumTipo.ORACL And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' vProcesso names the current stage so that RotErro can report where an error
            ' happened.
            vProcesso = "Solicitação Tablespaces"

            ' gfTSStatus, read right after this call, decides whether the update may go on;
            ' without tablespaces the Oracle DDL below would have empty TABLESPACE clauses.
            SPTablespace.Show(1)

            ' This exit happens before any DDL runs and still passes through Sair.
            If gfTSStatus = False Then
                fSvcPack603 = "Tablespaces não informadas!"
                GoTo Sair
            End If
        End If

        ' Runs before the first table check and receives the four local strings declared above.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

Inicio:

        ' Each block runs only when its table is missing, so running the routine again skips what
        ' already exists and resumes at the first missing table.
        If fSeJaExisteTabela("BANCO") = False Then
            vProcesso = "Criando BANCO"

            ' mTableComplemento sits between CREATE and TABLE; FimTable searches for this same
            ' prefix to recover the table name, so the two strings must be built the same way.
            vSql = "CREATE " & mTableComplemento & " TABLE BANCO "
            vSql &= "("
            ' Columns are joined with nothing between them, so the statement relies on each
            ' fTpDado result carrying its own separator. In every table here, the columns passed
            ' True are exactly the primary key columns.
            vSql &= "CodBanco " & fTpDado(Conexao.enumTipoParm.tTexto, 6, True)
            vSql &= "Denominacao " & fTpDado(Conexao.enumTipoParm.tTexto, 70)
            vSql &= "CONSTRAINT PK_BANCO "
            vSql &= "PRIMARY KEY(CodBanco)"
            ' On Oracle the primary key index and the table get their own tablespaces. The closing
            ' parenthesis of the column list then comes after the USING INDEX clause; other
            ' databases just close the list.
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            ' The pushed number is the step just built; FimTable pops it and jumps to the check
            ' for the following table.
            voPilha.Push(1)
            GoTo Prox
        End If

SegTabela:
        If fSeJaExisteTabela("BANCO_AGRUPAMENTO") = False Then
            vProcesso = "Criando BANCO_AGRUPAMENTO"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_AGRUPAMENTO "
            vSql &= "("
            ' Type code 3 is passed without a size, unlike the text columns.
            vSql &= "bcaCodAgrup " & fTpDado(3, , True)
            vSql &= "bcaDenominacao " & fTpDado(Conexao.enumTipoParm.tTexto, 50)
            vSql &= "bcaIdentEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "bcaAgenciaEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 10)
            vSql &= "bcaDigAgenEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 2)
            vSql &= "bcaNroRazaoContaEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "bcaContaEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "bcaDigContaEmp " & fTpDado(Conexao.enumTipoParm.tTexto, 2)
            vSql &= "bcaNroContrato " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "bcaFilialCentralizada " & fTpDado(3)

            vSql &= "bcaSequencial " & fTpDado(Conexao.enumTipoParm.tTexto, 10)
            vSql &= "bcaReserva " & fTpDado(Conexao.enumTipoParm.tTexto, 30)
            vSql &= "CONSTRAINT PK_BANCO_AGRUP "
            vSql &= "PRIMARY KEY(bcaCodAgrup)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(2)
            GoTo Prox
        End If

TerTabela:
        If fSeJaExisteTabela("BANCO_CONTA_DEBITO") = False Then
            vProcesso = "Criando BANCO_CONTA_DEBITO"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_CONTA_DEBITO "
            vSql &= "("
            vSql &= "CodBancoAgencia " & fTpDado(Conexao.enumTipoParm.tTexto, 8, True)
            vSql &= "NroDigCCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 20, True)
            vSql &= "Denominacao " & fTpDado(Conexao.enumTipoParm.tTexto, 250)
            vSql &= "CodAbrangencia " & fTpDado(3)
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3)
            vSql &= "NroFilial " & fTpDado(3)
            vSql &= "NroConvenio " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "NroRazao " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "NroSequencial " & fTpDado(4)
            vSql &= "CONSTRAINT PK_CONTA_DEBITO "
            vSql &= "PRIMARY KEY(CodBancoAgencia, NroDigCCorrente)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(3)
            GoTo Prox
        End If

QuaTabela:
        If fSeJaExisteTabela("BANCO_CONTA_DEBITO_EFL") = False Then
            vProcesso = "Criando BANCO_CONTA_DEBITO_EFL"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_CONTA_DEBITO_EFL "
            vSql &= "("
            vSql &= "CodEmpresaLocal " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroEstacaoLocal " & fTpDado(4, , True)
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroFilial " & fTpDado(3, , True)
            vSql &= "CodLotacao " & fTpDado(Conexao.enumTipoParm.tTexto, 17, True)
            vSql &= "CodBancoAgencia " & fTpDado(Conexao.enumTipoParm.tTexto, 8)
            vSql &= "NroDigCCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "CONSTRAINT PK_CNT_DEB_EFL "
            vSql &= "PRIMARY KEY(CodEmpresaLocal, NroEstacaoLocal, CodEmpresa, NroFilial, CodLotacao)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(4)
            GoTo Prox
        End If

CincoTabela:
        If fSeJaExisteTabela("BANCO_CONTA_DEBITO_VNC_CAD_EFL") = False Then
            vProcesso = "Criando BANCO_CONTA_DEBITO_VNC_CAD_EFL"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_CONTA_DEBITO_VNC_CAD_EFL "
            vSql &= "("
            vSql &= "CodBancoAgencia " & fTpDado(Conexao.enumTipoParm.tTexto, 8, True)
            vSql &= "NroDigCCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 20, True)
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroFilial " & fTpDado(3, , True)
            vSql &= "CodLotacao " & fTpDado(Conexao.enumTipoParm.tTexto, 17, True)
            vSql &= "CONSTRAINT PK_CAD_CNT_EFL "
            vSql &= "PRIMARY KEY(CodBancoAgencia, NroDigCCorrente, CodEmpresa, NroFilial, CodLotacao)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(5)
            GoTo Prox
        End If

SeisTabela:
        If fSeJaExisteTabela("BANCO_EMPRESA_ABRANGENCIA") = False Then
            vProcesso = "Criando BANCO_EMPRESA_ABRANGENCIA"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_EMPRESA_ABRANGENCIA "
            vSql &= "("
            vSql &= "CodBanco " & fTpDado(Conexao.enumTipoParm.tTexto, 6, True)
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "CodAbrangencia " & fTpDado(3)
            vSql &= "CONSTRAINT PK_BCO_EMP_ABR "
            vSql &= "PRIMARY KEY(CodBanco, CodEmpresa)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(6)
            GoTo Prox
        End If

SeteTabela:
        ' Unlike the other steps, this one decides by whether column bcgCodAgrup exists in
        ' BANCO_GRUPO, not by table existence.
        If fSeJaExisteColuna("BANCO_GRUPO", "bcgCodAgrup") = False Then
            vProcesso = "Criando BANCO_GRUPO"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_GRUPO "
            vSql &= "("
            vSql &= "bcgCodAgrup " & fTpDado(3, , True)
            vSql &= "bcgCodBancoAgencia " & fTpDado(Conexao.enumTipoParm.tTexto, 8, True)
            vSql &= "Constraint PK_BANCO_GRUPO "
            vSql &= "Primary Key(bcgCodAgrup, bcgCodBancoAgencia)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(7)
            GoTo Prox
        End If

OitoTabela:
        If fSeJaExisteTabela("SIS_RESTRICAO_EFL_USR") = False Then
            vProcesso = "Criando SIS_RESTRICAO_EFL_USR"

            vSql = "CREATE " & mTableComplemento & " TABLE SIS_RESTRICAO_EFL_USR "
            vSql &= "("
            vSql &= "CodEmpresaLocal " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroEstacaoLocal " & fTpDado(4, , True)
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroFilial " & fTpDado(3, , True)
            vSql &= "CodLotacao " & fTpDado(Conexao.enumTipoParm.tTexto, 17, True)
            vSql &= "Constraint PK_REST_EFL_USR "
            vSql &= "Primary Key(CodEmpresaLocal, NroEstacaoLocal, CodEmpresa, NroFilial, CodLotacao)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(8)
            GoTo Prox
        End If

NoveTabela:
        If fSeJaExisteTabela("C_GRA002") = False Then
            vProcesso = "Criando C_GRA002"

            vSql = "CREATE " & mTableComplemento & " TABLE C_GRA002 "
            vSql &= "("
            vSql &= "graCodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "graNroFilial " & fTpDado(3, , True)
            vSql &= "graCodTipoPessoa " & fTpDado(Conexao.enumTipoParm.tTexto, 2, True)
            vSql &= "graNroMatrExterno " & fTpDado(4, , True)
            vSql &= "graCodPessoa " & fTpDado(4)
            vSql &= "graContaCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 50)
            vSql &= "graDigContaCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 50)
            ' The money type takes no size, since fTpDado renders it with a fixed precision.
            vSql &= "graValor " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "graOcorrencia " & fTpDado(Conexao.enumTipoParm.tTexto, 50)
            vSql &= "Constraint PK_C_GRA002 "
            vSql &= "Primary Key(graCodEmpresa, graNroFilial, graCodTipoPessoa, graNroMatrExterno)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(9)
            GoTo Prox
        End If

DezTabela:
        If fSeJaExisteTabela("BANCO_AGENCIA_EMPRESA") = False Then
            vProcesso = "Criando BANCO_AGENCIA_EMPRESA"

            vSql = "CREATE " & mTableComplemento & " TABLE BANCO_AGENCIA_EMPRESA "
            vSql &= "("
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroFilial " & fTpDado(3, , True)
            vSql &= "CodBacen " & fTpDado(Conexao.enumTipoParm.tTexto, 6, True)
            vSql &= "CodBancoAgencia " & fTpDado(Conexao.enumTipoParm.tTexto, 8)
            vSql &= "NroDigCCorrente " & fTpDado(Conexao.enumTipoParm.tTexto, 20)
            vSql &= "NroConvenio " & fTpDado(Conexao.enumTipoParm.tTexto, 20)

            vSql &= "Constraint PK_BCO_AGC_EMP "
            vSql &= "Primary Key(CodEmpresa, NroFilial, CodBacen)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            voPilha.Push(10)
            GoTo Prox
        End If

OnzeTabela:
        If fSeJaExisteTabela("CST_DEPARA") = False Then
            vProcesso = "Criando CST_DEPARA"

            vSql = "CREATE " & mTableComplemento & " TABLE CST_DEPARA "
            vSql &= "("
            vSql &= "TipoDePara " & fTpDado(Conexao.enumTipoParm.tTexto, 50, True)
            vSql &= "CodHumanus " & fTpDado(Conexao.enumTipoParm.tTexto, 50, True)
            vSql &= "DenHumanus " & fTpDado(Conexao.enumTipoParm.tTexto, 70)
            vSql &= "CodDestino " & fTpDado(Conexao.enumTipoParm.tTexto, 50)
            vSql &= "DenDestino " & fTpDado(Conexao.enumTipoParm.tTexto, 70)
            vSql &= "Constraint PK_CSTDEPARA "
            vSql &= "Primary Key(TipoDePara, CodHumanus)"
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            ' As the last step, this block does not jump to Prox; it falls through to it with 11
            ' pushed, and FimTable maps 11 to Fim.
            voPilha.Push(11)
        Else
            ' When CST_DEPARA already exists there is no SQL left to run, so the routine goes
            ' straight to setting the version.
            GoTo Fim
        End If

Prox:

        ' Prox is the shared exit of every table block; it skips over Fim, Sair and RotErro to
        ' reach FimTable.
        GoTo FimTable

Fim:
        'Setando a versão 
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result tells the caller the update finished.
        fSvcPack603 = ""


Sair:

        'finalizando
        oProg.CR_Termina()

        ' This Return keeps execution from falling into RotErro and FimTable, which are reached
        ' only by a jump or by the error handler.
        Return fSvcPack603
RotErro:
        ' The message combines the error number, its description, the stage in vProcesso and the
        ' SQL being run, so a failed CREATE shows its full text.
        vMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & vSql
        If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues at the statement after the one that failed. A failed Execute
            ' therefore still updates progress and pops the stack, and the routine moves on to the
            ' next table.
            Resume Next
        End If
        ' Stopping makes the error message the return value, and Resume Sair still closes the
        ' progress window.
        fSvcPack603 = vMsg
        Resume Sair

FimTable:

        'tenta atualizar no postgres
        AtualizaPostgres(vSql)
        ' The same statement goes to AtualizaPostgres first and then to mHdlADO; an error from
        ' either one goes to RotErro with vSql still holding that text.
        mHdlADO.Execute(vSql)

        'Verificando se não é uma tabela auxiliar para popular o campo PERMITE_NULO
        If mClasseBD = 0 Then
            ' The table name lies between the CREATE…TABLE prefix and the first "(". With the
            ' prefix at position 1, a prefix length P and "(" at P+8, Mid takes 7 characters
            ' starting at P+1, giving " BANCO ", which Trim reduces to BANCO.
            vPosIni = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")

            ' InStr returns 0 when the prefix is absent, which skips the name extraction.
            If vPosIni Then
                vPosFin = InStr(vSql, "(")
                vTabNome = Trim(Mid(vSql, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), vPosFin - vPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(vTabNome)

            End If
        End If

        ' Progress grows by viMax (100 / 11) for each executed step, reaching 100 only when all
        ' eleven run, and Fim sets 100 again.
        viCount = viCount + 1
        vPosIni = oProg.CR_SetProgresso(vProcesso, viCount * viMax)
        VB6Methods.DoEvents6()

        ' An empty stack means FimTable was reached without a step number, so error 3 is raised
        ' and handled in RotErro.
        If voPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Each popped number resumes the check for the table after it, and number 11 leads to Fim.
        ' Tables that already exist are then skipped by their own checks.
        Select Case voPilha.Pop()
            Case 1
                GoTo SegTabela
            Case 2
                GoTo TerTabela
            Case 3
                GoTo QuaTabela
            Case 4
                GoTo CincoTabela
            Case 5
                GoTo SeisTabela
            Case 6
                GoTo SeteTabela
            Case 7
                GoTo OitoTabela
            Case 8
                GoTo NoveTabela
            Case 9
                GoTo DezTabela
            Case 10
                GoTo OnzeTabela
            Case 11
                GoTo Fim
        End Select

        Return fSvcPack603
    End Function

    '604
    Public Function fSvcPack604() As String
        ' Same flow as fSvcPack603, but with a single table, WEB_CES_FAIXAS_RTG; it returns "" on
        ' success or a message from the tablespace check or RotErro.
        Dim vSql As String
        Dim vPosIni As Short, vPosFin As Short
        Dim vTabNome As String
        Dim vProcesso As String
        Dim viCount As Short, viMax As Double
        Dim vMsg As String
        Dim voPilha As New Stack(Of Int32)
        Dim vAlt As String
        Dim vInc As String
        Dim vAP As String
        Dim vFP As String

        On Error GoTo RotErro

        vSql = ""
        vTabNome = ""

        'iniciando contadores
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 604"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' With one step, each slice is the whole bar, so the initial "Verificação" call already
        ' shows 100.
        viMax = 100
        viCount = 0
        oProg.CR_SetProgresso("Verificação", 1 * viMax)

        VB6Methods.DoEvents6()

        'Coleta as tablespaces dos dados e indices
        If mClasseBD = Conexao.enumTipo.ORACL And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"

            SPTablespace.Show(1)

            If gfTSStatus = False Then
                fSvcPack604 = "Tablespaces não informadas!"
                GoTo Sair
            End If
        End If

        InicializaVariaveis(vAlt, vInc, vAP, vFP)

Inicio:

        ' If the table already exists, execution falls through directly to Fim below and nothing
        ' is sent to the database.
        If fSeJaExisteTabela("WEB_CES_FAIXAS_RTG") = False Then
            vProcesso = "Criando WEB_CES_FAIXAS_RTG"

            vSql = "CREATE " & mTableComplemento & " TABLE WEB_CES_FAIXAS_RTG "
            vSql &= "("
            ' Only CodEmpresa, NroEstacao and CodPessoa get True, matching the three-column
            ' primary key below.
            vSql &= "CodEmpresa " & fTpDado(Conexao.enumTipoParm.tTexto, 3, True)
            vSql &= "NroEstacao " & fTpDado(4, , True)
            vSql &= "CodPessoa " & fTpDado(4, , True)
            vSql &= "CodClasse " & fTpDado(Conexao.enumTipoParm.tTexto, 6)
            vSql &= "NroNivel " & fTpDado(3)
            vSql &= "CodTabela " & fTpDado(Conexao.enumTipoParm.tTexto, 8)
            vSql &= "ValorSalario " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "RTG " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "PercMinimo " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "PercMaximo " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "ValorMinimo " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "ValorMaximo " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "DataUltReajuste " & fTpDado(Conexao.enumTipoParm.tData, 6)
            vSql &= "EnqFaixa " & fTpDado(Conexao.enumTipoParm.tTexto, 40)
            vSql &= "Adc1Ref " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "Adc1Valor " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "Adc2Ref " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "Adc2Valor " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "CodGrupo " & fTpDado(Conexao.enumTipoParm.tTexto, 8)
            vSql &= "ValorMedio " & fTpDado(Conexao.enumTipoParm.tMonetario)
            vSql &= "CONSTRAINT PK_WEB_CES_FAIXAS_R "
            vSql &= "PRIMARY KEY(CodEmpresa,NroEstacao,CodPessoa)"
            ' As in 603, the Oracle form closes the column list after the index tablespace clause.
            If mClasseBD = Conexao.enumTipo.ORACL Then
                vSql &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSql &= ") TABLESPACE " & gsTSDADOS
            Else
                vSql &= ")"
            End If

            ' There is no Prox label here, so the block jumps straight to FimTable with step 1
            ' pushed.
            voPilha.Push(1)
            GoTo FimTable
        End If

Fim:
        'Setando a versão 
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Reached after the table is created or when it already existed; the empty string marks
        ' success.
        fSvcPack604 = ""


Sair:

        'finalizando
        oProg.CR_Termina()

        ' Stops execution before the error handler and the FimTable block that follow.
        Return fSvcPack604
RotErro:
        vMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & vSql
        ' Answering yes resumes after the failing statement, so a failed Execute still reaches the
        ' progress update and the pop that leads to Fim.
        If VB6Methods.MsgBox6(vMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack604 = vMsg
        Resume Sair

FimTable:

        'tenta atualizar no postgres
        AtualizaPostgres(vSql)

        ' Runs after AtualizaPostgres with the same text, so the statement is attempted on both
        ' connections.
        mHdlADO.Execute(vSql)

        'Verificando se não é uma tabela auxiliar para popular o campo PERMITE_NULO
        If mClasseBD = 0 Then
            ' Uses the same name extraction as in 603, applied only when mClasseBD is 0.
            vPosIni = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")

            If vPosIni Then
                vPosFin = InStr(vSql, "(")
                vTabNome = Trim(Mid(vSql, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), vPosFin - vPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(vTabNome)

            End If
        End If

        viCount = viCount + 1
        ' viCount * viMax is 1 * 100, so the bar stays at 100 after the single table.
        vPosIni = oProg.CR_SetProgresso(vProcesso, viCount * viMax)
        VB6Methods.DoEvents6()

        ' Error 3 is raised if FimTable is reached with nothing on the stack, sending control to
        ' RotErro.
        If voPilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' The only step number pushed here is 1, which leads to Fim.
        Select Case voPilha.Pop()
            Case 1
                GoTo Fim

        End Select

        Return fSvcPack604
    End Function

End Module
