' Three schema update packs for the Sistema de Gestão de Desempenho database. Each one builds SQL
' statements and sends each statement through a shared tail block. The tail passes the statement
' to AtualizaPostgres, runs it on mHdlADO and advances the oProg progress bar. Control returns
' from the tail through a local stack: a step pushes its label number, jumps to the tail, and the
' tail pops that number and jumps back, much like GoSub. All three read module state (mHdlADO,
' mClasseBD, oLib, oProg, mTableComplemento, gsTSDADOS, gsTSINDEX, gfTSStatus). Each returns "" on
' success or a message describing why it stopped.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports CRLibFAD80
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods

Partial Module Pack1

    ''' <summary>
    ''' Adds columns to AVD_FICHA_PESSOA_HEADER, AVD_FICHA_PESSOA, WEB_AVALDESEMP_PARAMETRO and
    ''' AVD_NIVEL_HIERARQUICO, creates AVD_FICHA_PESSOA_COMPLEMENTO, and fills the new DataFim
    ''' column. Each step first checks for one of the columns it adds and is skipped when that
    ''' column exists, so a rerun skips work already done.
    ''' </summary>
    Public Function fSvcPack597() As String

        '*==================================================================================
        'Sub Modulo: Pack1.Bas
        'Objetivo..: Atualizar Base de dados
        'Sistema...: Sistema de Gestão de Desempenho
        '*==================================================================================

        '<VERSAO><DATA>04/02/2008</DATA><MOTIVO>SVC 597 - Atualizações estruturais</MOTIVO>
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim sAlt As String = ""
        Dim sMsg As String = ""
        Dim iPos As Short
        Dim iPos1 As Short
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim iProg As Short
        Dim lQtd As Double
        Dim rs As Recordset
        Dim iPrazo As Short
        ' Holds return points for the tail. Every Push comes right before a GoTo AddTabelaSvcPack,
        ' and the tail pops exactly one value per visit.
        Dim iStack As New Stack(Of Integer)

        ' Any runtime error from here on, including a failed SQL statement, goes to ErrorHandle,
        ' which can continue with the statement after the one that failed.
        On Error GoTo ErrorHandle

        Dim sNomeTabela As String = ""

        'Inicializa o indicador de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 597"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Progress added per executed statement; the tail reports iProg * lQtd, so the first
        ' statement reports 100, the second 200, and so on.
        lQtd = 100
        iProg = 0

        oProg.CR_SetProgresso("Verificação", CShort(lQtd * 1))
        DoEvents6()

        'Avisa que o SP necessita de Tablespace
        If mClasseBD = oLib.CR_nTipoBDOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack597 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Supplies sInc, sAP and sFP, which wrap every ALTER column list below: sInc and sAP after
        ' the table name, and sFP after the last column.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only FimAvalAuto is tested; when it exists, none of the three columns in this statement
        ' are added.
        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA_HEADER", "FimAvalAuto") Then
            sProcesso = "Alterando AVD_FICHA_PESSOA_HEADER"

            sSQL = "ALTER TABLE AVD_FICHA_PESSOA_HEADER" & sInc & sAP
            sSQL = sSQL & "FimAvalAuto " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "FimAvalGestor " & fTpDado(3, 0, False, 3)
            ' The last column of each ALTER list passes 4 where earlier ones pass 3, and sFP
            ' follows it.
            sSQL = sSQL & "FimAvalFinal " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            ' Return point 1. The tail pops it and jumps to label 01, so execution continues with
            ' the next step. Without the Push, the tail would raise error 3.
            iStack.Push(1)
            GoTo AddTabelaSvcPack
        End If

01:
        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA", "NotaAuto") Then
            sProcesso = "Alterando AVD_FICHA_PESSOA"

            sSQL = "ALTER TABLE AVD_FICHA_PESSOA" & sInc & sAP
            sSQL = sSQL & "NotaAuto " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "NotaGestor " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            iStack.Push(2)
            GoTo AddTabelaSvcPack
        End If

