' The rules of CRRotinas (its members are called unqualified) that the update steps build their SQL
' and their checks on. The module's state is global: each test sets the class and connection it needs.
Public Class Rotinas

    ' Class 0 Access, 1 Oracle, 2 SQL Server, 3 PostgreSQL, 4 Sybase/HANA; only 10 takes the size;
    ' pVirg 0/3 nullability and separator, 1 separator, 2 neither, 4 nullability.
    <Fact>
    Public Sub TipoPorClasseESufixo()
        mHdlADO = NovoBanco("vt_rot_tipo", "CREATE TABLE PARAMETRO_GLOBAL (parGloNroSequencial INTEGER, parGloConteudoParam VARCHAR(20))",
                            "INSERT INTO PARAMETRO_GLOBAL VALUES (6, 'CST0078')")
        mClasseBD = 0
        ' On Access, pVirg 0 appends both " NOT NULL" and the padded separator "   ,   ".
        ' AtualizaPostgres later collapses that separator.
        Assert.Equal("TEXT(20) NOT NULL   ,   ", fTpDado(10, 20, True, 0))
        Assert.Equal("LONG", fTpDado(4, 20, True, 2))
        mClasseBD = 1
        ' On Oracle, type 12 becomes VARCHAR2(1000) whatever size is passed, so the 50 here is
        ' ignored.
        Assert.Equal("VARCHAR2(1000)   ,   ", fTpDado(12, 50, True, 1))
        Assert.Equal("NUMBER(18,7) NULL   ,   ", fTpDado(51, 0, False, 3))
        mClasseBD = 2
        Assert.Equal("VARBINARY(max) NOT NULL", fTpDado(30, 0, True, 4))
        ' While PARAMETRO_GLOBAL row 6 holds 'CST0078', SQL Server VARCHAR gets this COLLATE
        ' clause. pVirg 2 drops both nullability and separator.
        Assert.Equal("VARCHAR(50)  COLLATE SQL_Latin1_General_CP1_CI_AS ", fTpDado(10, 50, False, 2))
        mHdlADO.Execute("UPDATE PARAMETRO_GLOBAL SET parGloConteudoParam = 'CST0001'")
        Assert.Equal("VARCHAR(50)  NOT NULL   ,   ", fTpDado(10, 50, True, 0))
        mClasseBD = 3
        ' PostgreSQL types start with a space and put one before a size, as in " VARCHAR (8)".
        ' AtualizaPostgres relies on that shape.
        Assert.Equal(" SMALLINT  NULL", fTpDado(3, 50, False, 4))
        Assert.Equal(" VARCHAR (8)", fTpDado(10, 8, True, 2))
        Assert.Equal(" NUMERIC (18,7)   ,   ", fTpDado(51, 0, True, 1))
        mClasseBD = 4
        Assert.Equal("BLOB", fTpDado(11, 0, False, 2))
        Assert.Equal("NVARCHAR(40) NOT NULL", fTpDado(10, 40, True, 4))
        ' An unknown type code yields no type text, only the suffix.
        Assert.Equal(" NOT NULL   ,   ", fTpDado(99, 5, True, 0))
    End Sub

    <Fact>
    Public Sub ValorPadraoPorClasseESufixo()
        mClasseBD = 0
        ' Only the leading number of the value is used, so "12abc" gives DEFAULT 12.
        Assert.Equal("DEFAULT 12 NOT NULL", fVlrDefault(4, "12abc", True, 2))
        ' On Access, pVirg 2 still yields NOT NULL with the flag False. An empty value with type 8
        ' gives the engine's current-time function: NOW(), CURRENT_TIMESTAMP or getdate().
        Assert.Equal("DEFAULT NOW() NOT NULL", fVlrDefault(8, "", False, 2))
        mClasseBD = 1
        Assert.Equal("DEFAULT CURRENT_TIMESTAMP NULL", fVlrDefault(8, "", False, 4))
        mClasseBD = 2
        Assert.Equal("DEFAULT getdate()   ,   ", fVlrDefault(8, "", True, 1))
        mClasseBD = 3
        ' PostgreSQL quotes the text default 'x' but leaves the numeric 7 bare.
        Assert.Equal("DEFAULT 'x'  NOT NULL   ,   ", fVlrDefault(10, "x", True, 0))
        Assert.Equal("DEFAULT 7  NULL   ,   ", fVlrDefault(7, "7", False, 3))
        mClasseBD = 4
        ' Sybase/HANA puts nullability before DEFAULT, and here gives NOT NULL although the flag
        ' is False. Type 1 gets no DEFAULT at all.
        Assert.Equal(" NOT NULL DEFAULT 5 ", fVlrDefault(3, "5", False, 2))
        Assert.Equal(" NULL", fVlrDefault(1, "5", False, 4))
    End Sub

    ' PostgreSQL: TYPE before a padded type under ALTER COLUMN, an ADD per separator; the result runs.
    <Fact>
    Public Sub AjustaSqlPorClasse()
        mHdlADO = NovoBanco("vt_rot_ajusta", "CREATE TABLE T (C INTEGER)")
        mClasseBD = 3
        Dim s = "ALTER TABLE T ALTER COLUMN C " & fTpDado(10, 30, False, 2)
        AtualizaPostgres(s)
        ' Traced: "C " & " VARCHAR (30)" is "C  VARCHAR (30)". The call inserts TYPE, drops the
        ' space before "(30)" and leaves single spacing.
        Assert.Equal("ALTER TABLE T ALTER COLUMN C TYPE VARCHAR(30)", s)
        mHdlADO.Execute(s)
        ' A's pVirg 0 suffix ends with the padded separator, which becomes ", ADD " so B gets its
        ' own ADD.
        s = "ALTER TABLE T ADD A " & fTpDado(4, 0, False, 0) & "B " & fTpDado(8, 0, False, 4)
        AtualizaPostgres(s)
        Assert.Equal("ALTER TABLE T ADD A  INTEGER  NULL, ADD B  DATE  NULL", s)
        mHdlADO.Execute(s)
        ' Inside CREATE TABLE the same separator becomes a bare comma with no ADD.
        s = "CREATE TABLE U (A " & fTpDado(3, 0, True, 0) & "B " & fTpDado(12, 0, False, 4) & ")"
        AtualizaPostgres(s)
        Assert.Equal("CREATE TABLE U (A  SMALLINT  NOT NULL,B  TEXT  NULL)", s)
        mHdlADO.Execute(s)
        ' Class 4 only removes COLUMN after ALTER, leaving a double space. CREATE COLUMN TABLE is
        ' kept intact.
        mClasseBD = 4
        s = "ALTER TABLE T ALTER COLUMN C INTEGER"
        AtualizaPostgres(s)
        Assert.Equal("ALTER TABLE T ALTER  C INTEGER", s)
        s = "CREATE COLUMN TABLE T (A INTEGER)"
        AtualizaPostgres(s)
        Assert.Equal("CREATE COLUMN TABLE T (A INTEGER)", s)
        ' Under SQL Server the padded separator collapses to ",".
        mClasseBD = 2
        s = "ALTER TABLE T ADD A INT   ,   B INT"
        AtualizaPostgres(s)
        Assert.Equal("ALTER TABLE T ADD A INT,B INT", s)
    End Sub

    <Fact>
    Public Sub VariaveisPorClasse()
        ' Each output is seeded with "x" to show which ones the call overwrites.
        Dim sAlt = "x", sInc = "x", sAP = "x", sFP = "x"
        mClasseBD = 3
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        Assert.Equal({" ALTER COLUMN ", " ADD ", "", ""}, {sAlt, sInc, sAP, sFP})
        mClasseBD = 1
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        Assert.Equal({" MODIFY ", " ADD ", "(", ")"}, {sAlt, sInc, sAP, sFP})
        mClasseBD = 4
        sInc = "x"
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' sAP and sFP are not reset between calls, so their "(" and ")" here and below hold
        ' whether or not classes 4 and 9 set them.
        Assert.Equal({" ALTER COLUMN ", " ADD ", "(", ")"}, {sAlt, sInc, sAP, sFP})
        mClasseBD = 9
        sAlt = "x" : sInc = "x"
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' An unknown class leaves sAlt untouched but still sets sInc.
        Assert.Equal({"x", " ADD ", "(", ")"}, {sAlt, sInc, sAP, sFP})
    End Sub

    <Fact>
    Public Sub ChavePrimaria()
        ' Only the Oracle form uses these tablespaces.
        gsTSINDEX = "TI" : gsTSDADOS = "TD"
        mClasseBD = 0
        ' Access takes the first name, the other classes the second. The trailing ")" closes the
        ' CREATE TABLE column list.
        Assert.Equal("CONSTRAINT PKA Primary Key(A, B))", fConstraint("PKA", "PKB", "A, B"))
        mClasseBD = 3
        Assert.Equal("CONSTRAINT PKB Primary Key(A))", fConstraint("PKA", "PKB", "A"))
        mClasseBD = 1
        ' Oracle puts the index tablespace inside the parentheses and the data tablespace after
        ' them.
        Assert.Equal("CONSTRAINT PKB Primary Key(A) USING INDEX TABLESPACE TI)TABLESPACE TD", fConstraint("PKA", "PKB", "A"))
    End Sub

    ' The file path from DBQ= (up to ';' or the end) or Source=; else from Extended Properties.
    <Fact>
    Public Sub CaminhoDoBanco()
        ' The connection only carries the string; it is never opened.
        Dim f = Function(s As String) fGetDBQ(New ADODB.Connection With {.ConnectionString = s})
        Assert.Equal("c:\a.mdb", f("Driver=x;DBQ=c:\a.mdb;UID=y"))
        Assert.Equal("c:\a.mdb", f("Driver=x;DBQ=c:\a.mdb"))
        Assert.Equal("c:\b.mdb", f("Provider=Jet;Data Source=c:\b.mdb;"))
        ' An empty DBQ= falls through to the quoted Extended Properties value.
        Assert.Equal("c:\p.mdb", f("DBQ=;Extended Properties=""DBQ=c:\p.mdb"""))
        Assert.Equal("c:\q.xls", f("Data Source=;Extended Properties=""Data Source=c:\q.xls;"""))
        Assert.Equal("", f("Host=h"))
    End Sub

    <Fact>
    Public Sub PopulaTabela()
        ' Each item is "column=value" with the value inserted as written, so text needs its own
        ' quotes.
        Dim oConn = NovoBanco("vt_rot_popula", "CREATE TABLE T (A INTEGER, B VARCHAR(5))")
        mHdlADO = oConn
        Assert.True(PopulaTabela_nova("T", {"A=1", "B='x'"}))
        Assert.Equal("1x", Valor(oConn, "SELECT A || B FROM T"))
        ' Both an empty list and an item without "=" fail. The count of 1 shows neither inserted a
        ' row.
        Assert.False(PopulaTabela_nova("T", {}))
        Assert.False(PopulaTabela_nova("T", {"A"}))
        Assert.Equal(1L, Valor(oConn, "SELECT COUNT(*) FROM T"))
    End Sub

    <Fact>
    Public Sub FormataData()
        Dim d = "2024-03-05"
        mClasseBD = 0
        ' Null and empty give this placeholder rather than an error.
        Assert.Equal("00/00/0000", fFormatData(DBNull.Value))
        Assert.Equal("00/00/0000", fFormatData(""))
        ' From "2024-03-05", Access writes month/day/year between # signs. PostgreSQL writes
        ' day/month/year quoted.
        Assert.Equal("#03/05/2024#", fFormatData(d))
        mClasseBD = 3
        Assert.Equal("'05/03/2024'", fFormatData(d))
    End Sub

    <Fact>
    Public Sub ExistenciaDeTabelaColunaERegistro()
        mHdlADO = NovoBanco("vt_rot_existe", "CREATE TABLE T (A INTEGER, B VARCHAR(5))", "INSERT INTO T VALUES (1, 'x')")
        Assert.True(fSeJaExisteTabela("T"))
        Assert.False(fSeJaExisteTabela("U"))
        Assert.True(fSeJaExisteColuna("T", "B"))
        Assert.False(fSeJaExisteColuna("T", "C"))
        Assert.Equal(ADODB.DataTypeEnum.adVarChar, fgetTypeColuna("T", "B"))
        ' A missing column gives type 0.
        Assert.Equal(0, CInt(fgetTypeColuna("T", "C")))
        Assert.True(fSeJaExisteMatricula("SELECT * FROM T WHERE A = 1"))
        Assert.False(fSeJaExisteMatricula("SELECT * FROM T WHERE A = 2"))
        ' A query on a missing table returns False instead of raising.
        Assert.False(fSeJaExisteMatricula("SELECT * FROM U"))
    End Sub

    ' Oracle: primary keys of the table in USER_CONSTRAINTS; SQL Server: the name in SYSINDEXES.
    <Fact>
    Public Sub ExistenciaDeConstraintPorClasse()
        ' These tables take the names of the catalog views, so the existence queries run against
        ' the test database.
        mHdlADO = NovoBanco("vt_rot_constraint",
                            "CREATE TABLE USER_CONSTRAINTS (TABLE_NAME VARCHAR(30), CONSTRAINT_NAME VARCHAR(30), CONSTRAINT_TYPE CHAR(1))",
                            "INSERT INTO USER_CONSTRAINTS VALUES ('T', 'PK_T', 'P'), ('T', 'FK_T', 'R')",
                            "CREATE TABLE SYSINDEXES (NAME VARCHAR(30))", "INSERT INTO SYSINDEXES VALUES ('PK''T')")
        mClasseBD = 1
        Assert.True(fSeJaExisteConstraint("T", "PK_T"))
        ' Only constraint type 'P' counts, so the foreign key FK_T is not found.
        Assert.False(fSeJaExisteConstraint("T", "FK_T"))
        Assert.False(fSeJaExisteConstraint("U", "PK_T"))
        mClasseBD = 2
        ' The table argument plays no part on SQL Server. The apostrophe in the name is matched,
        ' so the name is escaped in the query.
        Assert.True(fSeJaExisteConstraint("X", "PK'T"))
        Assert.False(fSeJaExisteConstraint("X", "PK_T"))
        ' The remaining classes give False even where the tables hold matching rows.
        For Each c In {0S, 3S, 4S}
            mClasseBD = c
            Assert.False(fSeJaExisteConstraint("T", "PK_T"))
            Assert.False(fSeJaExisteConstraint("X", "PK'T"))
        Next
    End Sub
End Class
