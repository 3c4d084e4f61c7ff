' Two schema update routines run against the module's ADO connection, and each records itself in
' SIS_CONTROLE_SERVICO under version '7770'. fSvcPack859 drops and recreates two RGL_GRAF work
' tables and creates five more tables when they are absent. fSvcPack860 rebuilds EML_EMAIL_ENVIO
' and HIST_EML_EMAIL_ENVIO with a new column layout, moving any existing rows out to _T copies and
' back again. It may run fSvcPack836 first and runs fSvcPack875 afterwards. Both routines build
' each CREATE statement from fTpDado fragments, add Oracle tablespace clauses when mClasseBD is
' BD_ORACLE, and share the progress window, the tablespace globals and the Executa helper.
Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' fTpDado type codes.
    Private Const DATE_DATE As Short = 8
    Private Const FLOAT_NUMBER As Short = 7
    Private Const INTEGER_INTEGER As Short = 3
    Private Const LONG_INTEGER As Short = 4
    Private Const STRING_ As Short = 10

    ''' <summary>
    ''' Returns an empty string when every step ran or was continued past. It returns 'Tablespaces
    ''' não informadas!' when the tablespace dialog leaves gfTSStatus False, or the formatted error
    ''' text when the user declines to continue.
    ''' </summary>
    Public Function fSvcPack859() As String
        ' Any runtime error jumps to TrataErro, which lets the user skip the failing statement or
        ' stop through SaidaFunction.
        On Error GoTo TrataErro
        'Declaração de variaveis
        Dim vSQL As String = ""
        Dim vProcess As String = ""
        Dim InxPrc As Short
        Dim vTabAux As String = ""
        Dim mMsgErro As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        'FIM DA VARIAVEL DE TRABALHO


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #859"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        Dim vProgTotal As Double
        Dim vPessoa As Long
        InxPrc = 0

        ' The step is 100/9 ≈ 11.11 and is handed to every Executa call. A full run makes nine
        ' Executa calls (seven CREATEs, the DELETE and the INSERT), and the first progress update
        ' already shows one step.
        vProgTotal = 100 / 9
        oProg.CR_SetProgresso("Verificação", vProgTotal * 1)
        DoEvents6()


        ' On Oracle both tablespace names are needed for the USING INDEX TABLESPACE and TABLESPACE
        ' clauses below. If either is empty, the modal SPTablespace dialog is shown, and a False
        ' gfTSStatus afterwards stops the routine before any DDL runs. CR_Termina is called here
        ' because Return bypasses SaidaFunction.
        If mClasseBD = BD_ORACLE And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcess = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'INICIALIZAR  VARIAVEL
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'INICIO DAS CRIACOES/ALTERACOES DE TABELA

        If fSeJaExisteTabela("RGL_GRAF_MOV_OCORR") = True Then
            ' These two tables are dropped whenever they exist, so the checks below find them
            ' missing and recreate them with the current layout; the other five tables are created
            ' only when missing. The drops call mHdlADO.Execute directly instead of Executa.
            vSQL = "DROP TABLE RGL_GRAF_MOV_OCORR"
            mHdlADO.Execute(vSQL)
        End If

        If fSeJaExisteTabela("RGL_GRAF_MOV_TRAB") = True Then
            vSQL = "DROP TABLE RGL_GRAF_MOV_TRAB"
            mHdlADO.Execute(vSQL)
        End If

        If fSeJaExisteTabela("RGL_GRAF_MOV_OCORR") = False Then
            vProcess = "Criando RGL_GRAF_MOV_OCORR"
            ' mTableComplemento is inserted between CREATE and TABLE, so every statement in this
            ' module carries whatever qualifier the module currently holds.
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_OCORR ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            ' Each column name is appended right after the previous fTpDado result, so the
            ' statement relies on that result carrying its own separator. The third argument True
            ' is passed for exactly the seven primary key columns.
            vSQL &= "FaseProc " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodTipoPessoa " & fTpDado(STRING_, 2, True) &
                "NroMatrExterno " & fTpDado(LONG_INTEGER, 0, True) &
                "NroSeql " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0) &
                "NroFilialAtu " & fTpDado(INTEGER_INTEGER, 0) &
                "Ocorrencia " & fTpDado(STRING_, 50)
            vSQL &= "Constraint PK_GRFOCORR "
            vSQL &= "Primary Key(NroEstacao,FaseProc,CodEmpresa,NroFilial,CodTipoPessoa,NroMatrExterno,NroSeql)"
            ' On Oracle the primary key index goes to gsTSINDEX inside the constraint, and the
            ' closing parenthesis is followed by the data tablespace, giving "Primary Key(...)
            ' USING INDEX TABLESPACE <index>) TABLESPACE <data>". Other databases just close the
            ' column list.
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If

            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If

        ' The third argument True is passed for exactly the four key columns, so NomeColab and
        ' CodLotacao are the only columns left outside the key.
        If fSeJaExisteTabela("RGL_GRAF_MOV_TRAB") = False Then
            vProcess = "Criando RGL_GRAF_MOV_TRAB"
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_TRAB ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0, True) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "NomeColab " & fTpDado(STRING_, 70) &
                "CodLotacao " & fTpDado(STRING_, 17)
            vSQL &= "Constraint PK_GRFTRAB "
            vSQL &= "Primary Key(NroEstacao, CodEmpresa,CodPessoa,NroFilial)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If

        ' All ten key columns are built with the third argument True, while TipoRelatorio, the two
        ' TipoQuebra columns, DenominacaoAfastamento and Valor stay outside the key.
        If fSeJaExisteTabela("RGL_GRAF_AFASTAMENTO_TMP") = False Then
            vProcess = "Criando RGL_GRAF_AFASTAMENTO_TMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_AFASTAMENTO_TMP ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "CodRelatorio " & fTpDado(STRING_, 8, True) &
                "TipoRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraLotacao " & fTpDado(INTEGER_INTEGER, 0) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodLotacao " & fTpDado(STRING_, 17, True) &
                "CodGPS " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodArea " & fTpDado(STRING_, 17, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0, True) &
                "Competencia " & fTpDado(LONG_INTEGER, 0, True) &
                "TipoAfastamento " & fTpDado(STRING_, 2, True) &
                "DenominacaoAfastamento " & fTpDado(STRING_, 50) &
                "Valor " & fTpDado(LONG_INTEGER, 0)
            vSQL &= "Constraint PK_GRFAFASTT "
            vSQL &= "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,Competencia,TipoAfastamento,CodPessoa)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If

        ' Column for column this is a copy of RGL_GRAF_MOV_OCORR, with its own constraint name,
        ' because the two tables cannot share one.
        If fSeJaExisteTabela("RGL_GRAF_MOV_OCORR_TMP") = False Then
            vProcess = "Criando RGL_GRAF_MOV_OCORR_TMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_OCORR_TMP ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "FaseProc " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodTipoPessoa " & fTpDado(STRING_, 2, True) &
                "NroMatrExterno " & fTpDado(LONG_INTEGER, 0, True) &
                "NroSeql " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0) &
                "NroFilialAtu " & fTpDado(INTEGER_INTEGER, 0) &
                "Ocorrencia " & fTpDado(STRING_, 50)
            vSQL &= "Constraint PK_GRFOCORRT "
            vSQL &= "Primary Key(NroEstacao, FaseProc,CodEmpresa,NroFilial,CodTipoPessoa,NroMatrExterno,NroSeql)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If

            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If


        ' This table copies the RGL_GRAF_MOV_TRAB layout under the separate constraint name
        ' PK_GRFTRABT.
        If fSeJaExisteTabela("RGL_GRAF_MOV_TRAB_TMP") = False Then
            vProcess = "Criando RGL_GRAF_MOV_TRAB_TMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_TRAB_TMP ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0, True) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "NomeColab " & fTpDado(STRING_, 70) &
                "CodLotacao " & fTpDado(STRING_, 17)
            vSQL &= "Constraint PK_GRFTRABT "
            vSQL &= "Primary Key(NroEstacao, CodEmpresa,CodPessoa,NroFilial)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If

        ' Compared with RGL_GRAF_AFASTAMENTO_TMP, the key uses CodQuebra where that table uses
        ' TipoAfastamento. ValorFinanc is a FLOAT_NUMBER built without a size argument.
        If fSeJaExisteTabela("RGL_GRAF_MOVIMENTO_TMP") = False Then
            vProcess = "Criando RGL_GRAF_MOVIMENTO_TMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOVIMENTO_TMP ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "CodRelatorio " & fTpDado(STRING_, 8, True) &
                "TipoRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraLotacao " & fTpDado(INTEGER_INTEGER, 0) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodLotacao " & fTpDado(STRING_, 17, True) &
                "CodGPS " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodArea " & fTpDado(STRING_, 17, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0, True) &
                "Competencia " & fTpDado(LONG_INTEGER, 0, True) &
                "CodQuebra " & fTpDado(LONG_INTEGER, 0, True) &
                "DenomQuebra " & fTpDado(STRING_, 50) &
                "ValorInteiro " & fTpDado(LONG_INTEGER, 0) &
                "ValorFinanc " & fTpDado(FLOAT_NUMBER)
            vSQL &= "Constraint PK_GRFMOVTOT "
            vSQL &= "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,CodQuebra,Competencia,CodPessoa)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If

        ' GRAF_FINANCEIRO_TMP repeats the RGL_GRAF_MOVIMENTO_TMP layout exactly, differing only in
        ' table and constraint names.
        If fSeJaExisteTabela("GRAF_FINANCEIRO_TMP") = False Then
            vProcess = "Criando GRAF_FINANCEIRO_TMP"
            vSQL = "CREATE " & mTableComplemento & " TABLE GRAF_FINANCEIRO_TMP ("
            vSQL &= "NroEstacao " & fTpDado(LONG_INTEGER, 0, True) ' Campo para Correção no Oracle, que nao permite NULL na Criação
            vSQL &= "CodEmpresa " & fTpDado(STRING_, 3, True) &
                "CodRelatorio " & fTpDado(STRING_, 8, True) &
                "TipoRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraRelatorio " & fTpDado(INTEGER_INTEGER, 0) &
                "TipoQuebraLotacao " & fTpDado(INTEGER_INTEGER, 0) &
                "NroFilial " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodLotacao " & fTpDado(STRING_, 17, True) &
                "CodGPS " & fTpDado(INTEGER_INTEGER, 0, True) &
                "CodArea " & fTpDado(STRING_, 17, True) &
                "CodPessoa " & fTpDado(LONG_INTEGER, 0, True) &
                "Competencia " & fTpDado(LONG_INTEGER, 0, True) &
                "CodQuebra " & fTpDado(LONG_INTEGER, 0, True) &
                "DenomQuebra " & fTpDado(STRING_, 50) &
                "ValorInteiro " & fTpDado(LONG_INTEGER, 0) &
                "ValorFinanc " & fTpDado(FLOAT_NUMBER)
            vSQL &= "Constraint PK_GRFFINANCT "
            vSQL &= "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,CodQuebra,Competencia,CodPessoa)"
            If mClasseBD = BD_ORACLE Then
                vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                vSQL += ")"
            End If
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If


        ' The row for version '7770' and service 859 is deleted before it is inserted, so a rerun
        ' leaves a single control record for this service.
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 859"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        ' The INSERT names no columns, so its values must follow the table's own column order:
        ' Versao, NroServico, then a date. Today's date is formatted dd/mm/yyyy and passed with
        ' mClasseBD to CR_fFormatDataEdit, which produces the literal for the current database.
        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL &= " VALUES "
        vSQL &= "("
        vSQL &= "'7770'"
        vSQL &= ",859"
        vSQL &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy"), mClasseBD)
        vSQL &= ")"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack859 = ""

' The normal path and the path where the user declines to continue both end here, so the progress
' window is closed either way.
SaidaFunction:
        oProg.CR_Termina()
        Exit Function

TrataErro:

        ' vProcess keeps the last label that was set. A failing DELETE or INSERT into
        ' SIS_CONTROLE_SERVICO is therefore reported under the last table-creation label, followed
        ' by the SQL that actually failed.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & (vbCrLf & "Processo: " & vProcess & vbCrLf & vSQL)

        ' Yes resumes at the statement after the failing one, so later tables are still created.
        ' No stores the message as the result and leaves through SaidaFunction.
        If MsgBox6(mMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack859 = mMsgErro
        Resume SaidaFunction

    End Function

    ''' <summary>
    ''' Converts EML_EMAIL_ENVIO and HIST_EML_EMAIL_ENVIO to the new column layout. It returns an
    ''' empty string on success, the tablespace message, the first non-empty result of fSvcPack836
    ''' or fSvcPack875, or the error handler's text.
    ''' </summary>
    Public Function fSvcPack860() As String
        On Error GoTo TrataErro
        'Declaração de variaveis
        Dim vSQL As String = ""
        Dim vProcess As String = ""
        Dim InxPrc As Short
        Dim vTabAux As String = ""
        Dim mMsgErro As String = ""
        Dim vEtapa As String = ""
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""
        Dim vResVersao As String
        Dim vDataVersaoAtual As Date

        'FIM DA VARIAVEL DE TRABALHO


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 860"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' There is no per-step division here, so vProgTotal stays 100. The first progress update
        ' already reports 100, and each Executa call receives that same value.
        Dim vProgTotal As Double = 100
        Dim vPessoa As Long
        InxPrc = 0

        oProg.CR_SetProgresso("Verificação", vProgTotal * 1)
        DoEvents6()


        If mClasseBD = BD_ORACLE And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcess = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        'INICIALIZAR  VARIAVEL
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        'INICIO DAS CRIACOES/ALTERACOES DE TABELA
        Dim SeQQuer As ADODB.Recordset
        Dim SeQuer1 As ADODB.Recordset
        Dim bBackup As Boolean = False
        Dim xNroTabela As Short
        Dim vTabela As String = ""

        ' A missing eeeConteudo1 column makes this routine run fSvcPack836 first; a non-empty
        ' result from it becomes this function's result and ends the run.
        If fSeJaExisteColuna("EML_EMAIL_ENVIO", "eeeConteudo1") = False Then
            fSvcPack860 = fSvcPack836()
            If fSvcPack860 <> "" Then GoTo SaidaFunction
        End If

        ' An eeeOrigem column of type adVarChar marks the table as already converted. Everything
        ' after this point, including fSvcPack875 and the control record for 860, is then skipped.
        If fgetTypeColuna("EML_EMAIL_ENVIO", "eeeOrigem").Equals(ADODB.DataTypeEnum.adVarChar) Then
            'Já rodado
            GoTo SaidaFunction
        End If

        'Antes de Remodelar verificar, se existe tabela temporaria.  

        vTabela = "EML_EMAIL_ENVIO_T"

        ' Leftover _T tables are removed so the CREATE in the loop below does not meet an existing
        ' table of the same name. These drops bypass Executa.
        If fSeJaExisteTabela(vTabela) = True Then
            vSQL = "DROP TABLE " & vTabela
            SeQQuer = mHdlADO.Execute(vSQL, , 0)
        End If

        vTabela = "HIST_EML_EMAIL_ENVIO_T"

        If fSeJaExisteTabela(vTabela) = True Then
            vSQL = "DROP TABLE " & vTabela
            SeQQuer = mHdlADO.Execute(vSQL, , 0)
        End If


        vTabela = ""

        'Verificando se Tabela Esta vazia no Origem
        vSQL = "SELECT * FROM EML_EMAIL_ENVIO "
        ' Both recordsets stay open and are read again at InserteBase to decide whether each
        ' table's rows need copying. bBackup becomes True if either table has at least one row.
        SeQQuer = mHdlADO.Execute(vSQL, , 0)

        If SeQQuer.EOF = False Then
            bBackup = True
        End If

        vSQL = "SELECT * FROM HIST_EML_EMAIL_ENVIO "
        SeQuer1 = mHdlADO.Execute(vSQL, , 0)

        If SeQuer1.EOF = False Then
            bBackup = True
        End If

        ' With rows present, the order is: create both _T tables in the new layout, copy each
        ' original into its _T, drop the originals, recreate the originals in the new layout, copy
        ' the rows back and drop the _T tables. With both tables empty, control falls straight
        ' into InserteBase, which drops the originals so the loop recreates them with nothing to
        ' copy.
        If bBackup = True Then ' Apenas faz Move se a tabela origem estiver com Registros
            GoTo PreparaUpdate
        End If