02:
        ' Finding the CodPessoa column stands in for a table-exists test; the CREATE runs only
        ' when the column is not found.
        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA_COMPLEMENTO", "CodPessoa") Then
            sProcesso = "Criando AVD_FICHA_PESSOA_COMPLEMENTO"

            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_PESSOA_COMPLEMENTO ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "Edicao " & fTpDado(oLib.CR_nTipoCampoTexto, 10, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "CodItem " & fTpDado(3, 0, True, 0) 'setar como not null para ficar consistente com postgres (og_init.sql)
            sSQL = sSQL & "TipoAvaliacao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "TipoComplemento " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NumeroSequencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "TextoSequencia " & fTpDado(oLib.CR_nTipoCampoTexto, 250, False, 0)

            ' The key covers nine columns, each declared with True as the third fTpDado argument.
            ' On Oracle the key index goes to gsTSINDEX and the table to gsTSDADOS, with the
            ' closing parenthesis placed before TABLESPACE.
            sSQL = sSQL & "Constraint PK_FIC_PES_CPT "
            sSQL = sSQL & "Primary Key(CodPessoa,Edicao,CodNivel,Periodo,CodCompetencia,CodItem,TipoAvaliacao,TipoComplemento,NumeroSequencia)"
            If mClasseBD = oLib.CR_nTipoBDOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            iStack.Push(3)
            GoTo AddTabelaSvcPack
        End If

03:
        ' The backfill below sits inside this If, so it runs only in the same run that adds
        ' DataFim and DataAntecedencia.
        If Not fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "DataFim") Then
            sProcesso = "Alterando WEB_AVALDESEMP_PARAMETRO"

            sSQL = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP
            sSQL = sSQL & "DataFim " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 3)
            sSQL = sSQL & "DataAntecedencia " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 4)
            sSQL = sSQL & sFP

            iStack.Push(4)
            GoTo AddTabelaSvcPack

04:
            ' Return point 4: reads every parameter row so that DataFim can be computed from that
            ' row's own start date and period length.
            sSQL = "SELECT Edicao, CodNivel, Periodo, Prazo, DataInicio FROM WEB_AVALDESEMP_PARAMETRO"
            ' rs stays open while each UPDATE in the loop runs through the same mHdlADO. Termina
            ' closes it.
            rs = mHdlADO.Execute(sSQL, , 0)
            Do While Not rs.EOF
                ' A null Prazo counts as 0 days. With Prazo 30, DataFim becomes DataInicio plus 30
                ' days; with a null Prazo, DataFim equals DataInicio.
                iPrazo = If(IsNull6(rs.Fields("Prazo").Value), 0, rs.Fields("Prazo").Value)
                sSQL = "UPDATE WEB_AVALDESEMP_PARAMETRO SET "
                ' The date is turned into a literal by oLib for the current mClasseBD, so the same
                ' UPDATE text suits the database in use.
                sSQL = sSQL & "DataFim = " & oLib.CR_fFormatDataEdit(DateAdd6("d", iPrazo, rs.Fields("DataInicio").Value), mClasseBD, "")
                sSQL = sSQL & " WHERE "
                ' The row is matched on Edicao, CodNivel and Periodo; Edicao is quoted as text and
                ' the other two are inserted as bare values.
                sSQL = sSQL & "Edicao = '" & rs.Fields("Edicao").Value & "'"
                sSQL = sSQL & " AND "
                sSQL = sSQL & "CodNivel = " & rs.Fields("CodNivel").Value
                sSQL = sSQL & " AND "
                sSQL = sSQL & "Periodo = " & rs.Fields("Periodo").Value

                ' Each row's UPDATE goes through the tail, so it is also sent to AtualizaPostgres
                ' and counts as one progress step. Return point 5 then advances the cursor.
                iStack.Push(5)
                GoTo AddTabelaSvcPack

05:
                rs.MoveNext()
            Loop
        End If

        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA_HEADER", "NotaMediaTecnica") Then
            sProcesso = "Alterando AVD_FICHA_PESSOA_HEADER"

            sSQL = "ALTER TABLE AVD_FICHA_PESSOA_HEADER" & sInc & sAP
            sSQL = sSQL & "NotaMediaTecnica " & fTpDado(oLib.CR_nTipoCampoNumero, 0, False, 4)
            sSQL = sSQL & sFP

            iStack.Push(6)
            GoTo AddTabelaSvcPack
        End If

06:
        ' Adds two weights together; only PesoMediaTecnica is tested.
        If Not fSeJaExisteColuna("AVD_NIVEL_HIERARQUICO", "PesoMediaTecnica") Then
            sProcesso = "Alterando AVD_NIVEL_HIERARQUICO"

            sSQL = "ALTER TABLE AVD_NIVEL_HIERARQUICO" & sInc & sAP
            sSQL = sSQL & "PesoMediaTecnica " & fTpDado(oLib.CR_nTipoCampoNumero, 0, False, 3)
            sSQL = sSQL & "PesoMediaAvaliacao " & fTpDado(oLib.CR_nTipoCampoNumero, 0, False, 4)
            sSQL = sSQL & sFP

            iStack.Push(7)
            GoTo AddTabelaSvcPack
        End If

