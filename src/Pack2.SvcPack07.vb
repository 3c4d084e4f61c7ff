' Brings the database schema up to service pack 7 and records that version in DB_VERSAO, all
' inside one function that walks an ordered list of steps. Each step checks whether a table or
' column already exists. If work is needed, it builds a CREATE TABLE or ALTER TABLE text from
' fTpDado fragments and the clause strings filled by InicializaVariaveis, pushes its own step
' number on stTabelas and jumps to SvcPack_SQL. That block runs the text through mHdlADO and
' advances the oProg bar, then pops the number and jumps to the label of the following step, so
' steps always run in file order. Any error lands in TrataErro, where the user either continues
' with the next statement or stops with the error text as the result.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Returns an empty string after the last step, the tablespace message if the dialog was not
    ''' confirmed, or the formatted error text when the user declines to continue; errors reach the
    ''' caller only as this text.
    ''' </summary>
    Function fSvcPack07() As String

        'Variaveis de Trabalho
        Dim sComando As String
        ' Caption of the current step, set before each statement so the progress bar and TrataErro
        ' both name the step in progress.
        Dim sDenominacao As String
        ' Built only in TrataErro and then used both as the prompt text and, if the user stops, as
        ' the function result.
        Dim sMsgErro As String
        Dim sFP As String

        Dim iElemento As Short
        ' InStr positions used only to cut the table name out of a CREATE statement at
        ' SvcPack_SQL.
        Dim iPos_Create, iPos_Parent As Short
        Dim sNomeTabela As String

        'Constantes controladoras
        Dim sInc As String
        ' sInc, sAlt, sAP and sFP are filled only by InicializaVariaveis; ALTERs that add columns
        ' put sInc & sAP before the column list, ALTERs on columns that already exist use sAlt &
        ' sAP, and both end with sFP.
        Dim sAlt As String
        Dim sAP As String

        ' Carries the number of the step just queued from the step block to SvcPack_Proxima; every
        ' push is followed by a jump that pops it, so it holds at most one value at a time.
        Dim stTabelas As New Stack(Of Integer)

        On Error GoTo TrataErro

        ' Inicializacao de Variaveis
        sComando = "" : sDenominacao = ""
        sNomeTabela = "" : sMsgErro = ""
        sInc = "" : sAlt = ""
        sAP = "" : sFP = ""

        ' Prepares the progress window's title and process caption before the first
        ' CR_SetProgresso call shows it.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #7"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Depending on your disk speed, adjust the
        ' multiplier to optimize the progress bar
        Dim Multiplier As Double = 100 / 22
        ' Counts statements actually executed, not steps checked, and drives the bar position at
        ' SvcPack_SQL.
        Dim ProgCounterCtl As Short = 0

        ' The bar starts at one Multiplier (100 / 22) before any statement runs.
        oProg.CR_SetProgresso("Verificação", CShort(Multiplier * 1))
        ' Lets the window repaint before the checks start, since the rest of the function runs on
        ' the same thread.
        VB6Methods.DoEvents6()

        ' Nao acrescentar comandos DLL e UPDATE...somente CREATE e ALTER TABLE...

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sDenominacao = "Solicitação Tablespaces"
            ' Modal dialog; its outcome comes back through gfTSStatus rather than a return value.
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' Leaves before InicializaVariaveis and before any SQL, so the database is
                ' unchanged and the progress window is closed.
                fSvcPack07 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' The ALTER steps append sAlt, sInc, sAP and sFP, so this call
        ' must come before the first step.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        '----
        ' Alteracoes da versao 67 I1
        '-------------------------------------
        If fSeJaExisteColuna("REM_CONTROLE_CALCULO", "SelCodLotacao") Then
            ' Like the other sAlt steps, this runs only when the column exists and repeats
            ' on every rerun.
            sDenominacao = "Alterando REM_CONTROLE_CALCULO"
            ' The text assembled here is "ALTER TABLE REM_CONTROLE_CALCULO" + sAlt + sAP + column
            ' name + type fragment + sFP, the same shape every ALTER step below uses.
            sComando = "ALTER TABLE REM_CONTROLE_CALCULO"
            sComando = sComando & sAlt & sAP
            sComando = sComando & "SelCodLotacao " & fTpDado(10, 50, False, 2)
            sComando = sComando & sFP
            ' The pushed number matches Case 1 in SvcPack_Proxima, which resumes at the next label
            ' after the statement runs.
            stTabelas.Push(1)
            GoTo SvcPack_SQL
        End If
' Each label is the re-entry point reached from SvcPack_Proxima once the previous step's statement
' has run, and it is also reached by fall-through when that step was skipped.
VolltabelaIniciando_DOCUMENTO_GRUPO:
        ' Criacao de tabelas 

        If fSeJaExisteTabela("DOCUMENTO_GRUPO") = False Then
            ' CREATE steps run only when the table is missing, so a rerun skips them; a table that
            ' already exists is left as it is, whatever its columns.
            sDenominacao = "Criando DOCUMENTO_GRUPO"
            ' The "CREATE " & mTableComplemento & " TABLE" prefix must stay exactly like this,
            ' because SvcPack_SQL searches for the same text to find the table name.
            sComando = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_GRUPO ("
            ' In CREATE steps the third fTpDado argument is True only for primary-key columns, and
            ' the fourth is 0 for every column.
            sComando = sComando & "CodGrupo " & fTpDado(10, 10, True, 0)
            sComando = sComando & "Denominacao " & fTpDado(10, 70, False, 0)
            sComando = sComando & "Constraint PK_DOCCOLGRUPO "
            sComando = sComando & "Primary Key(CodGrupo)"
            ' For class 1 the text ends "Primary Key(CodGrupo) USING INDEX TABLESPACE " +
            ' gsTSINDEX + ") TABLESPACE " + gsTSDADOS, so the column list closes after the index
            ' clause; other classes close it right after the key.
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            ' Case 2 resumes at DOCUMENTO_DETALHE, so DOCUMENTO_GRUPO is always created before its
            ' detail table is checked.
            stTabelas.Push(2)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_DOCUMENTO_DETALHE:
        If fSeJaExisteTabela("DOCUMENTO_DETALHE") = False Then
            sDenominacao = "Criando DOCUMENTO_DETALHE"
            sComando = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_DETALHE ("
            sComando = sComando & "CodGrupo " & fTpDado(10, 10, True, 0)
            sComando = sComando & "CodDocumento " & fTpDado(10, 10, True, 0)
            sComando = sComando & "Denominacao " & fTpDado(10, 70, False, 0)
            sComando = sComando & "CodIdentificacao " & fTpDado(10, 10, False, 0)
            sComando = sComando & "Localizacao " & fTpDado(10, 250, False, 0)
            sComando = sComando & "Constraint PK_DOCCOLDETALH "
            ' Composite key; both CodGrupo and CodDocumento were passed True to fTpDado above.
            sComando = sComando & "Primary Key(CodGrupo,CodDocumento)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(3)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_DOCUMENTO_PARAMETROS:
        If fSeJaExisteTabela("DOCUMENTO_PARAMETROS") = False Then
            sDenominacao = "Criando DOCUMENTO_PARAMETROS"
            ' Same layout as the two tables before it: text key, text description and a 250-length
            ' text column, with its own constraint name.
            sComando = "CREATE " & mTableComplemento & " TABLE DOCUMENTO_PARAMETROS ("
            sComando = sComando & "TipoArquivo " & fTpDado(10, 10, True, 0)
            sComando = sComando & "Denominacao " & fTpDado(10, 70, False, 0)
            sComando = sComando & "ProgramaVisualizador " & fTpDado(10, 250, False, 0)
            sComando = sComando & "Constraint PK_DOCCOLPARAM "
            sComando = sComando & "Primary Key(TipoArquivo)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(4)
            GoTo SvcPack_SQL
        End If
        '-------------------------------------

        '-------------------------------------
        ' Alteracoes de Tabelas

        '----
VolltabelaIniciando_CES_CARGO:
        ' CES_CARGO gets three separate steps, each guarded by its own column, so a table that
        ' already has some of them only receives the missing ones.
        If fSeJaExisteColuna("CES_CARGO", "IdCotaMenorAprendiz") = False Then
            sDenominacao = "Alterando CES_CARGO"
            sComando = "ALTER TABLE CES_CARGO"
            sComando = sComando & sInc & sAP
            ' A single added column passes 4 as the last fTpDado argument, while sAlt steps pass
            ' 2.
            sComando = sComando & "IdCotaMenorAprendiz " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(5)
            GoTo SvcPack_SQL
        End If
        '----
VolltabelaIniciando_CES_CARGO2:
        If fSeJaExisteColuna("CES_CARGO", "IdCargo1") = False Then
            sDenominacao = "Alterando CES_CARGO"
            sComando = "ALTER TABLE CES_CARGO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "IdCargo1 " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(6)
            GoTo SvcPack_SQL
        End If
        '----
VolltabelaIniciando_CES_CARGO3:
        If fSeJaExisteColuna("CES_CARGO", "IdCargo2") = False Then
            sDenominacao = "Alterando CES_CARGO"
            sComando = "ALTER TABLE CES_CARGO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "IdCargo2 " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(7)
            GoTo SvcPack_SQL
        End If
        '----
VolltabelaIniciando_EQUIPAMENTO:
        ' Only eqiLimAereo025 is checked, but all twenty columns are added in one statement; if
        ' that first column exists, the whole group is skipped.
        If fSeJaExisteColuna("EQUIPAMENTO", "eqiLimAereo025") = False Then
            sDenominacao = "Alterando EQUIPAMENTO"
            sComando = "ALTER TABLE EQUIPAMENTO"
            sComando = sComando & sInc & sAP
            ' Within one multi-column ALTER, every column but the last passes 3 and the final
            ' column passes 4; a column added to this list must keep that order.
            sComando = sComando & "eqiLimAereo025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimAereo160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "eqiLimOsseo160 " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(8)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_SAU_EXAME_AUDIOMETRICO:
        ' Guarded only by seaODLimAereo120, and all the columns go in one ALTER, so this whole
        ' group moves the progress bar by a single Multiplier.
        If fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaODLimAereo120") = False Then
            sDenominacao = "Alterando SAU_EXAME_AUDIOMETRICO"
            sComando = "ALTER TABLE SAU_EXAME_AUDIOMETRICO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "seaODLimAereo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereo160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseo160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereo160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseo120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseo160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoM160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimAereoA160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoM160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaODLimOsseoA160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoM160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimAereoA160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoM160 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA025 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA05 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA10 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA20 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA30 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA40 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA60 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA80 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA120 " & fTpDado(3, 0, False, 3)
            sComando = sComando & "seaOELimOsseoA160 " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(9)
            GoTo SvcPack_SQL
        End If

VolltabelaIniciando_TRN_EVENTO:
        ' Single added column, with the same type code 7 used for pcaNotaConcurso below.
        If fSeJaExisteColuna("TRN_EVENTO", "eveHorasEvento") = False Then
            sDenominacao = "Alterando TRN_EVENTO"
            sComando = "ALTER TABLE TRN_EVENTO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "eveHorasEvento " & fTpDado(7, 0, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(10)
            GoTo SvcPack_SQL
        End If
        '----
VolltabelaIniciando_CAD_MUNICIPIO:
        ' The only key in this file built from type code 4 instead of a text type.
        If fSeJaExisteTabela("CAD_MUNICIPIO") = False Then
            sDenominacao = "Criando CAD_MUNICIPIO"
            sComando = "CREATE " & mTableComplemento & " TABLE CAD_MUNICIPIO ("
            sComando = sComando & "Codigo " & fTpDado(4, 0, True, 0)
            sComando = sComando & "Denominacao " & fTpDado(10, 70, False, 0)
            sComando = sComando & "Estado " & fTpDado(10, 2, False, 0)
            sComando = sComando & "Constraint PK_CADMUNICIPIO "
            sComando = sComando & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(11)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_FORMATRN:
        ' FORMATRN, METODTEC and TIPOTRN are built with identical column lists; only the table and
        ' constraint names differ between the three steps.
        If fSeJaExisteTabela("FORMATRN") = False Then
            sDenominacao = "Criando FORMATRN"
            sComando = "CREATE " & mTableComplemento & " TABLE FORMATRN ("
            sComando = sComando & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sComando = sComando & "cadDenominacao " & fTpDado(10, 50, False, 0)
            sComando = sComando & "cadReserva " & fTpDado(10, 20, False, 0)
            sComando = sComando & "Constraint PK_FORMATRN "
            sComando = sComando & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(12)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_METODTEC:
        If fSeJaExisteTabela("METODTEC") = False Then
            sDenominacao = "Criando METODTEC"
            sComando = "CREATE " & mTableComplemento & " TABLE METODTEC ("
            sComando = sComando & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sComando = sComando & "cadDenominacao " & fTpDado(10, 50, False, 0)
            sComando = sComando & "cadReserva " & fTpDado(10, 20, False, 0)
            sComando = sComando & "Constraint PK_METODTEC "
            sComando = sComando & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(13)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_TIPOTRN:
        If fSeJaExisteTabela("TIPOTRN") = False Then
            sDenominacao = "Criando TIPOTRN"
            sComando = "CREATE " & mTableComplemento & " TABLE TIPOTRN ("
            sComando = sComando & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sComando = sComando & "cadDenominacao " & fTpDado(10, 50, False, 0)
            sComando = sComando & "cadReserva " & fTpDado(10, 20, False, 0)
            sComando = sComando & "Constraint PK_TIPOTRN "
            sComando = sComando & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = 1 Then
                sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
                sComando = sComando & ") TABLESPACE " & gsTSDADOS
            Else
                sComando = sComando & ")"
            End If
            stTabelas.Push(14)
            GoTo SvcPack_SQL
        End If
VolltabeaIniciando_TRN_CURSO:
        ' Adds three columns in one statement, guarded by the first only; the last column passes 4
        ' and the others 3.
        If fSeJaExisteColuna("TRN_CURSO", "crsFormaTreinamento") = False Then
            sDenominacao = "Alterando TRN_CURSO"
            sComando = "ALTER TABLE TRN_CURSO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "crsFormaTreinamento " & fTpDado(10, 10, False, 3)
            sComando = sComando & "crsMetodoTreinamento " & fTpDado(10, 10, False, 3)
            sComando = sComando & "crsTipoTreinamento " & fTpDado(10, 10, False, 4)
            sComando = sComando & sFP
            stTabelas.Push(15)
            GoTo SvcPack_SQL
        End If

        '----
VolltabelaIniciando_TRN_INSTRUTOR:
        ' This step runs when the column already exists rather than when it is missing, and it
        ' uses sAlt instead of sInc. Its guard stays true after it runs, so it is
        ' executed again on every pass of the update.
        If fSeJaExisteColuna("TRN_INSTRUTOR", "itrEndEMail") Then
            sDenominacao = "Alterando TRN_INSTRUTOR"
            sComando = "ALTER TABLE TRN_INSTRUTOR"
            sComando = sComando & sAlt & sAP
            sComando = sComando & "itrEndEMail " & fTpDado(10, 100, False, 2)
            sComando = sComando & sFP
            stTabelas.Push(16)
            GoTo SvcPack_SQL
        End If

        '----
VolltabelaIniciando_TRN_INSTRUTOR2:
        ' A separate step from itrEndEMail, so each column change is its own statement with its
        ' own progress tick and its own error prompt.
        If fSeJaExisteColuna("TRN_INSTRUTOR", "itrEndInternet") Then
            sDenominacao = "Alterando TRN_INSTRUTOR"
            sComando = "ALTER TABLE TRN_INSTRUTOR"
            sComando = sComando & sAlt & sAP
            sComando = sComando & "itrEndInternet " & fTpDado(10, 100, False, 2)
            sComando = sComando & sFP
            stTabelas.Push(17)
            GoTo SvcPack_SQL
        End If
        '----
VolltabelaIniciando_RES_PROC_SELETIVO:
        ' Adds one column, and only when the table does not have it yet.
        If fSeJaExisteColuna("RES_PROC_SELETIVO", "pslTotalVagas") = False Then
            sDenominacao = "Alterando RES_PROC_SELETIVO"
            sComando = "ALTER TABLE RES_PROC_SELETIVO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "pslTotalVagas " & fTpDado(3, 0, False, 4)
            sComando = sComando & sFP
            sComando = sComando
            stTabelas.Push(18)
            GoTo SvcPack_SQL
        End If

        '----
VolltabelaIniciando_PESSOA_CANDIDATO:
        ' Same single-column shape as the step above, on PESSOA_CANDIDATO.
        If fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaNotaConcurso") = False Then
            sDenominacao = "Alterando PESSOA_CANDIDATO"
            sComando = "ALTER TABLE PESSOA_CANDIDATO"
            sComando = sComando & sInc & sAP
            sComando = sComando & "pcaNotaConcurso " & fTpDado(7, 0, False, 4)
            sComando = sComando & sFP
            sComando = sComando
            stTabelas.Push(19)
            GoTo SvcPack_SQL
        End If

        '----
VolltabelaIniciando_SAU_PERFIL_PROF_LOTAC:
        ' Another sAlt step, so like the ones before it, it runs on every pass while
        ' spgDenomLotacao exists.
        If fSeJaExisteColuna("SAU_PERFIL_PROF_LOTAC", "spgDenomLotacao") Then
            sDenominacao = "Alterando SAU_PERFIL_PROF_LOTAC"
            sComando = "ALTER TABLE SAU_PERFIL_PROF_LOTAC"
            sComando = sComando & sAlt & sAP
            sComando = sComando & "spgDenomLotacao " & fTpDado(10, 70, False, 2)
            sComando = sComando & sFP
            stTabelas.Push(20)
            GoTo SvcPack_SQL
        End If
VolltabelaIniciando_default:
        ' Reached from Case 20 or by fall-through, so the version record is rewritten on every
        ' run, even when no schema step executed.
        sDenominacao = "Alterando DB_VERSAO"
        ' Removing any existing '7700SP7' row first means a rerun leaves one row for this version
        ' instead of a duplicate.
        sComando = "DELETE FROM DB_VERSAO WHERE dbvVersao = " & "'7700SP7'"
        stTabelas.Push(21)
        GoTo SvcPack_SQL
VoltaDefaultPosDelete:
        ' VALUES without a column list relies on DB_VERSAO taking the version code first and the
        ' date second, and on it having no other columns.
        sComando = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and passed with mClasseBD to CR_fFormatDataEdit,
        ' whose result becomes the date literal in the statement.
        sComando = sComando & "'7700SP7'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        stTabelas.Push(22)
        GoTo SvcPack_SQL

' Reached only through Case 22, after the INSERT has run or been skipped past via the error
' prompt.
VolltabelaIniciando_Fim:

        ' Total do Progresso (100% (10 * 10))
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' Finaliza a verificacao/alteracao
        fSvcPack07 = ""
' Shared exit for success and for an error the user chose not to continue past, so the progress
' window is always closed.
CRFim:
        CRRotinas.oProg.CR_Termina()
        Exit Function

TrataErro:
        ' For error 5 in "Criando CAD_MUNICIPIO" the text is "(5)-" + description, a line break,
        ' "Processo: Criando CAD_MUNICIPIO", a line break, and the full SQL text.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
        "Processo: " & sDenominacao & vbCrLf & sComando

        ' Yes resumes at the statement after the one that failed; after a failed Execute that is
        ' the code after mHdlADO.Execute, so the step still counts toward progress and the popped
        ' number moves on to the next step without retrying.
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        ' No makes the message the result and jumps to CRFim; the remaining steps and the pending
        ' stack entry are dropped.
        fSvcPack07 = sMsgErro
        Resume CRFim

SvcPack_SQL:

        ' sComando is handed to AtualizaPostgres before execution; what the variable holds after
        ' that call is what runs and what TrataErro shows.
        Call AtualizaPostgres(sComando)

        ' Runs on the mHdlADO connection; a failure raised here goes to TrataErro with
        ' sDenominacao and sComando still describing this step.
        mHdlADO.Execute(sComando)

        ' sSetPermiteStrNula is called only on mClasseBD = 0 and only for CREATE statements. The
        ' name is cut from the end of the prefix, with a length based on the first "(", so this
        ' depends on every CREATE starting with the same prefix.
        If mClasseBD = 0 Then
            ' Returns 0 for ALTER, DELETE and INSERT texts, so only the CREATE steps go on to the
            ' name cut.
            iPos_Create = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
            If iPos_Create <> 0 Then
                iPos_Parent = InStr(sComando, "(")
                ' With the prefix at position 1 and the first "(" at position p, Mid starts just
                ' after the prefix and takes p - 1 - prefix length characters; for a 13-character
                ' prefix and "(" at 28 it takes 14 characters, which Trim reduces to the table
                ' name.
                sNomeTabela = Trim(Mid(sComando, iPos_Create + Len("CREATE " & mTableComplemento & " TABLE"), iPos_Parent - iPos_Create - Len("CREATE " & mTableComplemento & " TABLE")))
                ' The extra parentheses make Visual Basic pass a temporary copy, so sNomeTabela
                ' cannot be changed through a ByRef parameter.
                Call sSetPermiteStrNula((sNomeTabela))
            End If
        End If

        ' Incremented only here, after a statement ran or its error was passed over with Yes.
        ProgCounterCtl = ProgCounterCtl + 1
        ' Each executed statement moves the bar by Multiplier, and skipped steps do not move it.
        ' With Multiplier 100 / 22, the 22nd executed statement passes 100.
        iElemento = oProg.CR_SetProgresso(sDenominacao, CShort(ProgCounterCtl * Multiplier))
        ' Repaints after each statement so the bar and caption keep up while the next check runs.
        VB6Methods.DoEvents6()

        ' Hands control to the dispatcher, which picks the next label from the number pushed by
        ' the step that just ran.
        GoTo SvcPack_Proxima
        '----------------

SvcPack_Proxima:
        ' Every path into SvcPack_SQL pushes first, so an empty stack would mean a jump without a
        ' step number; raising the error routes that case through the same TrataErro prompt.
        If stTabelas.Count = 0 Then Err.Raise(3)

        ' Case n jumps to the label that follows step n, so renumbering a step requires changing
        ' its Push and its Case together.
        Select Case stTabelas.Pop()
            Case 1 : GoTo VolltabelaIniciando_DOCUMENTO_GRUPO
            Case 2 : GoTo VolltabelaIniciando_DOCUMENTO_DETALHE
            Case 3 : GoTo VolltabelaIniciando_DOCUMENTO_PARAMETROS
            Case 4 : GoTo VolltabelaIniciando_CES_CARGO
            Case 5 : GoTo VolltabelaIniciando_CES_CARGO2
            Case 6 : GoTo VolltabelaIniciando_CES_CARGO3
            Case 7 : GoTo VolltabelaIniciando_EQUIPAMENTO
            Case 8 : GoTo VolltabelaIniciando_SAU_EXAME_AUDIOMETRICO
            Case 9 : GoTo VolltabelaIniciando_TRN_EVENTO
            Case 10 : GoTo VolltabelaIniciando_CAD_MUNICIPIO
            Case 11 : GoTo VolltabelaIniciando_FORMATRN
            Case 12 : GoTo VolltabelaIniciando_METODTEC
            Case 13 : GoTo VolltabelaIniciando_TIPOTRN
            Case 14 : GoTo VolltabeaIniciando_TRN_CURSO
            Case 15 : GoTo VolltabelaIniciando_TRN_INSTRUTOR
            Case 16 : GoTo VolltabelaIniciando_TRN_INSTRUTOR2
            Case 17 : GoTo VolltabelaIniciando_RES_PROC_SELETIVO
            Case 18 : GoTo VolltabelaIniciando_PESSOA_CANDIDATO
            Case 19 : GoTo VolltabelaIniciando_SAU_PERFIL_PROF_LOTAC
            Case 20 : GoTo VolltabelaIniciando_default
            Case 21 : GoTo VoltaDefaultPosDelete
            ' The last number, pushed by the INSERT, ends the walk at the label that sets the bar
            ' to 100.
            Case 22 : GoTo VolltabelaIniciando_Fim
        End Select
    End Function
End Module
