' Shared helpers for schema-upgrade code that must run against Access, Oracle, SQL Server,
' PostgreSQL and Sybase/HANA from one code path. mClasseBD picks the SQL dialect and mHdlADO runs
' every query, so both must be set before any helper is called. The existence probes query the
' live database. fTpDado, fVlrDefault, fConstraint and InicializaVariaveis return fragments that
' callers join into CREATE/ALTER statements. Column fragments end in the marker "   ,   ", and
' AtualizaPostgres must run last to turn each marker into a comma or ", ADD ".
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Imports CRLib80
Imports CRProg80
Imports CRLibFAD80

Module CRRotinas

    Public gfTSStatus As Boolean
    ''' <summary>
    ''' Oracle tablespace for table data; fConstraint appends it after the closing parenthesis of a
    ''' CREATE TABLE.
    ''' </summary>
    Public gsTSDADOS As String = ""
    ''' <summary>
    ''' Oracle tablespace for the primary-key index, used by fConstraint.
    ''' </summary>
    Public gsTSINDEX As String = ""
    ' Product version given through CRServicePack.CR_Versao.
    Public gsVersao As String = ""
    Public mMsgErro As String = ""
    Public mDBQ As String = ""
    Public mTableComplemento As String = ""
    Public oDAO As DAODatabase
    ''' <summary>
    ''' DAO table definitions read by sSetPermiteStrNula; it must hold the target table before that
    ''' call on Access.
    ''' </summary>
    Public Tdfs As DAOTableDefs
    ''' <summary>
    ''' Open ADO connection used by every query in this module.
    ''' </summary>
    Public mHdlADO As Connection
    ''' <summary>
    ''' Compared against the Short constants below; a value outside 0–4 matches no dialect branch,
    ''' so fTpDado returns only the null and separator suffix.
    ''' </summary>
    Public mClasseBD As Short

    Public oLib As New CRBiblioteca
    Public oProg As New CRProgresso
    Public oFAD As New CRFncAccessoDados

    ' Database classes (mClasseBD): 0 Access, 1 Oracle, 2 SQL Server, 3 PostgreSQL, 4 Sybase/SAP HANA.
    Public Const eAccess As Short = 0
    Public Const eOracle As Short = 1
    Public Const eSQLServer As Short = 2
    Public Const ePostgreSQL As Short = 3
    Public Const eSybase As Short = 4

    ''' <summary>
    ''' Same numeric values as the Short constants, so either can be compared with mClasseBD.
    ''' </summary>
    Public Enum eEnumClasseBD
        eceCDAccess = 0
        eceCDOracle = 1
        eceCDSQLS = 2
        eceCDPostgres = 3
        eceCDHana = 4
    End Enum

    ' The callers only test for Access (0, before sSetPermiteStrNula) and Oracle (1, tablespaces).
    Public Enum eClasseBD
        MSACCESS = 0
        SQLORA7 = 1
        eOracle = 1
        eAccess = 0
        Oracle = 1
        Access = 0
    End Enum

    Public Enum enumClasseBD
        mBDAccess = 0
        mBDOracle = 1
    End Enum

    ' fTpDado type codes: 1 binary, 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Public Enum eTpDado
        eBoolean = 3
        eChar = 10
        eDate = 8
        eDecimal = 7
        eNumber = 4
        eInteger = 4
        eSmallInt = 3
        eString = 10
        tdDtDBF = 8
        tdNumDbl15_2 = 7
        tdNumero = 3
        tdTexto = 10
        tpDate = 8
        tpFloat = 7
        tpInteger = 3
        tpLong = 4
        tpString = 10
    End Enum

    ''' <summary>
    ''' Numerico is 3, which fTpDado turns into a small integer, not a decimal; Valor (7) is the
    ''' decimal type.
    ''' </summary>
    Public Enum TpCampo
        Caracter = 10
        Caractere = 10
        Data = 8
        DataPura = 8
        Imagem = 1
        Inteiro = 4
        Inteiro_Longo = 4
        Logico = 3
        Longo = 4
        Numerico = 3
        Valor = 7
    End Enum

    ''' <summary>
    ''' Probes by selecting the column. Any error returns False, whether the table or column is
    ''' missing, the name is malformed or the connection is closed. Names are concatenated unquoted.
    ''' </summary>
    Function fSeJaExisteColuna(ByVal pTabela As String, ByVal pColuna As String) As Boolean
        On Error GoTo L1
        Dim sSql As String

        sSql = "SELECT " & pColuna & " FROM " & pTabela

        mHdlADO.Execute(sSql)

        fSeJaExisteColuna = True
L0:        Exit Function
L1:
        fSeJaExisteColuna = False
        Resume L0
    End Function
    ''' <summary>
    ''' Returns the ADO type of the column from the probe recordset, or 0 on any error. Appending ""
    ''' makes the Fields index a string.
    ''' </summary>
    Function fgetTypeColuna(ByVal pTabela As String, ByVal pColuna As String) As DataTypeEnum
        On Error GoTo L1
        Dim sSql As String

        sSql = "SELECT " & pColuna & " FROM " & pTabela

        fgetTypeColuna = mHdlADO.Execute(sSql).Fields(pColuna & "").Type

L0:        Exit Function
L1:
        fgetTypeColuna = 0
        Resume L0
    End Function
    ''' <summary>
    ''' Only Oracle and SQL Server are queried; every other class returns False. Oracle matches the
    ''' primary-key constraint on that table. SQL Server looks the name up in SYSINDEXES without
    ''' checking the table. Single quotes are doubled before being embedded.
    ''' </summary>
    Function fSeJaExisteConstraint(ByVal NomeTabela As String, ByVal NomeConstraint As String) As Boolean
        On Error GoTo L1
        Dim sSql As String = ""

        fSeJaExisteConstraint = False

        Select Case mClasseBD
            Case eAccess
                fSeJaExisteConstraint = False

            Case eOracle
                sSql = String.Format("SELECT * FROM USER_CONSTRAINTS WHERE TABLE_NAME = '{0}' AND CONSTRAINT_NAME = '{1}' AND CONSTRAINT_TYPE = 'P';", Replace(NomeTabela, "'", "''"), Replace(NomeConstraint, "'", "''"))
                fSeJaExisteConstraint = IIf(mHdlADO.Execute(sSql).EOF, False, True)

            Case eSQLServer
                sSql = String.Format("SELECT NAME FROM SYSINDEXES WHERE NAME = '{0}'", Replace(NomeConstraint, "'", "''"))

                fSeJaExisteConstraint = IIf(mHdlADO.Execute(sSql).EOF, False, True)

            Case eSybase
                fSeJaExisteConstraint = False

            Case Else
                fSeJaExisteConstraint = False
        End Select