07:
        'Atualiza Versão
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty string tells the caller that every step finished or was continued past.
        fSvcPack597 = ""

' Reached on normal completion or when the user declines to continue. AndAlso keeps rs.State from
' being read when no recordset was opened.
Termina:
        If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()

        'Termina o aplicativo de progresso
        rs = Nothing
        oProg.CR_Termina()
        Exit Function


' The message holds the error number and description, the current sProcesso and the statement
' being run. Yes resumes at the statement after the failure; if mHdlADO.Execute failed in the
' tail, the pop and return still happen and later steps still run. No ends the function and
' returns the message.
ErrorHandle:
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine
        sMsg = sMsg & "Processo: " & sProcesso & vbNewLine
        sMsg = sMsg & sSQL

        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            'Encerra tudo como erro
            fSvcPack597 = sMsg
            Resume Termina
        End If

' Reached only by GoTo after a Push. Code above it always leaves through Exit Function or Resume,
' so execution never falls into it.
AddTabelaSvcPack:

        'PostGres - SVCPACK
        AtualizaPostgres(sSQL)

        'Create / Alter - BDs
        mHdlADO.Execute(sSQL)

        ' Only for mClasseBD 0 and only for CREATE statements. The table name is cut out between
        ' the end of the "CREATE ... TABLE" prefix and the first "(", so it depends on the exact
        ' text these statements start with.
        If mClasseBD = 0 Then
            ' iPos and iPos1 are Short, so these positions must stay within the Short range.
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos1 = InStr(sSQL, "(")
                ' Example: if the prefix starts at 1, is 20 characters long and "(" is at 52, Mid
                ' takes 31 characters from position 21 (positions 21 to 51). Trim then removes the
                ' spaces around the table name.
                sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'LOG de Atualização
        iProg = iProg + 1
        ' iProg counts every statement run, including each UPDATE in the backfill loop.
        iPos = oProg.CR_SetProgresso(sProcesso, iProg * lQtd)
        DoEvents6()

        ' Every value pushed above (1 to 7) has a matching Case. A new step needs a new label, a
        ' new Push value and a new Case here.
        If iStack.Count = 0 Then Err.Raise(3)
        Select Case iStack.Pop
            Case 1
                GoTo 01
            Case 2
                GoTo 02
            Case 3
                GoTo 03
            Case 4
                GoTo 04
            Case 5
                GoTo 05
            Case 6
                GoTo 06
            Case 7
                GoTo 07
        End Select
    End Function


    ''' <summary>
    ''' Replaces the CLASSCAR entry in CARACTERISTICA_HEADER and creates the CLASSCAR table when it
    ''' is missing. It uses the same stack-and-tail flow, with SQLExec as the tail.
    ''' </summary>
    Public Function fSvcPack598() As String

        '*==================================================================================
        'Sub Modulo: Pack1.Bas
        'Objetivo..: Atualizar Base de dados
        'Sistema...: Sistema de Gestão de Desempenho
        '*==================================================================================

        '<VERSAO><DATA>07/04/2008</DATA><MOTIVO>SVC 598 - Atualizações estruturais</MOTIVO>
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim sAlt As String = ""
        Dim sMsg As String = ""
        Dim iPos As Short
        Dim iPos1 As Short
        Dim sInc As String = ""
        Dim sNomeTabela As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim iProg As Short
        Dim lQtd As Double
        Dim iStack As New Stack(Of Integer)

        On Error GoTo ErrorHandle

        'Inicializa o indicador de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 598"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' At most three statements run, so the steps report about 33.3, 66.7 and 100; the initial
        ' CShort gives 33.
        lQtd = 100 / 3
        iProg = 0

        oProg.CR_SetProgresso("Verificação", CShort(lQtd * 1))
        DoEvents6()

        'Avisa que o SP necessita de Tablespace
        If mClasseBD = oLib.CR_nTipoBDOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack598 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sProcesso = "Atualizando Características..."

        ' The delete and the insert run on every call, so a rerun still leaves a single CLASSCAR
        ' header row rather than a duplicate.
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='CLASSCAR'"
        iStack.Push(1)
        GoTo SQLExec
        'Case 1
01:
        ' No column list is given, so the four values fill the table's columns in their defined
        ' order.
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('CLASSCAR','Classificação de Cargos',1,NULL)"
        iStack.Push(2)
        GoTo SQLExec
        'Case 2
