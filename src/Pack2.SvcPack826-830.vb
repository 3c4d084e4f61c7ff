' Five functions of the Pack2 module each apply one numbered database update, 826 to 830, and then
' record that update under version '7770' in SIS_CONTROLE_SERVICO. Each function imitates
' subroutine calls with labels and a stack of integer return codes. A step pushes a code and jumps
' to the shared ExecutaSQL block, which runs sSQL, advances the progress window and pops the code
' to pick the next label. A function returns "" when it finishes, or an error text when a failure
' is not continued or the tablespaces are not supplied. Updates 826 and 827 build tables before
' recording the version, while 828 to 830 only record it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports VBLibrary

Partial Module Pack2

#Region "Service Pack"
    ''' <summary>
    ''' Handles three cases for CST_SITFUNC. When the table is missing, it is created with CpUsu in
    ''' the key. When it exists without CpUsu, it is copied aside, dropped, recreated and refilled.
    ''' When it already has CpUsu, only the version row is rewritten.
    ''' </summary>
    Function fSvcPack826() As String

        ' Any runtime error, including a failed Execute, lands in Curto, which lets the user
        ' either continue with the next statement or stop with the error text as the result.
        On Error GoTo Curto
        Dim sSQL As String = ""
        Dim sOperacao As String = ""
        ' Stands in for GoSub. In every path shown, each pushed code is popped by ExecutaSQL or
        ' Retorno before the next code is pushed, so the stack holds at most one entry.
        Dim PilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        Dim iTamAtual As Short, iPosIni As Short, iPosFin As Short
        Dim rTamSelect As Double
        Dim sNomeTabela As String = ""
        Dim sTabelaCriada As String = ""
        Dim sErrDes As String = ""
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #826"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Five steps of 20% each. On a fresh create, three statements run, so progress reads 20,
        ' 40 and 60 before FinalizaProcesso sets 100. On the rebuild path, four statements run,
        ' reaching 80.
        rTamSelect = 100 / 5
        iTamAtual = 0 : CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(rTamSelect * 1))
        VB6Methods.DoEvents6()

        ' The mClasseBD = 1 branch needs both tablespace names for the clauses added below. If
        ' either name is missing, the SPTablespace form is shown, and the update stops with a
        ' message unless gfTSStatus reports that the names were supplied.
        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sOperacao = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then CRRotinas.oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Criar novas tabelas...

        ' <cst_sitfunc/>
        If Not fSeJaExisteTabela("cst_SitFunc") Then
            sOperacao = "Criando CST_SITFUNC"

            ' The double space before the table name is harmless, because ExecutaSQL trims the
            ' name it cuts from this text.
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  CST_SITFUNC ("
            ' No comma is written between column definitions here, so each fTpDado result has to
            ' carry the separator before the next column or the Constraint clause. The third
            ' argument is True for the key columns.
            sSQL &= "CodTpPes " & fTpDado(10, 2, True, 0)
            sSQL &= "CodCargo " & fTpDado(10, 8, True, 0)
            sSQL &= "CpUsu " & fTpDado(3, 0, True, 0)
            sSQL &= "SitFuncional " & fTpDado(10, 3, False, 0)

            sSQL &= "Constraint PK_cst_SitFunc "
            sSQL &= "Primary Key(CodTpPes,CodCargo,CpUsu)"

            ' Only database class 1 gets tablespace clauses for the data and the primary-key
            ' index. Other classes just close the column list.
            If mClasseBD = 1 Then
                sSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL &= ") TABLESPACE " & gsTSDADOS
            Else
                sSQL &= ")"
            End If
            ' Code 1 sends control straight to Renumero after the create, which skips the CpUsu
            ' check because a freshly created table already has that column.
            PilhaRetorno.Push(1) : GoTo ExecutaSQL
        End If
        ' Reached only when CST_SITFUNC already existed. Code 2 makes AlteraTabela return here
        ' through Retorno to RecriaTabela once the old rows are copied and the table is dropped.
        If Not fSeJaExisteColuna("CST_SITFUNC", "CpUsu") Then
            sNomeTabela = "CST_SITFUNC"
            PilhaRetorno.Push(2) : GoTo AlteraTabela
        Else
            GoTo Renumero
        End If

RecriaTabela:

        ' The definition must match the one used for a fresh create, so that both paths leave the
        ' same key (CodTpPes, CodCargo, CpUsu).
        sOperacao = "Recriando CST_SITFUNC"

        sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  CST_SITFUNC ("
        sSQL &= "CodTpPes " & fTpDado(10, 2, True, 0)
        sSQL &= "CodCargo " & fTpDado(10, 8, True, 0)
        sSQL &= "CpUsu " & fTpDado(3, 0, True, 0)
        sSQL &= "SitFuncional " & fTpDado(10, 3, False, 0)

        sSQL &= "Constraint PK_cst_SitFunc "
        sSQL &= "Primary Key(CodTpPes,CodCargo,CpUsu)"

        If mClasseBD = 1 Then
            sSQL &= " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL &= ") TABLESPACE " & gsTSDADOS
        Else
            sSQL &= ")"
        End If
        PilhaRetorno.Push(3) : GoTo ExecutaSQL

CriaTabelaOK:

        ' Copied rows get CpUsu = 0. This means the old rows must be unique on (CodTpPes,
        ' CodCargo), or the insert breaks the new primary key and control goes to Curto.
        sSQL = "Insert into CST_SITFUNC (CodTpPes,CodCargo,CpUsu,SitFuncional) "
        sSQL &= " select CodTpPes,CodCargo,0,SitFuncional from T_CST_SITFUNC"
        PilhaRetorno.Push(4) : GoTo ExecutaSQL

Renumero:

        ' Removing any earlier row for this version and service before the insert keeps a single
        ' control row when the update is run again.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 826"
        PilhaRetorno.Push(5) : GoTo ExecutaSQL

AjustaVersao:
        ' -------------------- prepara o insert para gravar a versão na tabela de controle de serviço
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        ' The VALUES list has no column names, so the version, the service number and the date
        ' must follow the column order of SIS_CONTROLE_SERVICO.
        sSQL &= " VALUES "
        sSQL &= "("
        sSQL &= "'7770'"
        sSQL &= ",826"
        ' Today's date is first formatted as dd/mm/yyyy and then handed to CR_fFormatDataEdit
        ' together with mClasseBD, so the literal is written the way the current database class
        ' expects.
        sSQL &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL &= ")"
        PilhaRetorno.Push(6) : GoTo ExecutaSQL

FinalizaProcesso:
        ' The bar is forced to 100 whatever count the previous steps reached, because the number
        ' of statements run depends on the path taken.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack826 = "" : GoTo SaiProcesso

SaiProcesso:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Curto:
        ' The message shows the error number and text, the step named in sOperacao and the SQL
        ' that was being built or run, which helps locate the failing statement.
        sErrDes = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & sOperacao & vbNewLine & sSQL
        ' On "Yes", Resume Next continues after the failing statement. The update then goes on
        ' even if, for example, a CREATE failed. On "No", the error text becomes the result and
        ' the progress window is closed.
        If VB6Methods.MsgBox6(sErrDes & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack826 = sErrDes
        Resume SaiProcesso

ExecutaSQL:

        ' Atualiza modelos do postgres..
        Call AtualizaPostgres(sSQL)

        ' AtualizaPostgres receives every statement run through ExecutaSQL. The copy and drop
        ' statements in AlteraTabela do not pass through here.
        mHdlADO.Execute(sSQL)
        ' Only database class 0 gets this post-processing, and only for CREATE statements. DELETE
        ' and INSERT text lacks the prefix, so InStr returns 0 for them.
        If mClasseBD = 0 Then
            iPosIni = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPosFin = InStr(sSQL, "(")
                ' The table name is cut from the end of the "CREATE ... TABLE" prefix up to the
                ' first "(".
                sTabelaCriada = Trim(Mid(sSQL, iPosIni + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFin - iPosIni - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                ' The table name comes from this statement itself. For "CREATE <c> TABLE
                ' CST_SITFUNC (" with a prefix of length L at position 1, Mid starts at 1+L and
                ' takes up to the first "(", and Trim leaves "CST_SITFUNC".
                Call sSetPermiteStrNula(sTabelaCriada)
            End If
        End If
        ' iPosIni is reused here to hold the CR_SetProgresso result. The step counter times
        ' rTamSelect gives the percentage, so the second statement run shows 40.
        iTamAtual += 1 : iPosIni = CRRotinas.oProg.CR_SetProgresso(sOperacao, CShort(iTamAtual * rTamSelect))
        VB6Methods.DoEvents6()
Retorno:
        ' An empty stack would mean the code reached ExecutaSQL without a pushed return point.
        ' Raising error 3 routes that case to Curto.
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Each case resumes the flow just after the step that pushed the code. Cases 1 and 4 both
        ' lead to Renumero, because both the fresh create and the rebuild end with the version
        ' rows.
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo Renumero
            Case 2 : GoTo RecriaTabela
            Case 3 : GoTo CriaTabelaOK
            Case 4 : GoTo Renumero
            Case 5 : GoTo AjustaVersao
            Case 6 : GoTo FinalizaProcesso
        End Select
        Exit Function

' The current rows are copied into T_<table> before the table is rebuilt. The table is then
' dropped for every mClasseBD.
AlteraTabela:

        ' Criando uma tabela temporária e alterando as tabelas para esta.

        If mClasseBD = 1 Then
            ' The copy and the drop are run directly on CRRotinas.mHdlADO. They skip ExecutaSQL,
            ' so they neither move the progress bar nor reach AtualizaPostgres. The copy T_<table>
            ' is what CriaTabelaOK reads back from.
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE T_" & sNomeTabela & _
                   " AS SELECT * FROM " & sNomeTabela
            CRRotinas.mHdlADO.Execute(sSQL)
            CRRotinas.mHdlADO.Execute("DROP TABLE " & sNomeTabela)
        Else
            sSQL = "SELECT * INTO T_" & sNomeTabela & " FROM " & sNomeTabela
            CRRotinas.mHdlADO.Execute(sSQL)
            CRRotinas.mHdlADO.Execute("DROP TABLE " & sNomeTabela)
        End If
        VB6Methods.DoEvents6()
        ' Jumps past the execution part of ExecutaSQL, straight to the pop that chooses
        ' RecriaTabela.
        GoTo Retorno

    End Function
    ''' <summary>
    ''' Creates each SAU_PIRAM table that is missing, in a fixed order, and then rewrites the 827
    ''' control row. Every table is checked on its own, so a rerun creates only the tables still
    ''' absent.
    ''' </summary>
    Function fSvcPack827() As String

        On Error GoTo Curto
        Dim sSQL As String = ""
        Dim PilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        Dim iTamAtual As Short, iPosIni As Short, iPosFin As Short
        Dim rTamSelect As Double
        Dim sTabelaCriada As String = ""
        Dim sOperacao As String = ""
        Dim sErrDes As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""


        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #827"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Ten steps of 10%: up to eight creates plus the delete and the insert. When all eight
        ' tables are missing, the tenth statement brings the bar to 100.
        rTamSelect = 100 / 10
        iTamAtual = 0 : CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(rTamSelect * 1))
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sOperacao = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then CRRotinas.oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Criar novas tabelas...

        ' <sau_pirma/>
        If Not fSeJaExisteTabela("SAU_PIRAM_ACAO") Then
            ' Code 1 returns to CriaTabelaOK1, the same label reached when the table already
            ' exists. Each later table follows the same pattern with the next code.
            sOperacao = "Criando SAU_PIRAM_ACAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  SAU_PIRAM_ACAO ("

            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodPiramide " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "NroControle " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Prazo " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataExec " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Obs1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Obs2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodPesResp " & fTpDado(4, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_ACAO "
            sSQL = sSQL & "Primary Key(CodEmpresa,CodPiramide,NroControle)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(1) : GoTo ExecutaSQL
        End If
' The CriaTabelaOKn labels join the "created" and "already there" paths, so the check of the next
' table always runs.
CriaTabelaOK1:

        ' <sau_piram_cadastro/>
        If Not fseJaExisteTabela("SAU_PIRAM_CADASTRO") Then
            sOperacao = "Criando SAU_PIRAM_CADASTRO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  SAU_PIRAM_CADASTRO ("

            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodPiramide " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "Nome " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodTime " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_CADASTRO "
            sSQL = sSQL & "Primary Key(CodEmpresa,CodPiramide)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(2) : GoTo ExecutaSql
        End If
CriaTabelaOK2:

        ' <sau_piram_clas/>
        If Not fseJaExisteTabela("SAU_PIRAM_CLASSIFICACAO") Then
            sOperacao = "Criando SAU_PIRAM_CLASSIFICACAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  SAU_PIRAM_CLASSIFICACAO ("

            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Descricao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Habilitado " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_CLAS "
            sSQL = sSQL & "Primary Key(Codigo)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(3) : GoTo ExecutaSql
        End If
CriaTabelaOK3:

        ' <sau_piram_local/>
        If Not fseJaExisteTabela("SAU_PIRAM_LOCAL") Then
            sOperacao = "Criando SAU_PIRAM_LOCAL"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_PIRAM_LOCAL ("

            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Descricao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Habilitado " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_LOCAL "
            sSQL = sSQL & "Primary Key(Codigo)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(4) : GoTo ExecutaSql
        End If
CriaTabelaOK4:

        ' <sau_piram_nat/>
        If Not fseJaExisteTabela("SAU_PIRAM_NATUREZA") Then
            sOperacao = "Criando SAU_PIRAM_NATUREZA"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_PIRAM_NATUREZA ("

            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Descricao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Habilitado " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_NATUREZA "
            sSQL = sSQL & "Primary Key(Codigo)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(5) : GoTo ExecutaSql
        End If
CriaTabelaOK5:

        ' <sau_piram_det/>
        If Not fseJaExisteTabela("SAU_PIRAM_DET") Then
            sOperacao = "Criando SAU_PIRAM_DET"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE  SAU_PIRAM_DET ("

            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodPiramide " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "NroControle " & fTpDado(4, 0, True, 0)
            ' CodPesEmitente is passed True like the key columns, yet the primary key below lists
            ' only CodEmpresa, CodPiramide and NroControle.
            sSQL = sSQL & "CodPesEmitente " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodTime " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "CodLocal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodClassificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodNatureza " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataCad " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodPesResponsavel " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Descricao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Recomendacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Horario " & fTpDado(10, 5, False, 0)
            sSQL = sSQL & "Turno " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "AcaoImplementada1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "AcaoImplementada2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Prioridade " & fTpDado(3, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_DET "
            sSQL = sSQL & "Primary Key(CodEmpresa,CodPiramide,NroControle)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(6) : GoTo ExecutaSql
        End If
CriaTabelaOK6:

        ' <sau_piram_anexo/>
        If Not fseJaExisteTabela("SAU_PIRAM_ANEXO") Then
            sOperacao = "Criando SAU_PIRAM_ANEXO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_PIRAM_ANEXO ("

            ' The key is a single text column of length 50, and the company, the pyramid and the
            ' control number are kept as ordinary columns.
            sSQL = sSQL & "ChavePrincipal " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodPiram " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "NroControle " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Sequencial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "NomeArquivo " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ExtArquivo " & fTpDado(10, 10, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_ANEXO "
            sSQL = sSQL & "Primary Key(ChavePrincipal)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(7) : GoTo ExecutaSql
        End If
CriaTabelaOK7:

        ' <sau_piram_arquivo/>
        If Not fseJaExisteTabela("SAU_PIRAM_ARQUIVO") Then
            sOperacao = "Criando SAU_PIRAM_ARQUIVO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_PIRAM_ARQUIVO ("

            sSQL = sSQL & "ChavePrincipal " & fTpDado(10, 50, True, 0)
            ' Arquivo is the only column in this update built with type code 1. It holds no key
            ' and sits beside the text key ChavePrincipal.
            sSQL = sSQL & "Arquivo " & fTpDado(1, 0, False, 0)

            sSQL = sSQL & "Constraint PK_PIRAM_ARQ "
            sSQL = sSQL & "Primary Key(ChavePrincipal)"

            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(8) : GoTo ExecutaSql
        End If
CriaTabelaOK8:

        ' sOperacao is not reset here, so an error in this delete reports the name of the last
        ' table step that was set.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 827"
        PilhaRetorno.Push(9) : GoTo ExecutaSql

AjustaVersao:
        ' -------------------- prepara o insert para gravar a versão na tabela de controle de serviço
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL &= " VALUES "
        sSQL &= "("
        sSQL &= "'7770'"
        sSQL &= ",827"
        sSQL &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL &= ")"
        PilhaRetorno.Push(10) : GoTo ExecutaSql

FinalizaProcesso:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack827 = "" : GoTo SaiProcesso

SaiProcesso:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Curto:
        sErrDes = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & sOperacao & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sErrDes & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack827 = sErrDes
        Resume SaiProcesso


ExecutaSQL:
        ' Atualiza modelos do postgres..
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        If mClasseBD = 0 Then
            iPosIni = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPosFin = InStr(sSQL, "(")
                sTabelaCriada = Trim(Mid(sSQL, iPosIni + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPosFin - iPosIni - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabelaCriada)
            End If
        End If
        iTamAtual += 1 : iPosIni = CRRotinas.oProg.CR_SetProgresso(sOperacao, CShort(iTamAtual * rTamSelect))
        VB6Methods.DoEvents6()
        ' Codes 1 to 8 resume the table checks in order, 9 moves on to the version insert and 10
        ' finishes.
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo CriaTabelaOK1
            Case 2 : GoTo CriaTabelaOK2
            Case 3 : GoTo CriaTabelaOK3
            Case 4 : GoTo CriaTabelaOK4
            Case 5 : GoTo CriaTabelaOK5
            Case 6 : GoTo CriaTabelaOK6
            Case 7 : GoTo CriaTabelaOK7
            Case 8 : GoTo CriaTabelaOK8
            Case 9 : GoTo AjustaVersao
            Case 10 : GoTo FinalizaProcesso
        End Select

    End Function
    ''' <summary>
    ''' Applies update 828. The project keeps no record of any DDL for it, so it only records 828
    ''' in SIS_CONTROLE_SERVICO, with the same return rules as update 826.
    ''' </summary>
    Function fSvcPack828() As String

        ' The same prologue as 826 runs here, including the tablespace prompt, even though only
        ' the control row is written.
        On Error GoTo Curto
        Dim sSQL As String = ""
        Dim sOperacao As String = ""
        Dim sErrDes As String = ""
        Dim PilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        Dim iTamAtual As Short
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #828"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' The progress value is a Double (50) passed without an explicit conversion, which Option
        ' Strict Off allows.
        iTamAtual = 0 : CRRotinas.oProg.CR_SetProgresso("Verificação", 100 / 2)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sOperacao = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then CRRotinas.oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sOperacao = "Setando Versão"
        ' sOperacao is set once, so both statements report "Setando Versão" in errors and on the
        ' progress bar.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 828"
        PilhaRetorno.Push(1) : GoTo ExecutaSQL

AjustaVersao:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL &= " VALUES "
        sSQL &= "("
        sSQL &= "'7770'"
        sSQL &= ",828"
        sSQL &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL &= ")"
        PilhaRetorno.Push(2) : GoTo ExecutaSQL

FinalizaProcesso:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' There is no jump here, so control falls straight into SaiProcesso, which closes the
        ' progress window.
        fSvcPack828 = ""

SaiProcesso:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Curto:
        sErrDes = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & sOperacao & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sErrDes & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack828 = sErrDes
        Resume SaiProcesso

ExecutaSQL:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' Two statements at 50% each: the delete shows 50 and the insert shows 100.
        iTamAtual += 1 : CRRotinas.oProg.CR_SetProgresso(sOperacao, CShort(iTamAtual * 100 / 2))
        VB6Methods.DoEvents6()
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo AjustaVersao
            Case 2 : GoTo FinalizaProcesso
        End Select

    End Function
    ''' <summary>
    ''' Applies update 829. The project keeps no record of any DDL for it, so it only records 829
    ''' in SIS_CONTROLE_SERVICO, with the same return rules as update 826.
    ''' </summary>
    Function fSvcPack829() As String

        ' Writes only the 829 control row, using the same two-step delete-then-insert flow as 828.
        On Error GoTo Curto
        Dim sSQL As String = ""
        Dim sOperacao As String = ""
        Dim sErrDes As String = ""
        Dim PilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        Dim iTamAtual As Short
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #829"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' The bar opens at 50 (100 / 2), the same value the first executed statement shows.
        iTamAtual = 0 : CRRotinas.oProg.CR_SetProgresso("Verificação", 100 / 2)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sOperacao = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then CRRotinas.oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sOperacao = "Setando Versão"
        ' Deleting first keeps a rerun from leaving two 829 control rows.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 829"
        PilhaRetorno.Push(1) : GoTo ExecutaSQL

AjustaVersao:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL &= " VALUES "
        sSQL &= "("
        sSQL &= "'7770'"
        sSQL &= ",829"
        sSQL &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL &= ")"
        PilhaRetorno.Push(2) : GoTo ExecutaSQL

FinalizaProcesso:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack829 = ""

SaiProcesso:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Curto:
        sErrDes = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & sOperacao & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sErrDes & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack829 = sErrDes
        Resume SaiProcesso

ExecutaSQL:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        iTamAtual += 1 : CRRotinas.oProg.CR_SetProgresso(sOperacao, CShort(iTamAtual * 100 / 2))
        VB6Methods.DoEvents6()
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo AjustaVersao
            Case 2 : GoTo FinalizaProcesso
        End Select

    End Function
    ''' <summary>
    ''' Applies update 830. The project keeps no record of any DDL for it, so it only records 830
    ''' in SIS_CONTROLE_SERVICO, with the same return rules as update 826.
    ''' </summary>
    Function fSvcPack830() As String

        ' Writes only the 830 control row. The flow matches 828 and 829, with code 1 leading to
        ' AjustaVersao and code 2 to FinalizaProcesso.
        On Error GoTo Curto
        Dim sSQL As String = ""
        Dim sOperacao As String = ""
        Dim sErrDes As String = ""
        Dim PilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        Dim iTamAtual As Short
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sAlt As String = ""
        Dim sFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #830"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iTamAtual = 0 : CRRotinas.oProg.CR_SetProgresso("Verificação", 100 / 2)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            sOperacao = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then CRRotinas.oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        sOperacao = "Setando Versão"
        ' Deleting first keeps a rerun from leaving two 830 control rows.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 830"
        PilhaRetorno.Push(1) : GoTo ExecutaSQL

AjustaVersao:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL &= " VALUES "
        sSQL &= "("
        sSQL &= "'7770'"
        sSQL &= ",830"
        sSQL &= "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL &= ")"
        PilhaRetorno.Push(2) : GoTo ExecutaSQL

FinalizaProcesso:
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack830 = ""

SaiProcesso:
        CRRotinas.oProg.CR_Termina()
        Exit Function

Curto:
        sErrDes = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
                  "Processo: " & sOperacao & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sErrDes & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack830 = sErrDes
        Resume SaiProcesso

ExecutaSQL:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' CShort(2 * 100 / 2) gives 100 after the insert, the same value FinalizaProcesso then
        ' sets.
        iTamAtual += 1 : CRRotinas.oProg.CR_SetProgresso(sOperacao, CShort(iTamAtual * 100 / 2))
        VB6Methods.DoEvents6()
        If PilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case PilhaRetorno.Pop
            Case 1 : GoTo AjustaVersao
            Case 2 : GoTo FinalizaProcesso
        End Select

    End Function

#End Region

End Module