L0:        Exit Function
L1:
        fSeJaExisteConstraint = False
        Resume L0
    End Function
    ''' <summary>
    ''' True only when the caller's full query returns at least one row. A failing query also
    ''' returns False, so it cannot be told apart from an empty result.
    ''' </summary>
    Function fSeJaExisteMatricula(ByVal pSql As String) As Boolean
        On Error GoTo L1

        If mHdlADO.Execute(pSql).EOF Then
            fSeJaExisteMatricula = False
        Else
            fSeJaExisteMatricula = True
        End If
L0:        Exit Function
L1:
        fSeJaExisteMatricula = False
        Resume L0

    End Function
    ''' <summary>
    ''' Same probe as fSeJaExisteColuna but for the whole table; any error counts as absent.
    ''' </summary>
    Function fSeJaExisteTabela(ByVal pTabela As String) As Boolean
        On Error GoTo L1
        Dim sSql As String

        sSql = "SELECT * FROM " & pTabela

        mHdlADO.Execute(sSql)

        fSeJaExisteTabela = True
L0:        Exit Function
L1:
        fSeJaExisteTabela = False
        Resume L0
    End Function
    ''' <summary>
    ''' Lets Access text and memo columns store empty strings. It is a no-op on other databases, and
    ''' any error ends it silently.
    ''' </summary>
    Public Sub sSetPermiteStrNula(ByVal pTabela As String)
        On Error GoTo L1
        Dim iCol As Short

        If mClasseBD <> eAccess Then Exit Sub

        'Seta permisao de gravacao de '  'no access
        For iCol = 0 To Tdfs.Item(pTabela).Fields.Count - 1

            If Tdfs.Item(pTabela).Fields.Item(iCol).Type = dbText Or Tdfs.Item(pTabela).Fields.Item(iCol).Type = dbMemo Then
                Tdfs.Item(pTabela).Fields.Item(iCol).AllowZeroLength = True
            End If
        Next iCol
L0:        Exit Sub
L1:        Resume L0
    End Sub
    ''' <summary>
    ''' Extracts the database path from a connection string. It tries "DBQ=" first, then "Source=",
    ''' then repeats both searches in Extended Properties. InStr uses binary comparison here, so key
    ''' case matters. Example "X;DBQ=C:\a.mdb;U": posI=3 and the ";" is at 15, so the length is
    ''' 15-(3+4)=8 and Mid(s,7,8) gives "C:\a.mdb".
    ''' </summary>
    Function fGetDBQ(ByVal pConexao As Connection) As String
        On Error GoTo L2
        Dim posI As Short
        Dim posF As Short
        Dim bpasso As Boolean = False
        ' A missing property raises before bpasso is set; the handler resumes at L0, which sets
        ' bpasso and exits because CompExtendido is still empty.
        Dim CompExtendido As String = pConexao.Properties("Extended Properties").Value
        fGetDBQ = ""

        If Trim(pConexao.ConnectionString) = "" Then
            Exit Function
        End If

        posI = InStr(pConexao.ConnectionString, "DBQ")

        If posI = 0 Then
            ' If "Source=" is absent too, posI is 0 and InStr(0, …) raises. The handler then
            ' resumes at L0 to try Extended Properties.
            posI = InStr(pConexao.ConnectionString, "Source=")
            posF = InStr(posI, pConexao.ConnectionString, ";")
            fGetDBQ = Mid(pConexao.ConnectionString, posI + 7, posF - posI - 7)

        Else
            posF = InStr(posI, pConexao.ConnectionString, ";")

            If posF = 0 Then
                ' With no ";" the key runs to the end of the string, e.g. "X;DBQ=C:\a.mdb" gives
                ' 14-(3+3)=8.
                posF = (Len6(pConexao.ConnectionString) - (posI + 3))
            Else
                posF = posF - (posI + 4)
            End If

            If posI > 0 Then
                fGetDBQ = Mid(pConexao.ConnectionString, posI + 4, posF)
            End If
        End If
L0:        bpasso = True
        ' The second pass runs only when the connection string yielded nothing. After bpasso is
        ' True, any error exits through L1 with whatever was found.
        If fGetDBQ <> "" Or CompExtendido = "" Then Exit Function

        posI = InStr(CompExtendido, "DBQ")
        If posI = 0 Then
            posI = InStr(CompExtendido, "Source=")
            posF = InStr(posI, CompExtendido, ";")
            fGetDBQ = Mid(CompExtendido, posI + 7, posF - posI - 7)
        Else
            posF = InStr(posI, CompExtendido, ";")

            If posF = 0 Then
                posF = Len6(CompExtendido) - (posI + 3)
            Else
                posF = posF - (posI + 4)
            End If

            If posI > 0 Then
                fGetDBQ = Mid(CompExtendido, posI + 4, posF)
            End If
        End If
L1:        Exit Function
L2:        If bpasso Then Resume L1 Else Resume L0
    End Function
    ''' <summary>
    ''' Returns the dialect's type name, then the null clause, then the separator chosen by pVirg.
    ''' pVirg 0 or 3 gives both, 1 gives separator only, 2 gives neither, 4 gives null clause only,
    ''' and any other value gives the null clause only. An unknown code gives an empty type, and an
    ''' error gives "&lt;desconhecido&gt;".
    ''' </summary>
    Function fTpDado(ByVal pTipo As Object, Optional ByVal pTam As Object = 0, Optional ByVal pNotNULL As Boolean = False, Optional ByVal pVirg As Short = 0) As String
        On Error GoTo L1
        Dim sProdSBD As String
        Dim sTpDado As String
        Dim sCmplObg As String = ""
        Dim sVirg As String = ""

        ' Read on every call. It adds a collation to SQL Server text types when global parameter 6
        ' is "CST0078".
        sProdSBD = fRetornaCst()

        sTpDado = ""
        sVirg = ""
        sCmplObg = ""

        If pNotNULL Then
            sCmplObg = " NOT NULL"
        Else
            sCmplObg = " NULL"
        End If

        If pVirg = 0 Then sVirg = "   ,   "
        If pVirg = 1 Then
            sVirg = "   ,   "
            sCmplObg = ""
        End If
        If pVirg = 2 Then
            sVirg = ""
            sCmplObg = ""
        End If
        If pVirg = 3 Then sVirg = "   ,   "
        If pVirg = 4 Then sVirg = ""

        If mClasseBD = eAccess Then

            Select Case pTipo

                Case 1
                    sTpDado = "OLEOBJECT"
                Case 3
                    sTpDado = "INTEGER"
                Case 4
                    sTpDado = "LONG"
                Case 6
                    sTpDado = "SINGLE"
                Case 7
                    sTpDado = "DOUBLE"
                Case 8
                    sTpDado = "DATETIME"
                Case 10
                    sTpDado = "TEXT(" & pTam & ")"
                Case 12
                    sTpDado = "LONGTEXT"
                Case Else
                    sTpDado = ""
            End Select
        ElseIf mClasseBD = eOracle Then
            Select Case pTipo

                Case 1
                    sTpDado = "LONG RAW"
                Case 3
                    sTpDado = "NUMBER(5)"
                Case 4
                    sTpDado = "NUMBER(10)"
                Case 6, 7
                    sTpDado = "NUMBER(18,6)"
                Case 8
                    sTpDado = "DATE"
                Case 10
                    sTpDado = "VARCHAR2(" & pTam & ")"
                Case 12
                    sTpDado = "VARCHAR2(1000)"
                Case 51
                    sTpDado = "NUMBER(18,7)"

                Case Else
                    sTpDado = ""

            End Select
        ElseIf mClasseBD = eSQLServer Then

            Select Case pTipo
                Case 1
                    sTpDado = "IMAGE"
                Case 3
                    sTpDado = "SMALLINT"
                Case 4
                    sTpDado = "INT"
                Case 6
                    sTpDado = "NUMERIC(18,6)"
                Case 7
                    sTpDado = "NUMERIC(18,6)"
                Case 8
                    sTpDado = "DATETIME"
                Case 10
                    ' Example: pTam 50, no collation, pNotNULL True, pVirg 0 gives "VARCHAR(50)
                    ' NOT NULL   ,   ".
                    sTpDado = String.Format("VARCHAR({0}) {1}", pTam, If(sProdSBD = "CST0078", " COLLATE SQL_Latin1_General_CP1_CI_AS ", ""))
                Case 12
                    sTpDado = String.Format("TEXT {0}", If(sProdSBD = "CST0078", " COLLATE SQL_Latin1_General_CP1_CI_AS ", ""))

                Case 51
                    sTpDado = "NUMERIC(18,7)"
                Case 30
                    sTpDado = "VARBINARY(max)"
                Case Else
                    sTpDado = ""
            End Select

        ElseIf mClasseBD = ePostgreSQL Then

            ' PostgreSQL names carry surrounding spaces so AtualizaPostgres can find " SMALLINT ",
            ' " NUMERIC " etc. and prefix TYPE in ALTER COLUMN statements.
            Select Case pTipo
                Case 1
                    sTpDado = " LO "
                Case 3
                    sTpDado = " SMALLINT "
                Case 4
                    sTpDado = " INTEGER "
                Case 6
                    sTpDado = " NUMERIC (18,6)"
                Case 7
                    sTpDado = " NUMERIC (18,6)"
                Case 8
                    sTpDado = " DATE "
                Case 10
                    sTpDado = " VARCHAR (" & pTam & ")"
                Case 12, 13, 14
                    sTpDado = " TEXT "
                Case 51
                    sTpDado = " NUMERIC (18,7)"
                Case Else
                    sTpDado = ""
            End Select

        ElseIf mClasseBD = eSybase Then

            Select Case pTipo
                Case 1
                    sTpDado = "BLOB"
                Case 3
                    sTpDado = "SMALLINT"
                Case 4
                    sTpDado = "INTEGER"
                Case 6
                    sTpDado = "DECIMAL(18,6)"
                Case 7
                    sTpDado = "DECIMAL(18,6)"
                Case 8
                    sTpDado = "DATETIME"
                Case 10
                    sTpDado = "NVARCHAR(" & pTam & ")"
                Case 11
                    sTpDado = "BLOB"
                Case 12, 13, 14
                    sTpDado = "NVARCHAR(2000)"
                Case 51
                    sTpDado = "DECIMAL(18,6)"
                Case Else
                    sTpDado = ""
            End Select
        End If

L0:        fTpDado = sTpDado & sCmplObg & sVirg
        Exit Function
L1:        sTpDado = "<desconhecido>"
        Resume L0
    End Function
    ''' <summary>
    ''' Builds a DEFAULT clause with the same pVirg and null-clause suffix rules as fTpDado. Numbers
    ''' pass through Val, so "12abc" becomes 12 and "abc" becomes 0. Dates always default to the
    ''' server's current time and ignore pVal. Access and Sybase clauses already contain NOT NULL.
    ''' </summary>
    Function fVlrDefault(ByVal pTipo As Object, ByVal pVal As Object, Optional ByVal pNotNULL As Boolean = False, Optional ByVal pVirg As Short = 0) As String
        On Error GoTo L1
        Dim sVlrDefaultNumerico As String
        Dim sVirg As String = ""
        Dim sCmplObg As String = ""

        sVlrDefaultNumerico = ""
        sVirg = ""
        sCmplObg = ""

        If pNotNULL Then
            sCmplObg = " NOT NULL"
        Else
            sCmplObg = " NULL"
        End If

        If pVirg = 0 Then sVirg = "   ,   "
        If pVirg = 1 Then
            sVirg = "   ,   "
            sCmplObg = ""
        End If
        If pVirg = 2 Then
            sVirg = ""
            sCmplObg = ""
        End If
        If pVirg = 3 Then sVirg = "   ,   "
        If pVirg = 4 Then sVirg = ""

        If mClasseBD = eAccess Then

            Select Case pTipo
                Case 3, 4, 6, 7
                    ' Example: pVal "5", pVirg 1 gives "DEFAULT 5 NOT NULL   ,   ".
                    sVlrDefaultNumerico = "DEFAULT " & Val(pVal) & " NOT NULL"
                Case 8
                    sVlrDefaultNumerico = "DEFAULT NOW() NOT NULL"
                Case 10, 12
                    sVlrDefaultNumerico = "DEFAULT '" & pVal & "' NOT NULL"
                Case Else
                    sVlrDefaultNumerico = ""
            End Select

        ElseIf mClasseBD = eOracle Then

            Select Case pTipo
                Case 3, 4, 6, 7
                    sVlrDefaultNumerico = "DEFAULT " & Val(pVal) & " "
                Case 8
                    sVlrDefaultNumerico = "DEFAULT CURRENT_TIMESTAMP"
                Case 10, 12
                    sVlrDefaultNumerico = "DEFAULT '" & pVal & "' "
                Case Else
                    sVlrDefaultNumerico = ""
            End Select

        ElseIf mClasseBD = eSQLServer Then

            Select Case pTipo
                Case 3, 4, 6, 7
                    sVlrDefaultNumerico = "DEFAULT " & Val(pVal) & " "
                Case 8
                    sVlrDefaultNumerico = "DEFAULT getdate()"
                Case 10, 12
                    sVlrDefaultNumerico = "DEFAULT '" & pVal & "' "
                Case Else
                    sVlrDefaultNumerico = ""
            End Select

        ElseIf mClasseBD = ePostgreSQL Then

            Select Case pTipo
                Case 3, 4, 6, 7
                    sVlrDefaultNumerico = "DEFAULT " & Val(pVal) & " "
                Case 8
                    sVlrDefaultNumerico = "DEFAULT CURRENT_TIMESTAMP"
                Case 10, 12
                    sVlrDefaultNumerico = "DEFAULT '" & pVal & "' "
                Case Else
                    sVlrDefaultNumerico = ""
            End Select
        ElseIf mClasseBD = eSybase Then

            Select Case pTipo
                Case 3, 4, 6, 7
                    sVlrDefaultNumerico = " NOT NULL DEFAULT " & Val(pVal) & " "
                Case 8
                    sVlrDefaultNumerico = " NOT NULL DEFAULT CURRENT_DATE"
                Case 10, 12
                    sVlrDefaultNumerico = " NOT NULL DEFAULT '" & pVal & "' "
                Case Else
                    sVlrDefaultNumerico = ""
            End Select
        End If