02:
        ' Only the table check guards this step; the key column cadCodDetAssunto is declared with
        ' True.
        If fSeJaExisteTabela("CLASSCAR") = False Then
            sProcesso = "Criando CLASSCAR"

            sSQL = "CREATE " & mTableComplemento & " TABLE CLASSCAR ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(oLib.CR_nTipoCampoTexto, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(oLib.CR_nTipoCampoTexto, 50, True, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(oLib.CR_nTipoCampoTexto, 20, False, 0)

            sSQL = sSQL & "Constraint PK_CLASSCAR "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If mClasseBD = oLib.CR_nTipoBDOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            iStack.Push(3)
            GoTo SQLExec
        End If
        'Case 3
03:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack598 = ""

' No recordset is used in this function, so only the progress window needs closing.
Termina:
        'Termina o aplicativo de progresso
        oProg.CR_Termina()
        Exit Function

' Works the same as in fSvcPack597: Yes continues after the failing statement, and No returns the
' message.
ErrorHandle:
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine
        sMsg = sMsg & "Processo: " & sProcesso & vbNewLine
        sMsg = sMsg & sSQL

        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            'Encerra tudo como erro
            fSvcPack598 = sMsg
            Resume Termina
        End If

' Shared tail: AtualizaPostgres first, then the statement on mHdlADO, then progress and a jump
' back to the popped label.
SQLExec:

        'PostGres - SVCPACK
        AtualizaPostgres(sSQL)

        'Create / Alter - BDs
        mHdlADO.Execute(sSQL)

        ' For mClasseBD 0, CREATE statements have their table name extracted with the same
        ' position arithmetic as in fSvcPack597 and passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos1 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'LOG de Atualização
        iProg = iProg + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iProg * lQtd)
        DoEvents6()

        ' Return points 1 to 3 map to labels 01 to 03; an empty stack raises error 3.
        If iStack.Count = 0 Then Err.Raise(3)
        Select Case iStack.Pop
            Case 1
                GoTo 01
            Case 2
                GoTo 02
            Case 3
                GoTo 03
        End Select
    End Function


    ''' <summary>
    ''' Drops ESPELHO_CADASTRO and ESPELHO_CADASTRO_HIST if they exist, then creates both with the
    ''' layouts below. Any rows they held are lost.
    ''' </summary>
    Public Function fSvcPack599() As String
        '*==================================================================================
        'Sub Modulo: Pack1.Bas
        'Objetivo..: Atualizar Base de dados
        'Sistema...: Sistema de Gestão de Desempenho
        '*==================================================================================

        '<VERSAO><DATA>30/04/2008</DATA>
        Dim sSQL As String = ""
        Dim sProcesso As String = ""
        Dim sAlt As String = ""
        Dim sMsg As String = ""
        Dim iPos As Short
        Dim iPos1 As Short
        Dim sInc As String = ""
        Dim sNomeTabela As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        Dim iProg As Short
        Dim lQtd As Double
        Dim iStack As New Stack(Of Integer)

        On Error GoTo ErrorHandle

        'Inicializa o indicador de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 599"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Up to four statements run (two drops and two creates), at 25 each, so a full run reaches
        ' 100.
        lQtd = 100 / 4
        iProg = 0

        oProg.CR_SetProgresso("Verificação", CShort(lQtd * 1))
        DoEvents6()

        'Avisa que o SP necessita de Tablespace
        If mClasseBD = oLib.CR_nTipoBDOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack599 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The drops come first so that the existence checks at 02 and 03 find the tables gone and
        ' create them again. If a drop fails and the user continues, that check finds the table
        ' and skips the create.
        If fSeJaExisteTabela("ESPELHO_CADASTRO") Then
            sProcesso = "Removendo ESPELHO_CADASTRO"
            sSQL = "DROP TABLE ESPELHO_CADASTRO"
            iStack.Push(1)
            GoTo SQLExec
        End If
        'Case 1
01:
        If fSeJaExisteTabela("ESPELHO_CADASTRO_HIST") Then
            sProcesso = "Removendo ESPELHO_CADASTRO_HIST"
            sSQL = "DROP TABLE ESPELHO_CADASTRO_HIST"
            iStack.Push(2)
            GoTo SQLExec
        End If
        'Case 2