InserteBase:
        ' vEtapa is only set from here on, so errors raised before this point carry an empty stage
        ' in the message.
        vEtapa = "insters 860"

        ' INSERT ... SELECT * matches columns by position, so the old rows must line up with the
        ' column order and count of the new _T table.
        If SeQQuer.EOF = False Then
            vSQL = "INSERT INTO EML_EMAIL_ENVIO_T select * from EML_EMAIL_ENVIO"
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If
        ' The original is dropped even when it was empty, because the loop below recreates it
        ' under the same name.
        vSQL = "DROP TABLE EML_EMAIL_ENVIO"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        If SeQuer1.EOF = False Then
            vSQL = "INSERT INTO HIST_EML_EMAIL_ENVIO_T select * from HIST_EML_EMAIL_ENVIO"
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
        End If
        vSQL = "DROP TABLE HIST_EML_EMAIL_ENVIO"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

PreparaUpdate:

        ' vTabela comes from the loop index and bBackup. For example, xNroTabela = 2 with bBackup
        ' True gives HIST_EML_EMAIL_ENVIO_T, and xNroTabela = 1 with bBackup False gives
        ' EML_EMAIL_ENVIO.
        For xNroTabela = 1 To 2 Step 1
            vTabela = If(xNroTabela = 2, "HIST_", "") & "EML_EMAIL_ENVIO" & If(bBackup = True, "_T", "")
            If fSeJaExisteTabela(vTabela) = False Then
                vProcess = "Criando " & vTabela

                vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabela & "("

                vSQL &= "eeeID " & fTpDado(LONG_INTEGER, 0, True)
                vSQL &= "eeecodEmp " & fTpDado(STRING_, 3, True)
                vSQL &= "eeeNroFil " & fTpDado(INTEGER_INTEGER, 0, True)
                vSQL &= "eeedtInc " & fTpDado(DATE_DATE, 0, True)
                vSQL &= "eeedtEnvio " & fTpDado(DATE_DATE, 0)
                vSQL &= "eeedtRecebido " & fTpDado(DATE_DATE, 0)
                vSQL &= "eeeOrigem " & fTpDado(STRING_, 15)
                vSQL &= "eeeSmtp " & fTpDado(STRING_, 250)
                vSQL &= "eeeSmtpPass " & fTpDado(STRING_, 70)
                vSQL &= "eeePort " & fTpDado(LONG_INTEGER, 0, True)
                vSQL &= "eeeSsl " & fTpDado(INTEGER_INTEGER, 0, True)
                vSQL &= "eeeRemetente " & fTpDado(STRING_, 250)
                vSQL &= "eeeRemetenteNome " & fTpDado(STRING_, 250)
                vSQL &= "eeeDestinatario " & fTpDado(STRING_, 250)
                vSQL &= "eeeCopiaCarbono " & fTpDado(STRING_, 250)
                vSQL &= "eeeCopiaCarbonoOculto " & fTpDado(STRING_, 250)
                vSQL &= "eeeAssunto " & fTpDado(STRING_, 250)
                vSQL &= "eeeConteudo1 " & fTpDado(STRING_, 250)
                vSQL &= "eeeConteudo2 " & fTpDado(STRING_, 250)
                vSQL &= "eeeConteudo3 " & fTpDado(STRING_, 250)
                vSQL &= "eeeConteudo4 " & fTpDado(STRING_, 250)
                vSQL &= "eeeAnexos " & fTpDado(STRING_, 250)
                vSQL &= "eeeUsuario " & fTpDado(STRING_, 70)
                vSQL &= "eeeEstacao " & fTpDado(LONG_INTEGER, 0, True)
                vSQL &= "eeeRetorno " & fTpDado(STRING_, 250)
                vSQL &= "eeeStatus " & fTpDado(INTEGER_INTEGER, 0)

                ' The checked table is the opposite of the one being created. While creating the
                ' _T copies it inspects EML_EMAIL_ENVIO, and while recreating the originals it
                ' inspects EML_EMAIL_ENVIO_T, so eeeCodAssinatura is added only when that table
                ' already carries it.
                If fSeJaExisteColuna("EML_EMAIL_ENVIO" & If(bBackup = True, "", "_T"), "eeeCodAssinatura") = True Then
                    vSQL &= "eeeCodAssinatura " & fTpDado(LONG_INTEGER, 0, False, 4)
                    vSQL &= " "
                End If

                ' The constraint name is PK_ plus the table name, so the copies and the originals
                ' get distinct names such as PK_EML_EMAIL_ENVIO_T and PK_EML_EMAIL_ENVIO.
                vSQL &= "Constraint PK_" & vTabela & " "
                vSQL &= "Primary Key(eeeID, eeedtInc, eeeEstacao)"

                If mClasseBD = BD_ORACLE Then
                    vSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                    vSQL &= ") TABLESPACE " & gsTSDADOS
                Else
                    vSQL += ")"
                End If
                Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
            End If
        Next

        ' bBackup is cleared before jumping back, so the second pass through PreparaUpdate creates
        ' the unsuffixed tables and this jump is not taken again.
        If bBackup = True Then
            bBackup = False
            GoTo InserteBase ' Apenas faz Move se a tabela origem estiver com Registros
        End If

        ' On the backup path EML_EMAIL_ENVIO_T is still present at this point. Any rows are copied
        ' back into the newly created tables, and then both _T tables are dropped.
        If fSeJaExisteTabela("EML_EMAIL_ENVIO_T") Then

            'Verificando se Tabela Esta vazia no Origem
            vSQL = "SELECT * FROM EML_EMAIL_ENVIO_T "
            SeQQuer = mHdlADO.Execute(vSQL, , 0)

            If SeQQuer.EOF = False Then
                vSQL = "INSERT INTO EML_EMAIL_ENVIO select * from EML_EMAIL_ENVIO_T"
                Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
            End If

            vSQL = "SELECT * FROM HIST_EML_EMAIL_ENVIO_T "
            SeQuer1 = mHdlADO.Execute(vSQL, , 0)

            If SeQuer1.EOF = False Then
                vSQL = "INSERT INTO HIST_EML_EMAIL_ENVIO select * from HIST_EML_EMAIL_ENVIO_T"
                Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
            End If

            vSQL = "DROP TABLE EML_EMAIL_ENVIO_T"
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)
            vSQL = "DROP TABLE HIST_EML_EMAIL_ENVIO_T"
            Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        End If

        ' fSvcPack875 runs after the conversion; a non-empty result ends the function before
        ' service 860 is recorded.
        fSvcPack860 = fSvcPack875()
        If fSvcPack860 <> "" Then GoTo SaidaFunction

        ' As in service 859, the delete-then-insert pair keeps one control row for version '7770'
        ' and service 860.
        vSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 860"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        vSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        vSQL &= " VALUES "
        vSQL &= "("
        vSQL &= "'7770'"
        vSQL &= ",860"
        vSQL &= "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy"), mClasseBD)
        vSQL &= ")"
        Executa(vSQL, vTabAux, InxPrc, vProcess, vProgTotal)

        oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack860 = ""

SaidaFunction:
        oProg.CR_Termina()
        Exit Function

TrataErro:

        ' vEtapa is placed between the error number and the description. It holds 'insters 860'
        ' once InserteBase has been reached and is empty before that.
        mMsgErro = "(" & Err.Number & ")-" & vEtapa & Err.Description & (vbCrLf & "Processo: " & vProcess & vbCrLf & vSQL)

        ' Yes resumes after the failing statement, even in the middle of the copy and drop
        ' sequence. No returns the message and closes the progress window through SaidaFunction.
        If MsgBox6(mMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        fSvcPack860 = mMsgErro
        Resume SaidaFunction

    End Function
End Module