L0:        fVlrDefault = sVlrDefaultNumerico & sCmplObg & sVirg
        Exit Function
L1:        sVlrDefaultNumerico = "<desconhecido>"
        Resume L0
    End Function
    ''' <summary>
    ''' Closes a CREATE TABLE column list the caller has opened; both branches end with ")". Access
    ''' takes the name pIdxA, others pIdxB. Example for Oracle: "CONSTRAINT PK_X Primary Key(ID)
    ''' USING INDEX TABLESPACE i)TABLESPACE d".
    ''' </summary>
    Function fConstraint(ByVal pIdxA As String, ByVal pIdxB As String, ByVal pPK As String) As String
        Dim sq As String
        sq = "CONSTRAINT "

        If mClasseBD = eAccess Then
            sq = sq & pIdxA
        Else
            sq = sq & pIdxB
        End If

        sq = sq & " Primary Key(" & pPK & ")"

        If mClasseBD = eOracle Then
            sq = sq & " USING INDEX TABLESPACE " & gsTSINDEX
            sq = sq & ")TABLESPACE " & gsTSDADOS
        Else
            sq = sq & ")"
        End If

        fConstraint = sq
    End Function
    ''' <summary>
    ''' Returns a date literal: #mm/dd/yyyy# for Access, and a quoted 'dd/mm/yyyy' string elsewhere,
    ''' left for the server to convert. Null or empty input gives an unquoted "00/00/0000".
    ''' </summary>
    Function fFormatData(ByVal pData As Object) As String
        On Error Resume Next
        If IsNull6(pData) Or (pData = "") Then
            fFormatData = "00/00/0000"
            Exit Function
        End If

        If mClasseBD = eAccess Then
            fFormatData = "#" & Format6(pData, "mm/dd/yyyy") & "#"
        Else
            fFormatData = "'" & Format6(pData, "dd/mm/yyyy") & "'"
        End If
    End Function
    ''' <summary>
    ''' Global parameter 6 is the value fTpDado compares with "CST0078"; errors yield "".
    ''' </summary>
    Function fRetornaCst() As String
        On Error Resume Next
        fRetornaCst = fRetornapParamGlobal(6)
    End Function
    ''' <summary>
    ''' Reads the first matching row of PARAMETRO_GLOBAL. Any error, including no matching row,
    ''' returns "".
    ''' </summary>
    Function fRetornapParamGlobal(ByRef pNroSequencial As Integer) As String
        On Error GoTo L1
        Dim sSql As String

        sSql = "SELECT parGloConteudoParam FROM PARAMETRO_GLOBAL WHERE parGloNroSequencial = " & pNroSequencial

        fRetornapParamGlobal = mHdlADO.Execute(sSql).Fields.Item("parGloConteudoParam").Value