02:
        ' CodPessoa alone is the key and the only column declared with True.
        If fSeJaExisteTabela("ESPELHO_CADASTRO") = False Then
            sProcesso = "Criando ESPELHO_CADASTRO"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESPELHO_CADASTRO ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(oLib.CR_nTipoCampoTexto, 3, False, 0)
            sSQL = sSQL & "Nome " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "TipoPessoa " & fTpDado(oLib.CR_nTipoCampoTexto, 2, False, 0)
            sSQL = sSQL & "Sexo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Admissao " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 0)
            sSQL = sSQL & "Demissao " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 0)
            sSQL = sSQL & "NomeFilial " & fTpDado(oLib.CR_nTipoCampoTexto, 40, False, 0)
            sSQL = sSQL & "Email " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeReduzido " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeEmpresa " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeLotacao " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeCargo " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "ParamEmp3001 " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "ParamFil200 " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "CentroCusto " & fTpDado(oLib.CR_nTipoCampoTexto, 17, False, 0)
            sSQL = sSQL & "LinhaNeg " & fTpDado(oLib.CR_nTipoCampoTexto, 17, False, 0)
            sSQL = sSQL & "CodPessoaSup " & fTpDado(4, 0, False, 0)

            sSQL = sSQL & "Constraint PK_ESPELHO_CADASTRO "
            sSQL = sSQL & "Primary Key(CodPessoa)"
            If mClasseBD = oLib.CR_nTipoBDOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            iStack.Push(3)
            GoTo SQLExec
        End If
        'Case 3
03:
        If fSeJaExisteTabela("ESPELHO_CADASTRO_HIST") = False Then
            sProcesso = "Criando ESPELHO_CADASTRO_HIST"

            ' The history table is keyed by CodEmpresa, ID and CodPessoa, all declared with True;
            ' the remaining columns repeat the ESPELHO_CADASTRO layout after Descricao and
            ' DtGeracao.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESPELHO_CADASTRO_HIST ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(oLib.CR_nTipoCampoTexto, 3, True, 0)
            sSQL = sSQL & "ID " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Descricao " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "DtGeracao " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 0)
            sSQL = sSQL & "Nome " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "TipoPessoa " & fTpDado(oLib.CR_nTipoCampoTexto, 2, False, 0)
            sSQL = sSQL & "Sexo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Admissao " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 0)
            sSQL = sSQL & "Demissao " & fTpDado(oLib.CR_nTipoCampoData, 0, False, 0)
            sSQL = sSQL & "NomeFilial " & fTpDado(oLib.CR_nTipoCampoTexto, 40, False, 0)
            sSQL = sSQL & "Email " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeReduzido " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeEmpresa " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeLotacao " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "NomeCargo " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "ParamEmp3001 " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "ParamFil200 " & fTpDado(oLib.CR_nTipoCampoTexto, 70, False, 0)
            sSQL = sSQL & "CentroCusto " & fTpDado(oLib.CR_nTipoCampoTexto, 17, False, 0)
            sSQL = sSQL & "LinhaNeg " & fTpDado(oLib.CR_nTipoCampoTexto, 17, False, 0)
            sSQL = sSQL & "CodPessoaSup " & fTpDado(4, 0, False, 0)

            sSQL = sSQL & "Constraint PK_ESPELHO_CADASTRO_HIST "
            sSQL = sSQL & "Primary Key(CodEmpresa, ID, CodPessoa)"
            If mClasseBD = oLib.CR_nTipoBDOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            iStack.Push(4)
            GoTo SQLExec
        End If

04:
        ' An empty result means both tables were dropped and recreated, or the user chose to
        ' continue past each error.
        fSvcPack599 = ""

Termina:
        'Termina o aplicativo de progresso
        oProg.CR_Termina()
        Exit Function

' On No, the message becomes the result and Termina closes the progress window.
ErrorHandle:
        sMsg = "(" & Err.Number & ")" & "-" & Err.Description & vbNewLine
        sMsg = sMsg & "Processo: " & sProcesso & vbNewLine
        sMsg = sMsg & sSQL

        If MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            'Encerra tudo como erro
            fSvcPack599 = sMsg
            Resume Termina
        End If

' Same tail as in fSvcPack598; both DROP and CREATE statements pass through it.
SQLExec:
        'PostGres - SVCPACK
        AtualizaPostgres(sSQL)

        'Create / Alter - BDs
        mHdlADO.Execute(sSQL)

        ' Only CREATE statements match this prefix, so the DROP statements skip
        ' sSetPermiteStrNula.
        If mClasseBD = 0 Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos Then
                iPos1 = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        'LOG de Atualização
        iProg = iProg + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iProg * lQtd)
        DoEvents6()

        ' Return points 1 to 4 map to labels 01 to 04.
        If iStack.Count = 0 Then Err.Raise(3)
        Select Case iStack.Pop
            Case 1
                GoTo 01
            Case 2
                GoTo 02
            Case 3
                GoTo 03
            Case 4
                GoTo 04
        End Select
    End Function

End Module