L0:        Exit Function
L1:        fRetornapParamGlobal = ""
        Resume L0
    End Function
    ''' <summary>
    ''' Each element must look like "campo = valor". The part before the first "=" is the column,
    ''' and the part after it, up to any second "=", is the value, inserted verbatim so text values
    ''' must bring their own quotes. Example {"ID = 1", "NOME = 'A'"} gives INSERT INTO T(ID, NOME)
    ''' VALUES(1, 'A').
    ''' </summary>
    Function PopulaTabela_nova(ByRef pTabela As String, ByRef pCamposValores() As String) As Boolean
        On Error GoTo L1
        Dim sSql As String = ""
        Dim sCampos As String = ""
        Dim sValores As String = ""
        Dim j As Object = Nothing

        For Each j In pCamposValores

            sCampos = sCampos & Trim(Split6(j, "=")(0)) & ", "
            sValores = sValores & Trim(Split6(j, "=")(1)) & ", "

        Next

        ' Drops the trailing ", ". An empty array makes the length negative, Left raises, and the
        ' function returns False.
        sCampos = Left(sCampos, Len6(sCampos) - 2)
        sValores = Left(sValores, Len6(sValores) - 2)

        sSql = "INSERT INTO " & pTabela & "(" & sCampos & ") VALUES(" & sValores & ")"

        mHdlADO.Execute(sSql)

        PopulaTabela_nova = True

L0:        Exit Function
L1:
        PopulaTabela_nova = False
        Resume L0
    End Function
    ''' <summary>
    ''' Supplies the ALTER keywords for the dialect. sInc is always " ADD ", Oracle uses " MODIFY ",
    ''' and Oracle and Sybase wrap column lists in sAP/sFP parentheses. An unknown class leaves the
    ''' other three outputs unchanged.
    ''' </summary>
    Sub InicializaVariaveis(ByRef sAlt As String, ByRef sInc As String, ByRef sAP As String, ByRef sFP As String)
        sInc = " ADD "

        Select Case mClasseBD
            Case eAccess, eSQLServer, ePostgreSQL
                sAlt = " ALTER COLUMN "
                sAP = ""
                sFP = ""
            Case eOracle, eSybase
                sAlt = IIf(mClasseBD = eOracle, " MODIFY ", " ALTER COLUMN ")
                sAP = "("
                sFP = ")"
        End Select

    End Sub
    ''' <summary>
    ''' Final rewrite of a statement built from fTpDado/fVlrDefault fragments; it must run after all
    ''' fragments are joined.
    ''' </summary>
    Sub AtualizaPostgres(ByRef sql As String)
        Select Case mClasseBD
            Case ePostgreSQL
                ' PostgreSQL needs TYPE before the new type in ALTER COLUMN; the padded names from
                ' fTpDado make these matches possible.
                If InStr(sql, "ALTER COLUMN") > 0 Then
                    sql = Replace(sql, " LO ", "TYPE LO")
                    sql = Replace(sql, " SMALLINT ", "TYPE SMALLINT")
                    sql = Replace(sql, " INTEGER ", "TYPE INTEGER")
                    sql = Replace(sql, " NUMERIC ", "TYPE NUMERIC")
                    sql = Replace(sql, " DATE ", "TYPE DATE")
                    sql = Replace(sql, " VARCHAR ", "TYPE VARCHAR")
                    sql = Replace(sql, " TEXT ", "TYPE TEXT")
                End If

                ' Any nonzero position counts as True. Each separator then becomes ", ADD ", so
                ' "ADD A INTEGER  NULL   ,   B DATE  NULL" becomes "ADD A INTEGER  NULL, ADD B
                ' DATE  NULL".
                If InStr(sql, " ADD ") Then
                    sql = Replace(sql, "   ,   ", ", ADD ")
                End If
                sql = Replace(sql, "   ,   ", ",")
            Case eSybase
                ' Removing COLUMN leaves "ALTER name type". In this branch separators are left as
                ' "   ,   ".
                If InStr(sql, "ALTER COLUMN") > 0 Then
                    sql = Replace(sql, "COLUMN", "")
                End If

            Case Else
                sql = Replace(sql, "   ,   ", ",")
        End Select
    End Sub
End Module
