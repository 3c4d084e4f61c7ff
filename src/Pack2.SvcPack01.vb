Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Runs update #1 as a fixed sequence of DDL steps, chained by GoTo and a one-entry return
    ''' stack. The result is "" when LABEL_TERMINOU is reached, "Tablespaces não informadas!" when
    ''' the tablespace dialog is not confirmed, or the error text when the user stops after a
    ''' failure. Most steps first check for a table or column, so a second run skips what already
    ''' exists. The first two CREATEs, the table rebuilds, the MANAD drop and the DELETE/INSERT
    ''' pairs have no such check and run every time.
    ''' </summary>
    Public Function fSvcPack01() As String
        ' Holds the id of the step just queued. LABEL_PILHA pops it to decide where to continue.
        ' Only one id is ever on the stack.
        Dim oPilha As New Stack(Of Integer)

        ' The handler is installed before any other work, so a failure anywhere in the function
        ' reaches the same Yes/No prompt in TrataErro. That includes the progress calls, the
        ' tablespace dialog, the fSeJaExisteTabela and fSeJaExisteColuna checks, the conversion
        ' phases and every executed statement.
        On Error GoTo TrataErro

        ' sProcesso and sSQL are the two texts TrataErro reports, so each step sets sProcesso
        ' before it builds sSQL. sTabela names the table that LABEL_GRAVA_TEMP and
        ' LABEL_COPIA_DADOS work on. Both labels build the T_ copy name by putting "T_" in front
        ' of it.
        Dim sSQL As String = "", sProcesso As String = "", sTabela As String = ""
        ' iProgCont counts only statements sent through LABEL_EXECUTA. dIncProg is the share of
        ' the bar each of them adds. As a Short, the counter holds up to 32767, far above the
        ' number of step ids this function pushes.
        Dim iProgCont As Short, dIncProg As Double
        ' sAux receives the table name cut out of a CREATE TABLE statement in LABEL_EXECUTA before
        ' that name is passed to sSetPermiteStrNula.
        Dim sAux As String = ""
        ' iPos and iMax hold 1-based InStr positions in LABEL_EXECUTA, where 0 means the searched
        ' text was not found. iPos also receives the value returned by CR_SetProgresso.
        Dim iPos As Short, iMax As Short
        ' TrataErro builds this from the error number, description, sProcesso and sSQL. It becomes
        ' the function result only when the user answers No.
        Dim sMsgErro As String = ""
        ' All four fragments start empty and are filled by the single InicializaVariaveis call.
        ' Every ALTER below is built after that call, so moving an ALTER above it would produce a
        ' statement missing its engine-specific parts.
        Dim sInc As String = "", sAlt As String = ""
        Dim sAP As String = "", sFP As String = ""

        ' Interruption is switched off for the progress window. Within this function, the only
        ' stop point is the No answer in TrataErro.
        oProg.CR_iAtivaGlobal = False
        ' The window title and process line set here stay fixed for the whole run. Only the
        ' per-statement text changes afterwards, through the first argument passed to
        ' CR_SetProgresso.
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização #1"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' Progress per executed statement is 100 / 123, one share for each statement this update
        ' can run, so the value stays within 100. The call below shows one share for the check.
        dIncProg = 100 / 123
        ' The counter starts at zero, so the first statement run through LABEL_EXECUTA sets the
        ' bar to 1 × dIncProg. That is the same value the check below already shows, about 0.81.
        iProgCont = 0
        oProg.CR_SetProgresso("Verificação", dIncProg * 1)
        ' Lets the progress window paint its first value before the tablespace check, which may
        ' open a modal dialog.
        VB6Methods.DoEvents6()

        ' Verifica se de fato esta faltando dados tablespace
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Only mClasseBD = 1 uses tablespaces, and the dialog opens only when one of the two
            ' names is blank. Otherwise every statement below would end in an empty TABLESPACE
            ' clause.
            sProcesso = "Solicitação Tablespaces"
            ' The first argument 1 shows SPTablespace modally, so the next line runs only after
            ' the dialog has closed. gfTSStatus is read right after it. gsTSINDEX and gsTSDADOS
            ' are read later, each time a CREATE appends its tablespace clauses.
            SPTablespace.Show(1, Nothing)

            ' gfTSStatus is read after the dialog returns. A false value stops before any
            ' statement runs, closing the progress window itself.
            If Not gfTSStatus Then
                ' This message is the only result that comes from neither TrataErro nor the
                ' success path. It is stored before CR_Termina runs, and Exit Function then
                ' returns it without any statement having been sent.
                fSvcPack01 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Inicializa variaveis
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' No existence check. On a database that already has SIS_CTRL_ACESSO, this CREATE fails
        ' into TrataErro. LABEL_CRIA_SIS_CTRL_ACESSO creates the table again only when its
        ' NroEstacao column is still missing.
        sProcesso = "Criando SIS_CTRL_ACESSO"
        ' mTableComplemento sits between CREATE and TABLE in every CREATE here. LABEL_EXECUTA
        ' searches for that exact text to find the table just created.
        sSQL = "CREATE " & mTableComplemento & " TABLE SIS_CTRL_ACESSO ("
        ' Each fTpDado result is appended with no separator before the next column name. In the
        ' CREATEs the first argument is a type code, the second a length (0 where none is given),
        ' the third is True on the columns listed in the PRIMARY KEY, and the fourth is 0.
        sSQL = sSQL & "NroEstacao " & fTpDado(3, 0, True, 0)
        sSQL = sSQL & "Controle " & fTpDado(10, 14, False, 0)
        sSQL = sSQL & "StatusConexao " & fTpDado(3, 0, False, 0)
        ' The constraint name in this first CREATE is PK_CTRL_ACCESSO. The second CREATE at
        ' LABEL_CRIA_SIS_CTRL_ACESSO uses PK_CTRL_ACESSO, so the name found in a database depends
        ' on which of the two CREATE statements actually succeeded.
        sSQL = sSQL & " CONSTRAINT PK_CTRL_ACCESSO"
        sSQL = sSQL & " PRIMARY KEY (NroEstacao)"
        ' Only mClasseBD = 1 gets tablespace clauses. USING INDEX comes before the closing
        ' parenthesis because it belongs to the key constraint, while TABLESPACE after it belongs
        ' to the table.
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 1 continues at LABEL_CRIA_SIS_LICENCA_INI.
        oPilha.Push(1)
        ' Even when this CREATE fails and the user answers Yes, the rest of LABEL_EXECUTA and the
        ' pop in LABEL_PILHA still run. Control therefore reaches the SIS_LICENCA step in either
        ' case.
        GoTo LABEL_EXECUTA

' Nothing falls into this label, because the line before it is an unconditional GoTo. Case 1 is
' the only way here.
LABEL_CRIA_SIS_LICENCA_INI:
        ' Like SIS_CTRL_ACESSO, there is no existence check. LABEL_CRIA_SIS_LICENCA repeats this
        ' only when CNPJ is missing.
        sProcesso = "Criando SIS_LICENCA"
        sSQL = "CREATE " & mTableComplemento & " TABLE SIS_LICENCA ("
        sSQL = sSQL & "CNPJ " & fTpDado(10, 14, True, 0)
        sSQL = sSQL & "RazaoSocial " & fTpDado(10, 70, False, 0)
        sSQL = sSQL & "Licenca " & fTpDado(10, 20, False, 0)
        sSQL = sSQL & " CONSTRAINT PK_EMP_LICENCA"
        sSQL = sSQL & " PRIMARY KEY (CNPJ)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 2 leads to the PESSOA_ACESSO check. From here on, each step's id leads to the label
        ' directly below it in the source, the same place a skipped step reaches by falling
        ' through.
        oPilha.Push(2)
        GoTo LABEL_EXECUTA

' Reached by Case 2. The GoTo just above keeps the SIS_LICENCA step from falling into this check a
' second time.
LABEL_CRIA_PESSOA_ACESSO:
        ' This step checks the whole table with fSeJaExisteTabela. Most steps below check one
        ' column with fSeJaExisteColuna instead. A false result skips the step with nothing
        ' pushed.
        If Not fSeJaExisteTabela("PESSOA_ACESSO") Then
            sProcesso = "Criando PESSOA_ACESSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE PESSOA_ACESSO ("
            ' CodPessoa alone is the primary key, so PESSOA_ACESSO holds at most one row per
            ' person.
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoValidade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PrazoValidade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataAlteracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "TrocaSenhaProximoAcesso " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_PES_ACESSO"
            sSQL = sSQL & " PRIMARY KEY (CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 3 goes to LABEL_CRIA_PESSOA_HIST_SENHA, the same label reached by falling
            ' through when PESSOA_ACESSO already exists. Both outcomes therefore continue at the
            ' same place.
            oPilha.Push(3)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_PESSOA_HIST_SENHA:
        ' Checked as a whole table, like PESSOA_ACESSO. A table that exists with fewer columns is
        ' left exactly as it is, because nothing here adds the missing ones.
        If Not fSeJaExisteTabela("PESSOA_HIST_SENHA") Then
            sProcesso = "Criando PESSOA_HIST_SENHA"
            sSQL = "CREATE " & mTableComplemento & " TABLE PESSOA_HIST_SENHA ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DataAlteracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "SenhaAnterior " & fTpDado(10, 25, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_PES_HSTSENHA"
            ' The key pairs CodPessoa with DataAlteracao, so one person can have several rows
            ' here, one per change date, each holding the previous password text.
            sSQL = sSQL & " PRIMARY KEY (CodPessoa,DataAlteracao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(4)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_AVALIADOR:
        ' Existence is judged by one column of the table. The CREATE is skipped when that column
        ' is found.
        If Not fSeJaExisteColuna("AVD_AVALIADOR", "CodAvaliador") Then
            sProcesso = "Criando AVD_AVALIADOR"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_AVALIADOR ("
            sSQL = sSQL & "CodAvaliador " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeAvaliador " & fTpDado(10, 70, False, 0)
            ' CodPessoa is an ordinary column outside the key, so the same person code may appear
            ' under more than one CodAvaliador.
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_AVALIADOR "
            sSQL = sSQL & "Primary Key(CodAvaliador)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(5)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_COLAB_NAO_AVALIADOS:
        ' Gated on NroEstacao, the first column of the table. Most CREATE steps in this function
        ' are gated on the first column of the table they create.
        If Not fSeJaExisteColuna("AVD_COLAB_NAO_AVALIADOS", "NroEstacao") Then
            sProcesso = "Criando AVD_COLAB_NAO_AVALIADOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_COLAB_NAO_AVALIADOS ("
            sSQL = sSQL & "NroEstacao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "Constraint PK_AVD_COLAB_NAO_AVALIADOS "
            ' The key order NroEstacao, CodEmpresa, CodPessoa differs from the column order. The
            ' PRIMARY KEY list, not the column list, sets the order of the key columns.
            sSQL = sSQL & "Primary Key(NroEstacao,CodEmpresa,CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(6)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_COMPETENCIA:
        If Not fSeJaExisteColuna("AVD_COMPETENCIA", "CodCompetencia") Then
            sProcesso = "Criando AVD_COMPETENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_COMPETENCIA ("
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            ' Descricao01 to Descricao06 are six separate columns of length 250 each. The same
            ' six-column layout appears again in AVD_COMPETENCIA_ITEM, AVD_RECOMENDACAO and
            ' AVD_TENDENCIA.
            sSQL = sSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CodTipo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_COMPETENCIA "
            sSQL = sSQL & "Primary Key(CodCompetencia)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(7)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_COMPETENCIA_ITEM:
        ' Gated on CodCompetencia, the same column name that gates AVD_COMPETENCIA, but the check
        ' is made against this table's own name. The result of the earlier check does not carry
        ' over.
        If Not fSeJaExisteColuna("AVD_COMPETENCIA_ITEM", "CodCompetencia") Then
            sProcesso = "Criando AVD_COMPETENCIA_ITEM"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_COMPETENCIA_ITEM ("
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodItem " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_COMPETENCIA_ITEM "
            ' CodItem is the second key column, so one competence can have several items, each
            ' with its own six description columns.
            sSQL = sSQL & "Primary Key(CodCompetencia,CodItem)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(8)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_FICHA_COMP_ITEM:
        ' Edicao, with length 10, is the first key column of every AVD_FICHA_* table created in
        ' this function.
        If Not fSeJaExisteColuna("AVD_FICHA_COMP_ITEM", "Edicao") Then
            sProcesso = "Criando AVD_FICHA_COMP_ITEM"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_COMP_ITEM ("
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & " CodItem " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Constraint PK_AVD_FICHA_COMP_ITEM "
            ' Five key columns. The first four form the AVD_FICHA_COMPETENCIA key created next, so
            ' each row here extends a row there by CodItem. No foreign key is declared between the
            ' two tables.
            sSQL = sSQL & "Primary Key(Edicao,CodNivel,Periodo,CodCompetencia,CodItem)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(9)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_FICHA_COMPETENCIA:
        If Not fSeJaExisteColuna("AVD_FICHA_COMPETENCIA", "Edicao") Then
            sProcesso = "Criando AVD_FICHA_COMPETENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_COMPETENCIA ("
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Constraint PK_AVD_FICHA_COMPETENCIA "
            ' This key is the AVD_FICHA_COMP_ITEM key without CodItem.
            sSQL = sSQL & "Primary Key(Edicao,CodNivel,Periodo,CodCompetencia)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(10)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_FICHA_HEADER:
        If Not fSeJaExisteColuna("AVD_FICHA_HEADER", "Edicao") Then
            sProcesso = "Criando AVD_FICHA_HEADER"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_HEADER ("
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Observacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_FICHA_HEADER "
            ' The header key stops at Periodo, one level above AVD_FICHA_COMPETENCIA, giving one
            ' Observacao per edition, level and period.
            sSQL = sSQL & "Primary Key(Edicao,CodNivel,Periodo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(11)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_FICHA_PESSOA:
        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA", "CodPessoa") Then
            sProcesso = "Criando AVD_FICHA_PESSOA"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_PESSOA ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodCompetencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodItem " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Nota " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_FICHA_PESSOA "
            ' Six-column key: CodPessoa followed by the full AVD_FICHA_COMP_ITEM key. It holds one
            ' Nota per person and item.
            sSQL = sSQL & "Primary Key(CodPessoa,Edicao,CodNivel,Periodo,CodCompetencia,CodItem)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(12)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_FICHA_PESSOA_HEADER:
        If Not fSeJaExisteColuna("AVD_FICHA_PESSOA_HEADER", "CodPessoa") Then
            sProcesso = "Criando AVD_FICHA_PESSOA_HEADER"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_FICHA_PESSOA_HEADER ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Edicao " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodAvaliador " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "CodTendencia " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataAvaliacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "EditaFicha " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_FICHA_PESSOA_HEADER "
            ' The four key columns are the leading four of AVD_FICHA_PESSOA, so each header row
            ' covers one person, edition, level and period.
            sSQL = sSQL & "Primary Key(CodPessoa,Edicao,CodNivel,Periodo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(13)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_NIVEL_HIERARQUICO:
        If Not fSeJaExisteColuna("AVD_NIVEL_HIERARQUICO", "CodNivel") Then
            sProcesso = "Criando AVD_NIVEL_HIERARQUICO"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_NIVEL_HIERARQUICO ("
            sSQL = sSQL & "CodNivel " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodGrupo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "Constraint PK_ADNIVEL "
            sSQL = sSQL & "Primary Key(CodNivel)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(14)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_RECOMENDACAO:
        If Not fSeJaExisteColuna("AVD_RECOMENDACAO", "CodTendencia") Then
            sProcesso = "Criando AVD_RECOMENDACAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_RECOMENDACAO ("
            sSQL = sSQL & "CodTendencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Periodo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_RECOMENDACAO "
            ' Keyed on CodTendencia plus Periodo. AVD_TENDENCIA, created next and keyed on
            ' CodTendencia alone, can therefore have one recommendation row per period.
            sSQL = sSQL & "Primary Key(CodTendencia,Periodo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(15)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_AVD_TENDENCIA:
        If Not fSeJaExisteColuna("AVD_TENDENCIA", "CodTendencia") Then
            sProcesso = "Criando AVD_TENDENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE AVD_TENDENCIA ("
            sSQL = sSQL & "CodTendencia " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Descricao01 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao02 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao03 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao04 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao05 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao06 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Quadrante " & fTpDado(3, 0, False, 0)
            ' NotaMinima and NotaMaxima use type code 7, like the cost, value and percentage
            ' columns elsewhere in this function. Type code 10 is the only code passed with a
            ' nonzero length here.
            sSQL = sSQL & "NotaMinima " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "NotaMaxima " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_AVD_TENDENCIA "
            sSQL = sSQL & "Primary Key(CodTendencia)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(16)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CES_GRUPO_ATIV_COMPET:
        If Not fSeJaExisteColuna("CES_GRUPO_ATIV_COMPET", "CodEmpresa") Then
            sProcesso = "Criando CES_GRUPO_ATIV_COMPET"
            sSQL = "CREATE " & mTableComplemento & " TABLE CES_GRUPO_ATIV_COMPET ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodGrupo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodGrupoFator " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodFator " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "OrdemGrau " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_GRATVCOMP "
            ' Four key columns. OrdemGrau is outside the key, so each combination of company,
            ' group, factor group and factor holds a single grade order.
            sSQL = sSQL & "Primary Key(CodEmpresa,CodGrupo,CodGrupoFator,CodFator)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(17)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_CES_CARGO_ESPECIFICACAO:
        ' Added columns use sInc and mode 4 (3 for HABILID) of fTpDado, while changed columns
        ' use sAlt and mode 2. sInc, sAlt, sAP and
        ' sFP are the engine fragments filled by InicializaVariaveis, and
        ' sFP is always appended last.
        If Not fSeJaExisteColuna("CES_CARGO_ESPECIFICACAO", "GapAceito") Then
            sProcesso = "Alterando CES_CARGO_ESPECIFICACAO"
            ' sInc adds a new column. An engine rejects adding a column that already exists, so
            ' the fSeJaExisteColuna check above is what lets this step be skipped on a second run
            ' instead of failing.
            sSQL = "ALTER TABLE CES_CARGO_ESPECIFICACAO" & sInc & sAP
            sSQL = sSQL & "GapAceito " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(18)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CRL_PESSOA_PERFIL_HIST:
        If Not fSeJaExisteColuna("CRL_PESSOA_PERFIL_HIST", "CodPessoa") Then
            sProcesso = "Criando CRL_PESSOA_PERFIL_HIST"
            sSQL = "CREATE " & mTableComplemento & " TABLE CRL_PESSOA_PERFIL_HIST ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodGrupoFator " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodFator " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "OrdemGrau " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodEmpresaCurso " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "CodEvento " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "Constraint PK_PESPERFHST "
            ' OrdemGrau is part of this key, unlike in CES_GRUPO_ATIV_COMPET, so one person can
            ' hold several grades of the same factor in the history.
            sSQL = sSQL & "Primary Key(CodPessoa,CodGrupoFator,CodFator,OrdemGrau)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(19)
            GoTo LABEL_EXECUTA
        End If

' Only cadOrigem is checked, and all three columns are added in one ALTER. They are therefore
' assumed to be missing together.
LABEL_ALTERA_HABILID:
        ' ......................................................................
        ' Em principio nao ha necessidade de se usar o NOT NULL WITH DEFAULT 0,
        ' pois os novos valores default de NULL serao aceitos durante a conversao!
        If Not fSeJaExisteColuna("HABILID", "cadOrigem") Then

            sProcesso = "Alterando HABILID"
            sSQL = "ALTER TABLE HABILID" & sInc & sAP
            sSQL = sSQL & "cadOrigem " & fTpDado(3, 0, False, 3)
            sSQL = sSQL & "cadCodGrupoFator " & fTpDado(10, 8, False, 3)
            sSQL = sSQL & "cadDenominacaoGrupo " & fTpDado(10, 70, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(20)
            GoTo LABEL_EXECUTA
        End If

' First of the rebuilds that change a skill code column (mode 2 of fTpDado, length 8). This has no
' existence check and runs on every execution. With mClasseBD = 0 the column is altered in place,
' and Case 21 jumps straight to the next table. Other engines save the table first (Case 22 leads
' to LABEL_RECRIA_TRPLCAPDET). sProcesso is set before the branch so that a failure in the save is
' labelled too.
LABEL_ALTERA_TRPLCAPDET:
        sProcesso = "Alterando TRN_PLANOCAP_DETALHE"
        ' Engine 0 is also the only engine that gets sSetPermiteStrNula in LABEL_EXECUTA. Here it
        ' changes the column directly, with no save, recreate or copy.
        If mClasseBD = 0 Then
            ' sAlt rather than sInc, because the column already exists and only its definition
            ' changes, here to type code 10 with length 8.
            sSQL = "ALTER TABLE TRN_PLANOCAP_DETALHE" & sAlt & sAP
            sSQL = sSQL & "pcdCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(21)
            GoTo LABEL_EXECUTA
        Else
            ' sTabela must stay unchanged until LABEL_COPIA_DADOS runs for this table. Both the
            ' save and the copy build their T_ name from it, and nothing on the recreate path
            ' reassigns it.
            sTabela = "TRN_PLANOCAP_DETALHE"
            oPilha.Push(22)
            GoTo LABEL_GRAVA_TEMP
        End If

' With mClasseBD = 1 the saved table is now empty, and the column is modified in place (Case 23).
' For any other engine the table was dropped and is created again (Case 24). Both paths continue
' at LABEL_COPIA_TRPLCAPDET.
LABEL_RECRIA_TRPLCAPDET:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_PLANOCAP_DETALHE" & sAlt & sAP
            sSQL = sSQL & "pcdCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(23)
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_PLANOCAP_DETALHE"
            ' The column list and order must match T_TRN_PLANOCAP_DETALHE, because the copy is
            ' positional. pcdCodHabilConhecimento is part of the new primary key.
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_PLANOCAP_DETALHE ("
            sSQL = sSQL & "pcdCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "pcdCodPlanoCapacitacao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcdVersao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcdRevisao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcdCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "pcdCodHabilConhecimento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcdRealizado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "pcdCodLotacao " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "pcdPrioridade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRPLCAPDET"
            ' Six-column key ending in pcdCodHabilConhecimento. pcdRealizado, pcdCodLotacao and
            ' pcdPrioridade are outside it.
            sSQL = sSQL & " PRIMARY KEY (pcdCodEmpresa,pcdCodPlanoCapacitacao,pcdVersao,pcdRevisao,pcdCodPessoa,pcdCodHabilConhecimento)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(24)
            GoTo LABEL_EXECUTA
        End If

' The copy back is needed on both paths, because both the ALTER path and the recreate path start
' from a table without rows.
LABEL_COPIA_TRPLCAPDET:
        ' Pushes 25 before the copy, so once the rows are back, Case 25 moves on to
        ' TRN_PLANOCAP_ACOMP.
        oPilha.Push(25)
        GoTo LABEL_COPIA_DADOS

' Same pattern as TRN_PLANOCAP_DETALHE. Case 26 continues in place for mClasseBD = 0, and Case 27
' continues after the save.
LABEL_ALTERA_TRPLCAPACOMP:
        sProcesso = "Alterando TRN_PLANOCAP_ACOMP"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_PLANOCAP_ACOMP" & sAlt & sAP
            sSQL = sSQL & "pcaCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(26)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_PLANOCAP_ACOMP"
            ' Case 27 continues at LABEL_RECRIA_TRPLCAPACOMP once the table is saved into
            ' T_TRN_PLANOCAP_ACOMP.
            oPilha.Push(27)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRPLCAPACOMP:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_PLANOCAP_ACOMP" & sAlt & sAP
            sSQL = sSQL & "pcaCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(28)
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_PLANOCAP_ACOMP"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_PLANOCAP_ACOMP ("
            sSQL = sSQL & "pcaCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "pcaCodPlanoCapacitacao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcaVersao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcaRevisao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcaCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "pcaCodHabilConhecimento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcaCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcaCodEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcaRealizado " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "pcaCustoHabilidade " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "pcaFracaoCusto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRPLCAPACOMP"
            ' Eight-column key that includes pcaCodCurso and pcaCodEvento, so the same person and
            ' skill can appear once per course and event within a plan.
            sSQL = sSQL & " PRIMARY KEY (pcaCodEmpresa,pcaCodPlanoCapacitacao,pcaVersao,pcaRevisao,pcaCodPessoa,pcaCodHabilConhecimento,pcaCodCurso,pcaCodEvento)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(29)
            GoTo LABEL_EXECUTA
        End If

' Reached only on the recreate path (Case 29). Dropping the table in LABEL_GRAVA_TEMP removed its
' indexes. The ALTER path (Case 28) keeps them and goes straight to the copy. The index is built
' before the rows come back.
LABEL_CRIA_IX1_TRPLCAPACOMP:
        ' IX1_TRPLCAPACOMP starts with company, course, event and person. That is a different
        ' order from the primary key, which starts with company and plan.
        sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_TRPLCAPACOMP"
        sSQL = sSQL & " ON TRN_PLANOCAP_ACOMP(pcaCodEmpresa,pcaCodCurso,pcaCodEvento,pcaCodPessoa)"
        ' A plain CREATE INDEX takes TABLESPACE directly, without USING INDEX.
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Case 30 goes on to the copy. Only TRN_PLANOCAP_ACOMP and TRN_HIST_TREINAMENTO get an
        ' index built again after being recreated.
        oPilha.Push(30)
        GoTo LABEL_EXECUTA

LABEL_COPIA_TRPLCAPACOMP:
        ' Case 31 continues at TRN_PLANOCAP_VALORES.
        oPilha.Push(31)
        GoTo LABEL_COPIA_DADOS

' Same pattern again. Case 32 skips the recreate and the copy for mClasseBD = 0, and Case 33
' continues after the save.
LABEL_ALTERA_TRPLCAPVLR:
        sProcesso = "Alterando TRN_PLANOCAP_VALORES"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_PLANOCAP_VALORES" & sAlt & sAP
            sSQL = sSQL & "pcvCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(32)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_PLANOCAP_VALORES"
            oPilha.Push(33)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRPLCAPVLR:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_PLANOCAP_VALORES" & sAlt & sAP
            sSQL = sSQL & "pcvCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(34)
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_PLANOCAP_VALORES"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_PLANOCAP_VALORES ("
            sSQL = sSQL & "pcvCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "pcvCodPlanoCapacitacao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcvVersao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcvRevisao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "pcvCodHabilConhecimento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "pcvCargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "pcvValor " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRPLCAPVLR"
            ' Five-column key without a person column, so values are kept per plan, version,
            ' revision and skill, not per person.
            sSQL = sSQL & " PRIMARY KEY (pcvCodEmpresa,pcvCodPlanoCapacitacao,pcvVersao,pcvRevisao,pcvCodHabilConhecimento)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(35)
            GoTo LABEL_EXECUTA
        End If

LABEL_COPIA_TRPLCAPVLR:
        ' Case 36 leads to the chcNroGrau check that comes before TRN_CURSO_HABILIDADE is changed.
        oPilha.Push(36)
        GoTo LABEL_COPIA_DADOS

' Adds chcNroGrau before TRN_CURSO_HABILIDADE is saved in LABEL_GRAVA_TEMP. The saved copy then
' has the same four columns as the table recreated in LABEL_RECRIA_TRCRSHBL, where chcNroGrau
' comes last. Without it, the SELECT * copy would have one column fewer than its target. This runs
' on every engine.
LABEL_ALTERA_TRCRSHBLTMP1:
        If Not fSeJaExisteColuna("TRN_CURSO_HABILIDADE", "chcNroGrau") Then
            sProcesso = "Alterando TRN_CURSO_HABILIDADE"
            sSQL = "ALTER TABLE TRN_CURSO_HABILIDADE" & sInc & sAP
            sSQL = sSQL & "chcNroGrau " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            ' Case 37 goes to LABEL_ALTERA_TRCRSHBL, the label directly below, which is the same
            ' place reached when chcNroGrau already exists.
            oPilha.Push(37)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_TRCRSHBL:
        sProcesso = "Alterando TRN_CURSO_HABILIDADE"
        ' On engine 0, chcNroGrau was also added in place just above, and the table is never saved
        ' or copied.
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_CURSO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "chcCodHabilidade " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(38)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_CURSO_HABILIDADE"
            oPilha.Push(39)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRCRSHBL:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_CURSO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "chcCodHabilidade " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(40)
            GoTo LABEL_EXECUTA
        Else
            ' The order chcEmpresa, chcCodCurso, chcCodHabilidade, chcNroGrau must match the saved
            ' copy. ALTER ADD placed chcNroGrau last.
            sProcesso = "Recriando TRN_CURSO_HABILIDADE"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_HABILIDADE ("
            sSQL = sSQL & "chcCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "chcCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "chcCodHabilidade " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "chcNroGrau " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRCRSHBL"
            ' chcNroGrau is outside the three-column key.
            sSQL = sSQL & " PRIMARY KEY (chcCodEmpresa,chcCodCurso,chcCodHabilidade)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(41)
            GoTo LABEL_EXECUTA
        End If

LABEL_COPIA_TRCRSHBL:
        ' Case 42 continues with the tchOrigem check for TRN_CARGO_HABILIDADE.
        oPilha.Push(42)
        GoTo LABEL_COPIA_DADOS

' Same reason as chcNroGrau: tchOrigem has to exist before TRN_CARGO_HABILIDADE is saved, so the
' saved copy lines up with the recreated table's column list.
LABEL_ALTERA_TRCRGHBLTMP1:
        If Not fSeJaExisteColuna("TRN_CARGO_HABILIDADE", "tchOrigem") Then
            sProcesso = "Alterando TRN_CARGO_HABILIDADE"
            sSQL = "ALTER TABLE TRN_CARGO_HABILIDADE" & sInc & sAP
            sSQL = sSQL & "tchOrigem " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(43)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_TRCRGHBL:
        sProcesso = "Alterando TRN_CARGO_HABILIDADE"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_CARGO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "tchCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(44)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_CARGO_HABILIDADE"
            oPilha.Push(45)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRCRGHBL:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_CARGO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "tchCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(46)
            GoTo LABEL_EXECUTA
        Else
            ' tchOrigem is last, matching where LABEL_ALTERA_TRCRGHBLTMP1 added it in the saved
            ' copy.
            sProcesso = "Recriando TRN_CARGO_HABILIDADE"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_CARGO_HABILIDADE ("
            sSQL = sSQL & "tchCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "tchCodCargo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "tchCodHabilConhecimento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "tchOrigem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRCRGHBL"
            sSQL = sSQL & " PRIMARY KEY (tchCodEmpresa,tchCodCargo,tchCodHabilConhecimento)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(47)
            GoTo LABEL_EXECUTA
        End If

LABEL_COPIA_TRCRGHBL:
        ' Case 48 leads to TRN_HIST_TREINAMENTO. That table gets no column added before its save,
        ' so its recreated layout must match its existing columns.
        oPilha.Push(48)
        GoTo LABEL_COPIA_DADOS

LABEL_ALTERA_TRHISTTRN:
        sProcesso = "Alterando TRN_HIST_TREINAMENTO"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_HIST_TREINAMENTO" & sAlt & sAP
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(49)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_HIST_TREINAMENTO"
            oPilha.Push(50)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRHISTTRN:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_HIST_TREINAMENTO" & sAlt & sAP
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(51)
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_HIST_TREINAMENTO"
            ' Must keep the column order of the saved TRN_HIST_TREINAMENTO, including
            ' htrApropriacao at the end, since the copy is positional.
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_HIST_TREINAMENTO ("
            sSQL = sSQL & "htrCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "htrCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "htrCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "htrCodPlanoCapacitacao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrVersaoPlano " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "htrRevisaoPlano " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "htrCusto " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "htrCargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "htrCodPlanoOrigem " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "htrVerPlanoOrigem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "htrRevPlanoOrigem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "htrApropriacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRHISTTRN"
            ' Nine-column key. htrCusto through htrApropriacao are outside it.
            sSQL = sSQL & " PRIMARY KEY (htrCodPessoa,htrCodCurso,htrCodEvento,htrCodHabilConhecim,htrCodLotacao,htrCodEmpresa,htrCodPlanoCapacitacao,htrVersaoPlano,htrRevisaoPlano)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(52)
            GoTo LABEL_EXECUTA
        End If

' As with IX1_TRPLCAPACOMP, this runs only after a recreate (Case 52). It is built before the rows
' are copied back.
LABEL_CRIA_IND_TRHISTTRN:
        sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_TRHISTTRN"
        ' The index keeps the key columns except htrCodCurso and htrCodEvento, and the remaining
        ' seven stay in key order.
        sSQL = sSQL & " ON TRN_HIST_TREINAMENTO(htrCodPessoa,htrCodHabilConhecim,htrCodLotacao,htrCodEmpresa,htrCodPlanoCapacitacao,htrVersaoPlano,htrRevisaoPlano)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If
        ' Case 53 goes on to the copy once the index exists.
        oPilha.Push(53)
        GoTo LABEL_EXECUTA

LABEL_COPIA_TRHISTTRN:
        ' Case 54 continues at TRN_HIST_TREIN_TEMP.
        oPilha.Push(54)
        GoTo LABEL_COPIA_DADOS

LABEL_ALTERA_TRHSTTRTMP:
        sProcesso = "Alterando TRN_HIST_TREIN_TEMP"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_HIST_TREIN_TEMP" & sAlt & sAP
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(55)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_HIST_TREIN_TEMP"
            oPilha.Push(56)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRHSTTRTMP:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_HIST_TREIN_TEMP" & sAlt & sAP
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(57)
            ' Case 57 goes straight to the copy. No index is built for TRN_HIST_TREIN_TEMP on
            ' either path.
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_HIST_TREIN_TEMP"
            ' Same key as TRN_HIST_TREINAMENTO but without htrApropriacao. Its own saved copy
            ' determines the columns this list must match.
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_HIST_TREIN_TEMP ("
            sSQL = sSQL & "htrCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "htrCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodHabilConhecim " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "htrCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "htrCodPlanoCapacitacao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "htrVersaoPlano " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "htrRevisaoPlano " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "htrCusto " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "htrCargaHoraria " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "htrCodPlanoOrigem " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "htrVerPlanoOrigem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "htrRevPlanoOrigem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_TRHSTTRTMP"
            ' Same nine key columns as TRN_HIST_TREINAMENTO, under its own constraint name
            ' PK_TRHSTTRTMP.
            sSQL = sSQL & " PRIMARY KEY (htrCodPessoa,htrCodCurso,htrCodEvento,htrCodHabilConhecim,htrCodLotacao,htrCodEmpresa,htrCodPlanoCapacitacao,htrVersaoPlano,htrRevisaoPlano)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(58)
            GoTo LABEL_EXECUTA
        End If

LABEL_COPIA_TRHSTTRTMP:
        ' Case 59 continues at TRN_EVENTO_HABILIDADE, the last of the tables rebuilt in this
        ' pattern.
        oPilha.Push(59)
        GoTo LABEL_COPIA_DADOS

LABEL_ALTERA_TRTREVTHBL:
        sProcesso = "Alterando TRN_EVENTO_HABILIDADE"
        If mClasseBD = 0 Then
            sSQL = "ALTER TABLE TRN_EVENTO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "ehpCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(60)
            GoTo LABEL_EXECUTA
        Else
            sTabela = "TRN_EVENTO_HABILIDADE"
            oPilha.Push(61)
            GoTo LABEL_GRAVA_TEMP
        End If

LABEL_RECRIA_TRTREVTHBL:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE TRN_EVENTO_HABILIDADE" & sAlt & sAP
            sSQL = sSQL & "ehpCodHabilConhecimento " & fTpDado(10, 8, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(62)
            GoTo LABEL_EXECUTA
        Else
            sProcesso = "Recriando TRN_EVENTO_HABILIDADE"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_EVENTO_HABILIDADE ("
            sSQL = sSQL & "ehpCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "ehpCodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "ehpCodEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "ehpCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "ehpCodHabilConhecimento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & " CONSTRAINT PK_TREVTHBL"
            ' All five columns form the key, so the table holds no data outside it.
            sSQL = sSQL & " PRIMARY KEY (ehpCodEmpresa,ehpCodCurso,ehpCodEvento,ehpCodPessoa,ehpCodHabilConhecimento)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(63)
            GoTo LABEL_EXECUTA
        End If

LABEL_COPIA_TRTREVTHBL:
        ' Case 64 ends the rebuilds and continues at the CST_HIST_AGENDAMENTO layout check.
        oPilha.Push(64)
        GoTo LABEL_COPIA_DADOS

' CodEmpresa marks the new layout. If the column is missing but the table exists, the table is
' dropped without keeping its rows and created again (Case 65). If the column is missing and there
' is no table, control falls through to the CREATE. If the column is present, both steps are
' skipped.
LABEL_VERIFICA_CST_HIST_AGENDAMENTO:
        If Not fSeJaExisteColuna("CST_HIST_AGENDAMENTO", "CodEmpresa") Then
            If fSeJaExisteTabela("CST_HIST_AGENDAMENTO") Then
                sProcesso = "Removendo CST_HIST_AGENDAMENTO"
                sSQL = "DROP TABLE CST_HIST_AGENDAMENTO"
                oPilha.Push(65)
                GoTo LABEL_EXECUTA
            End If
        Else
            GoTo LABEL_VERIFICA_CST_TIPO_AGENDAMENTO
        End If

LABEL_CRIA_CSTHSTAGEND:
        sProcesso = "Criando CST_HIST_AGENDAMENTO"
        sSQL = "CREATE " & mTableComplemento & " TABLE CST_HIST_AGENDAMENTO ("
        sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
        sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
        sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
        sSQL = sSQL & "CodAgendamento " & fTpDado(10, 10, True, 0)
        sSQL = sSQL & "DataRegistro " & fTpDado(8, 0, True, 0)
        sSQL = sSQL & "HoraRegistro " & fTpDado(10, 4, True, 0)
        sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "CodUsuario " & fTpDado(10, 15, False, 0)
        sSQL = sSQL & "Constraint PK_HAAGEND "
        ' Six-column key including DataRegistro and HoraRegistro, so one person can have several
        ' entries for the same agendamento code, one per date and time.
        sSQL = sSQL & "Primary Key(CodPessoa,CodEmpresa,NroFilial,CodAgendamento,DataRegistro,HoraRegistro)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 66 moves on to the CST_TIPO_AGENDAMENTO check, the label directly below. The DROP
        ' path and the falling-through path both end there after this CREATE.
        oPilha.Push(66)
        GoTo LABEL_EXECUTA

' Same rule as CST_HIST_AGENDAMENTO. When CodEmpresa is present, control jumps past the CREATE to
' LABEL_ALTERA_RESPROCSSEL.
LABEL_VERIFICA_CST_TIPO_AGENDAMENTO:
        If Not fSeJaExisteColuna("CST_TIPO_AGENDAMENTO", "CodEmpresa") Then
            If fSeJaExisteTabela("CST_TIPO_AGENDAMENTO") Then
                sProcesso = "Removendo CST_TIPO_AGENDAMENTO"
                sSQL = "DROP TABLE CST_TIPO_AGENDAMENTO"
                oPilha.Push(67)
                GoTo LABEL_EXECUTA
            End If
        Else
            GoTo LABEL_ALTERA_RESPROCSSEL
        End If

LABEL_CRIA_CSTTPAGEND:
        sProcesso = "Criando CST_TIPO_AGENDAMENTO"
        sSQL = "CREATE " & mTableComplemento & " TABLE CST_TIPO_AGENDAMENTO ("
        sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
        sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
        sSQL = sSQL & "Codigo " & fTpDado(10, 10, True, 0)
        sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
        sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "Endereco1 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "Endereco2 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "NroMaxAgDia " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "AcaoAgMaxDia " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "NroMaxAgHora " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "AcaoAgMaxHora " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "Constraint PK_CSTTPAGEND "
        ' Keyed by company, branch and code, so each branch keeps its own set of agendamento
        ' types.
        sSQL = sSQL & "Primary Key(CodEmpresa,NroFilial,Codigo)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 68 continues at RES_PROC_SELETIVO, the same place reached when CST_TIPO_AGENDAMENTO
        ' already has CodEmpresa.
        oPilha.Push(68)
        GoTo LABEL_EXECUTA

LABEL_ALTERA_RESPROCSSEL:
        If Not fSeJaExisteColuna("RES_PROC_SELETIVO", "pslDataLimite") Then
            sProcesso = "Alterando RES_PROC_SELETIVO"
            sSQL = "ALTER TABLE RES_PROC_SELETIVO" & sInc & sAP
            sSQL = sSQL & "pslDataLimite " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(69)
            GoTo LABEL_EXECUTA
        End If

LABEL_ATUALIZA_CRLHSTPESSPRF:
        If Not fSeJaExisteColuna("CRL_HISTORICO_PESSOA_PERFIL", "CodAvaliador") Then
            sProcesso = "Alterando CRL_HISTORICO_PESSOA_PERFIL"
            sSQL = "ALTER TABLE CRL_HISTORICO_PESSOA_PERFIL" & sInc & sAP
            ' CodAvaliador is added with type code 10 and length 15, the same as CodUsuario in
            ' CST_HIST_AGENDAMENTO and linCodEletronico in LINHA.
            sSQL = sSQL & "CodAvaliador " & fTpDado(10, 15, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(70)
            GoTo LABEL_EXECUTA
        End If

LABEL_ATUALIZA_CAD_FATOR:
        If Not fSeJaExisteColuna("CAD_FATOR", "Avaliador") Then
            sProcesso = "Alterando CAD_FATOR"
            sSQL = "ALTER TABLE CAD_FATOR" & sInc & sAP
            sSQL = sSQL & "Avaliador " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(71)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_CAD_FATOR_GRAU:
        If Not fSeJaExisteColuna("CAD_FATOR_GRAU", "DescricaoWEB") Then
            sProcesso = "Alterando CAD_FATOR_GRAU"
            sSQL = "ALTER TABLE CAD_FATOR_GRAU" & sInc & sAP
            sSQL = sSQL & "DescricaoWEB " & fTpDado(10, 254, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(72)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CST_SIS_PERFIL_FILIAL:
        If Not fSeJaExisteColuna("CST_SIS_PERFIL_FILIAL", "CodPerfil") Then
            sProcesso = "Criando CST_SIS_PERFIL_FILIAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_SIS_PERFIL_FILIAL ("
            sSQL = sSQL & "CodPerfil " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Constraint PK_CST_PRFL_FIL "
            sSQL = sSQL & "Primary Key(CodPerfil,CodEmpresa,NroFilial)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(73)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_HEADCOUNTCOMP:
        If Not fSeJaExisteColuna("HEADCOUNTCOMP", "CodEmpresa") Then
            sProcesso = "Criando HEADCOUNTCOMP"
            sSQL = "CREATE " & mTableComplemento & " TABLE HEADCOUNTCOMP ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "QtdAtivos " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "QtdAfastados " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "QtdAdmitidos " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "QtdDemitidos " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "QtdEspontanea " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Quebra " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "AgrupLotac " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SubDivisao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_HEADCOUNTCP "
            ' The key runs from company and competence down to branch, lotação and person, so each
            ' person appears once per competence and unit.
            sSQL = sSQL & "Primary Key(CodEmpresa,Competencia,NroFilial,CodLotacao,CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(74)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_ADVOGADO:
        ' Like the other CPJ_* steps, this is gated on the first column of the table it creates.
        If Not fSeJaExisteColuna("CPJ_ADVOGADO", "Codigo") Then
            sProcesso = "Criando CPJ_ADVOGADO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_ADVOGADO ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Nome " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "OAB " & fTpDado(10, 20, False, 0)
            ' CodEscritorio uses type code 3, like the CodEscritorio key of CPJ_ESCR_ADVOCACIA
            ' created two steps later. No foreign key is declared.
            sSQL = sSQL & "CodEscritorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_CAD_ADV "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(75)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_ENDERECO:
        If Not fSeJaExisteColuna("CPJ_ENDERECO", "Codigo") Then
            sProcesso = "Criando CPJ_ENDERECO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_ENDERECO ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Logradouro " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Numero " & fTpDado(10, 5, False, 0)
            sSQL = sSQL & "Complemento " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Bairro " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Municipio " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Estado " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "CEP " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DDD " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TelFixos " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "TelCelulares " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Fax " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_CPJ_END "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(76)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_ESCR_ADVOCACIA:
        If Not fSeJaExisteColuna("CPJ_ESCR_ADVOCACIA", "CodEscritorio") Then
            sProcesso = "Criando CPJ_ESCR_ADVOCACIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_ESCR_ADVOCACIA ("
            sSQL = sSQL & "CodEscritorio " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeFantasia " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "RazaoSocial " & fTpDado(10, 128, False, 0)
            sSQL = sSQL & "CNPJ " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "OAB " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Email " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "WebSite " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "TelCelular " & fTpDado(10, 30, False, 0)
            ' CodEndereco uses type code 3, like the Codigo key of CPJ_ENDERECO. No foreign key
            ' links the two tables.
            sSQL = sSQL & "CodEndereco " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESCRADV "
            sSQL = sSQL & "Primary Key(CodEscritorio)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(77)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_FASE_AUDIENCIA:
        If Not fSeJaExisteColuna("CPJ_FASE_AUDIENCIA", "Processo") Then
            sProcesso = "Criando CPJ_FASE_AUDIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_FASE_AUDIENCIA ("
            ' Processo has length 30, the same as Numero in CPJ_PROCESSO, and it is the first key
            ' column of every CPJ_FASE_* table.
            sSQL = sSQL & "Processo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "CodFase " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataFase " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "DataAudiencia " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraAudiencia " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "CodMotivo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_PFASE_AUD "
            sSQL = sSQL & "Primary Key(Processo,CodFase,DataFase,DataAudiencia)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(78)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_FASE_BLOQUEIOBANCO:
        If Not fSeJaExisteColuna("CPJ_FASE_BLOQUEIOBANCO", "Processo") Then
            sProcesso = "Criando CPJ_FASE_BLOQUEIOBANCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_FASE_BLOQUEIOBANCO ("
            sSQL = sSQL & "Processo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "CodFase " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataFase " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "DataBloqueio " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "CodBanco " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "NumeroConta " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ValorBloqueado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "DataDesBloqueio " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Pagto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_BLOQBCO "
            sSQL = sSQL & "Primary Key(Processo,CodFase,DataFase,DataBloqueio,CodBanco)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(79)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_FASE_BLOQUEIOBENS:
        If Not fSeJaExisteColuna("CPJ_FASE_BLOQUEIOBENS", "Processo") Then
            sProcesso = "Criando CPJ_FASE_BLOQUEIOBENS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_FASE_BLOQUEIOBENS ("
            sSQL = sSQL & "Processo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "CodFase " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataFase " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "DataBloqueio " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "NroBem " & fTpDado(10, 20, True, 0)
            sSQL = sSQL & "NomeBem " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "NotaFiscal " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ValorReal " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ValorPenhorado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "DataBaixa " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "Constraint PK_BLOQBENS "
            sSQL = sSQL & "Primary Key(Processo,CodFase,DataFase,DataBloqueio,NroBem)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(80)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_FASE_DEPJUDICIAL:
        If Not fSeJaExisteColuna("CPJ_FASE_DEPJUDICIAL", "Processo") Then
            sProcesso = "Criando CPJ_FASE_DEPJUDICIAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_FASE_DEPJUDICIAL ("
            sSQL = sSQL & "Processo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "CodFase " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataFase " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "DataDeposito " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "Valor " & fTpDado(7, 0, False, 0)
            ' CodMotivo is marked True because it belongs to the key. It comes after Valor in the
            ' column list, so column order and key order differ here.
            sSQL = sSQL & "CodMotivo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Pago " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_FASE_DEPJUD "
            sSQL = sSQL & "Primary Key(Processo,CodFase,DataFase,DataDeposito,CodMotivo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(81)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_JUIZ:
        If Not fSeJaExisteColuna("CPJ_JUIZ", "Codigo") Then
            sProcesso = "Criando CPJ_JUIZ"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_JUIZ ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Nome " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_JUIZ "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(82)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_MOTIVO_AUDIENCIA:
        If Not fSeJaExisteColuna("CPJ_MOTIVO_AUDIENCIA", "Codigo") Then
            sProcesso = "Criando CPJ_MOTIVO_AUDIENCIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_MOTIVO_AUDIENCIA ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_MOTAUD "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(83)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_MOTIVO_DEPOSITO:
        If Not fSeJaExisteColuna("CPJ_MOTIVO_DEPOSITO", "Codigo") Then
            sProcesso = "Criando CPJ_MOTIVO_DEPOSITO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_MOTIVO_DEPOSITO ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_MOTDEP "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(84)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_PROCESSO:
        If Not fSeJaExisteColuna("CPJ_PROCESSO", "Numero") Then
            sProcesso = "Criando CPJ_PROCESSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO ("
            sSQL = sSQL & "Numero " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "Reclamacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Reclamacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Reclamacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Reclamacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Reclamacao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Reclamacao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "DataEntrada " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DataEncerramento " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "VaraJunta " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "ValorEstimado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ValorLiquidado " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ValorINSS " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ValorFGTS " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ValorCustas " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "CodAdvRecte " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodAdvDefesa " & fTpDado(3, 0, False, 0)
            ' CodAdvRecte, CodAdvDefesa and CodJuiz use type code 3, the same as the Codigo keys
            ' of CPJ_ADVOGADO and CPJ_JUIZ.
            sSQL = sSQL & "CodJuiz " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Constraint PK_PROCESSO "
            sSQL = sSQL & "Primary Key(Numero)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(85)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_PROCESSO_FASE:
        If Not fSeJaExisteColuna("CPJ_PROCESSO_FASE", "Numero") Then
            sProcesso = "Criando CPJ_PROCESSO_FASE"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_FASE ("
            sSQL = sSQL & "Numero " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "TipoFase " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "DataFase " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Descricao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_PROC_FASE "
            ' The key is the process Numero with TipoFase and DataFase. The CPJ_FASE_* tables hold
            ' the same values in columns named Processo, CodFase and DataFase.
            sSQL = sSQL & "Primary Key(Numero,TipoFase,DataFase)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(86)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_PROCESSO_RECTE:
        If Not fSeJaExisteColuna("CPJ_PROCESSO_RECTE", "Processo") Then
            sProcesso = "Criando CPJ_PROCESSO_RECTE"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_PROCESSO_RECTE ("
            sSQL = sSQL & "Processo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "Identificacao " & fTpDado(10, 20, True, 0)
            sSQL = sSQL & "NomeReclamante " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "TipoIdentificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "Preponderante " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodAgrupamento " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "CodTipoPessoa " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Matricula " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Observacao6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "CPF " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "RG " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_PROCRECTE "
            ' Keyed on process and Identificacao. TipoIdentificacao lies outside the key, so it
            ' cannot tell apart two rows that have the same identification.
            sSQL = sSQL & "Primary Key(Processo,Identificacao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(87)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CPJ_TIPO_FASE:
        If Not fSeJaExisteColuna("CPJ_TIPO_FASE", "Codigo") Then
            sProcesso = "Criando CPJ_TIPO_FASE"
            sSQL = "CREATE " & mTableComplemento & " TABLE CPJ_TIPO_FASE ("
            sSQL = sSQL & "Codigo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_TIPOFASE "
            sSQL = sSQL & "Primary Key(Codigo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(88)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RGL_GRAF_AFASTAMENTO:
        If Not fSeJaExisteColuna("RGL_GRAF_AFASTAMENTO", "NroEstacao") Then
            sProcesso = "Criando RGL_GRAF_AFASTAMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_AFASTAMENTO ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodRelatorio " & fTpDado(10, 8, True, 0)
            ' TipoRelatorio and the two TipoQuebra columns are outside the key, while every other
            ' code column up to TipoAfastamento is inside it.
            sSQL = sSQL & "TipoRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "TipoAfastamento " & fTpDado(10, 2, True, 0)
            sSQL = sSQL & "DenominacaoAfastamento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "Valor " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Constraint PK_GRFAFAST "
            ' Ten-column key. It puts Competencia and TipoAfastamento before CodPessoa, although
            ' CodPessoa comes first in the column list.
            sSQL = sSQL & "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,Competencia,TipoAfastamento,CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(89)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RGL_GRAF_MOV_OCORR:
        ' Gated on FaseProc, the first key column. CodPessoa and NroFilialAtu are outside the key.
        If Not fSeJaExisteColuna("RGL_GRAF_MOV_OCORR", "FaseProc") Then
            sProcesso = "Criando RGL_GRAF_MOV_OCORR"
            sSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_OCORR ("
            sSQL = sSQL & "FaseProc " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodTipoPessoa " & fTpDado(10, 2, True, 0)
            sSQL = sSQL & "NroMatrExterno " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroSeql " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "NroFilialAtu " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Ocorrencia " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "Constraint PK_GRFOCORR "
            sSQL = sSQL & "Primary Key(FaseProc,CodEmpresa,NroFilial,CodTipoPessoa,NroMatrExterno,NroSeql)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(90)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RGL_GRAF_MOV_TRAB:
        If Not fSeJaExisteColuna("RGL_GRAF_MOV_TRAB", "CodEmpresa") Then
            sProcesso = "Criando RGL_GRAF_MOV_TRAB"
            sSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOV_TRAB ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NomeColab " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "Constraint PK_GRFTRAB "
            sSQL = sSQL & "Primary Key(CodEmpresa,CodPessoa,NroFilial)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(91)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RGL_GRAF_MOVIMENTO:
        If Not fSeJaExisteColuna("RGL_GRAF_MOVIMENTO", "NroEstacao") Then
            sProcesso = "Criando RGL_GRAF_MOVIMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE RGL_GRAF_MOVIMENTO ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodRelatorio " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "TipoRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodQuebra " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DenomQuebra " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ValorInteiro " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "ValorFinanc " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_GRFMOVTO "
            ' CodQuebra comes before Competencia in the key although it follows it in the column
            ' list.
            sSQL = sSQL & "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,CodQuebra,Competencia,CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(92)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_GRAF_FINANCEIRO:
        If Not fSeJaExisteColuna("GRAF_FINANCEIRO", "NroEstacao") Then
            ' GRAF_FINANCEIRO gets exactly the column list and key of RGL_GRAF_MOVIMENTO. Only the
            ' table name and the constraint name differ.
            sProcesso = "Criando GRAF_FINANCEIRO"
            sSQL = "CREATE " & mTableComplemento & " TABLE GRAF_FINANCEIRO ("
            sSQL = sSQL & "NroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodRelatorio " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "TipoRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "TipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodArea " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "CodQuebra " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "DenomQuebra " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ValorInteiro " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "ValorFinanc " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_GRFFINANC "
            sSQL = sSQL & "Primary Key(NroEstacao,CodEmpresa,CodRelatorio,NroFilial,CodLotacao,CodGPS,CodArea,CodQuebra,Competencia,CodPessoa)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(93)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_FICHADET:
        ' Each RES_ENTRDESL_* table is gated on its own first key column.
        If Not fSeJaExisteColuna("RES_ENTRDESL_FICHADET", "efdCodFicha") Then
            sProcesso = "Criando RES_ENTRDESL_FICHADET"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_FICHADET ("
            sSQL = sSQL & "efdCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "efdCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "efdOrdemQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLFD "
            sSQL = sSQL & "Primary Key(efdCodFicha,efdCodQuestao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(94)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_FICHAHDR:
        If Not fSeJaExisteColuna("RES_ENTRDESL_FICHAHDR", "efhCodFicha") Then
            sProcesso = "Criando RES_ENTRDESL_FICHAHDR"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_FICHAHDR ("
            sSQL = sSQL & "efhCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "efhDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLFH "
            sSQL = sSQL & "Primary Key(efhCodFicha)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(95)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_INDIV:
        If Not fSeJaExisteColuna("RES_ENTRDESL_INDIV", "einCodEmpresa") Then
            sProcesso = "Criando RES_ENTRDESL_INDIV"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_INDIV ("
            sSQL = sSQL & "einCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "einCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "einCodFicha " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "einNroFicha " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "einCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "einColunaResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "einTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "einTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLINDV "
            ' Five-column key. einNroFicha allows several rows for the same person and ficha.
            sSQL = sSQL & "Primary Key(einCodEmpresa,einCodPessoa,einCodFicha,einNroFicha,einCodQuestao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(96)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_QUESTAO:
        If Not fSeJaExisteColuna("RES_ENTRDESL_QUESTAO", "eqsCodQuestao") Then
            sProcesso = "Criando RES_ENTRDESL_QUESTAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_QUESTAO ("
            sSQL = sSQL & "eqsCodQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "eqsTipoQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eqsTexto " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "eqsCodGrupo " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLQST "
            sSQL = sSQL & "Primary Key(eqsCodQuestao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(97)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_TABIMP:
        If Not fSeJaExisteColuna("RES_ENTRDESL_TABIMP", "etiNroEstacao") Then
            sProcesso = "Criando RES_ENTRDESL_TABIMP"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_TABIMP ("
            sSQL = sSQL & "etiNroEstacao " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "etiCodRelatorio " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "etiTipoQuebraRelatorio " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiTipoQuebraLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiNroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "etiCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiCompetencia " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "etiTipo " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiNroQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiNroColunaResp " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etiCodQuestao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiTituloColuna " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "etiFreqResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etiPercentual " & fTpDado(7, 0, False, 0)
            ' etiTotalRespostas uses the same type code and length as the six answer text columns
            ' that follow it.
            sSQL = sSQL & "etiTotalRespostas " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta1 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta2 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta3 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta4 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta5 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiTextoResposta6 " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "etiNroOrdem " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLIMPR "
            sSQL = sSQL & "Primary Key(etiNroEstacao,etiCodEmpresa,etiCodRelatorio,etiNroFilial,etiCodLotacao,etiCodPessoa,etiCompetencia,etiTipo,etiNroQuestao,etiNroColunaResp)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(98)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_ENTRDESL_TPQUESTAO:
        If Not fSeJaExisteColuna("RES_ENTRDESL_TPQUESTAO", "etqTipoQuestao") Then
            sProcesso = "Criando RES_ENTRDESL_TPQUESTAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_ENTRDESL_TPQUESTAO ("
            sSQL = sSQL & "etqTipoQuestao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "etqDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "etqTipoResposta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "etqNroColunas " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLTPQS "
            sSQL = sSQL & "Primary Key(etqTipoQuestao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(99)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_QUESTAO_GRUPO:
        ' egrCodGrupo uses the same type code and length, 10 and 3, as eqsCodGrupo in
        ' RES_ENTRDESL_QUESTAO. No foreign key is declared.
        If Not fSeJaExisteColuna("RES_QUESTAO_GRUPO", "egrCodGrupo") Then
            sProcesso = "Criando RES_QUESTAO_GRUPO"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_QUESTAO_GRUPO ("
            sSQL = sSQL & "egrCodGrupo " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "egrDenominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLQGR "
            sSQL = sSQL & "Primary Key(egrCodGrupo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(100)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_RES_TPQUESTAO_TITCOL:
        If Not fSeJaExisteColuna("RES_TPQUESTAO_TITCOL", "etcTipoQuestao") Then
            sProcesso = "Criando RES_TPQUESTAO_TITCOL"
            sSQL = "CREATE " & mTableComplemento & " TABLE RES_TPQUESTAO_TITCOL ("
            sSQL = sSQL & "etcTipoQuestao " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "etcNroOrdem " & fTpDado(10, 70, True, 0)
            sSQL = sSQL & "etcTituloColuna " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Constraint PK_ENTRDESLTPQT "
            sSQL = sSQL & "Primary Key(etcTipoQuestao,etcNroOrdem)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(101)
            GoTo LABEL_EXECUTA
        End If

' Second attempt for the table created unconditionally at the start. It runs only if NroEstacao is
' still missing, so on a normal run it is skipped.
LABEL_CRIA_SIS_CTRL_ACESSO:
        If Not fSeJaExisteColuna("SIS_CTRL_ACESSO", "NroEstacao") Then
            sProcesso = "Criando SIS_CTRL_ACESSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE SIS_CTRL_ACESSO ("
            sSQL = sSQL & "NroEstacao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Controle " & fTpDado(10, 14, False, 0)
            sSQL = sSQL & "StatusConexao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_CTRL_ACESSO "
            sSQL = sSQL & "Primary Key(NroEstacao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 102 goes on to the SIS_LICENCA retry, and Case 103 then goes on to
            ' REM_CONTROLE_CALCULO.
            oPilha.Push(102)
            GoTo LABEL_EXECUTA
        End If

' Second attempt for SIS_LICENCA, gated by its CNPJ column.
LABEL_CRIA_SIS_LICENCA:
        If Not fSeJaExisteColuna("SIS_LICENCA", "CNPJ") Then
            sProcesso = "Criando SIS_LICENCA"
            sSQL = "CREATE " & mTableComplemento & " TABLE SIS_LICENCA ("
            sSQL = sSQL & "CNPJ " & fTpDado(10, 14, True, 0)
            sSQL = sSQL & "RazaoSocial " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Licenca " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_EMP_LICENCA "
            sSQL = sSQL & "Primary Key(CNPJ)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(103)
            GoTo LABEL_EXECUTA
        End If

' One row per NumeroEstacao, since the key holds nothing else.
LABEL_CRIA_REM_CONTROLE_CALCULO:
        If Not fSeJaExisteColuna("REM_CONTROLE_CALCULO", "NumeroEstacao") Then
            sProcesso = "Criando REM_CONTROLE_CALCULO"
            sSQL = "CREATE " & mTableComplemento & " TABLE REM_CONTROLE_CALCULO ("
            sSQL = sSQL & "NumeroEstacao " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Status " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Operacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Modo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ProgFase " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ProgProcesso " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ProgPercLocal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ProgPercGlobal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ErroCodigo " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "ErroMensagem " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "ErroOndeOcorreu " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "ErroTipo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Competencia " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "CodFolha " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "CaracFolha " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DataInicioVigencia " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "CodCustomizacao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "DesprezaMovOriginal " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DeduzPAQFeriasPerdido " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "PermiteRescApropCalc " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Monitoracao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodAgrupamMatricula " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "NumeroFilial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelCodCargo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "SelCodLotacao " & fTpDado(10, 17, False, 0)
            sSQL = sSQL & "SelCodGPS " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelCodSindicato " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "SelTipoCalculo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelDataInicioIntervalo " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "SelDataFimIntervalo " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "SelFeriasColetivas " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelFerColTemAbono " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelFerColTem13Salario " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "SelIDRescColetiva " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "DataProcessamento " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "SelMatriculaInicial " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "SelMatriculaFinal " & fTpDado(4, 0, False, 0)
            ' SelCodEmpresa has length 250, unlike the length-3 CodEmpresa columns elsewhere in
            ' this function.
            sSQL = sSQL & "SelCodEmpresa " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_CTR_CALCULO "
            sSQL = sSQL & "Primary Key(NumeroEstacao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 104 leads to the PROJETO conversion, which first checks for prjHabilitado.
            oPilha.Push(104)
            GoTo LABEL_EXECUTA
        End If

' prjHabilitado marks a PROJETO that is already converted. When it is found, every PROJETO step is
' skipped. With mClasseBD = 0, prjCodProjeto and prjDenominacao are modified in place (Cases 105,
' 106) and prjHabilitado is added afterwards (107). Other engines save the table first through
' LABEL_GRAVA_PROJETO.
LABEL_ALTERA_PROJETO:
        If Not fSeJaExisteColuna("PROJETO", "prjHabilitado") Then
            sProcesso = "Alterando PROJETO"
            If mClasseBD = 0 Then
                sSQL = "ALTER TABLE PROJETO" & sAlt & sAP
                ' prjCodProjeto is set to length 17, the same as pjpCodProjeto in the
                ' PROJETO_PESSOA tables created later.
                sSQL = sSQL & "prjCodProjeto " & fTpDado(10, 17, False, 2)
                sSQL = sSQL & sFP
                oPilha.Push(105)
                GoTo LABEL_EXECUTA
            Else
                ' Goes to save the table. The remaining PROJETO ALTERs are then reached only
                ' through the stack, or skipped by the recreate path.
                GoTo LABEL_GRAVA_PROJETO
            End If
        Else
            ' Skips every PROJETO step when prjHabilitado already exists.
            GoTo LABEL_CRIA_T_PROJETO_PESSOA
        End If

' Reached only through Case 105. LABEL_ALTERA_PROJETO always jumps, so nothing falls through into
' this label.
LABEL_ALTERA_PROJETO_1:
        sSQL = "ALTER TABLE PROJETO" & sAlt & sAP
        sSQL = sSQL & "prjDenominacao " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & sFP
        oPilha.Push(106)
        GoTo LABEL_EXECUTA

LABEL_ALTERA_PROJETO_2:
        ' sInc is used here because prjHabilitado is a new column. It comes after both sAlt
        ' changes, at the end of the engine 0 path.
        sSQL = "ALTER TABLE PROJETO" & sInc & sAP
        sSQL = sSQL & "prjHabilitado " & fTpDado(3, 0, False, 4)
        sSQL = sSQL & sFP
        ' Case 107 leads to the PROJETO_PESSOA conversion, the same place reached directly when
        ' prjHabilitado already exists.
        oPilha.Push(107)
        GoTo LABEL_EXECUTA

' Case 108 continues at LABEL_RECRIA_PROJETO with PROJETO saved in T_PROJETO.
LABEL_GRAVA_PROJETO:
        ' sProcesso still holds "Alterando PROJETO" from LABEL_ALTERA_PROJETO, so the save and any
        ' error in it are reported under that text.
        sTabela = "PROJETO"
        oPilha.Push(108)
        GoTo LABEL_GRAVA_TEMP

' With mClasseBD = 1 the table is now empty. Both columns are modified (Cases 109, 110), the rows
' are copied back (111), and only then is prjHabilitado added (112). Other engines recreate
' PROJETO without prjHabilitado (113), copy the rows back (114) and then add it (115).
' prjHabilitado must come after the copy, because T_PROJETO has no such column and the positional
' SELECT * would not line up.
LABEL_RECRIA_PROJETO:
        If (mClasseBD = 1) Then
            sSQL = "ALTER TABLE PROJETO" & sAlt & sAP
            sSQL = sSQL & "prjCodProjeto " & fTpDado(10, 17, False, 2)
            sSQL = sSQL & sFP
            oPilha.Push(109)
            GoTo LABEL_EXECUTA
        Else
            ' No id is pushed here, because the CREATE at LABEL_CRIA_PROJETO pushes its own and
            ' continues through Cases 113 to 115.
            GoTo LABEL_CRIA_PROJETO
        End If

' Reached only through Case 109, after prjCodProjeto has been modified on the emptied table.
LABEL_RECRIA_PROJETO_1:
        sSQL = "ALTER TABLE PROJETO" & sAlt & sAP
        sSQL = sSQL & "prjDenominacao " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & sFP
        oPilha.Push(110)
        GoTo LABEL_EXECUTA

LABEL_RECRIA_PROJETO_2:
        ' Case 111 leads to adding prjHabilitado once the saved rows are back in PROJETO.
        oPilha.Push(111)
        GoTo LABEL_COPIA_DADOS

' Reached only through Case 111, after the rows are back in PROJETO.
LABEL_RECRIA_PROJETO_3:
        sSQL = "ALTER TABLE PROJETO" & sInc & sAP
        sSQL = sSQL & "prjHabilitado " & fTpDado(3, 0, False, 4)
        sSQL = sSQL & sFP
        oPilha.Push(112)
        GoTo LABEL_EXECUTA

' Same three columns, in the same order, as the saved T_PROJETO. prjHabilitado is left out here
' and added by LABEL_COPIA_PROJETO_1 after the copy.
LABEL_CRIA_PROJETO:
        sProcesso = "Recriando PROJETO"
        sSQL = "CREATE " & mTableComplemento & " TABLE PROJETO ("
        sSQL = sSQL & "prjCodProjeto " & fTpDado(10, 17, True, 0)
        sSQL = sSQL & "prjDenominacao " & fTpDado(10, 70, False, 0)
        sSQL = sSQL & "prjReserva " & fTpDado(10, 30, False, 0)
        sSQL = sSQL & " CONSTRAINT PK_PROJETO"
        sSQL = sSQL & " PRIMARY KEY (prjCodProjeto)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 113 leads to the copy back from T_PROJETO.
        oPilha.Push(113)
        GoTo LABEL_EXECUTA

LABEL_COPIA_PROJETO:
        oPilha.Push(114)
        GoTo LABEL_COPIA_DADOS

LABEL_COPIA_PROJETO_1:
        sSQL = "ALTER TABLE PROJETO" & sInc & sAP
        sSQL = sSQL & "prjHabilitado " & fTpDado(3, 0, False, 4)
        sSQL = sSQL & sFP
        oPilha.Push(115)
        GoTo LABEL_EXECUTA

' pjpCompetInicial in T_PROJETO_PESSOA marks the conversion as started. When it is found, the
' whole PROJETO_PESSOA conversion is skipped and flow goes on to the LOTACAO_RESPONSAVEL one. The
' temporary table keeps the old key (pjpCodPessoa, pjpCodProjeto), with pjpCompetInicial not part
' of it.
LABEL_CRIA_T_PROJETO_PESSOA:
        If Not fSeJaExisteColuna("T_PROJETO_PESSOA", "pjpCompetInicial") Then
            sProcesso = "Criando tabela temporária para PROJETO_PESSOA"
            sSQL = "CREATE " & mTableComplemento & " TABLE T_PROJETO_PESSOA ("
            sSQL = sSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "pjpCompetInicial " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_T_PRJPESSOA"
            sSQL = sSQL & " PRIMARY KEY (pjpCodPessoa,pjpCodProjeto)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 116 leads to phase 1 of the conversion.
            oPilha.Push(116)
            GoTo LABEL_EXECUTA
        Else
            ' Jumping here also skips phase 1, the DROP and phase 2. Those steps are reached only
            ' through Cases 116 to 118, or by falling through from the CREATE step.
            GoTo LABEL_CRIA_T_LOTACAO_RESPONSAVEL
        End If

' Phase 1 is called directly, not through LABEL_EXECUTA, so its work is not counted in the
' progress or passed through AtualizaPostgres by this function. It runs while the old
' PROJETO_PESSOA still exists, and the DROP below comes after it. T_PROJETO_PESSOA is not dropped
' anywhere in this function.
LABEL_POPULA_PROJETO_PESSOA:
        ' CONVERSOR PROJETO_PESSOA BLOCO 1
        If Not fConverteFase1ProjPessoa() Then
            ' mMsgErro is a module-level value, not the local sMsgErro built by TrataErro. The
            ' result is whatever mMsgErro holds when phase 1 reports failure.
            fSvcPack01 = mMsgErro
            ' LABEL_FIM closes the progress window. PROJETO_PESSOA is left in place, because the
            ' DROP below has not run.
            GoTo LABEL_FIM
        End If
        ' sProcesso still holds the temporary-table text from LABEL_CRIA_T_PROJETO_PESSOA, so this
        ' DROP is shown in the progress window and in any error under that text.
        sSQL = "DROP TABLE PROJETO_PESSOA"
        ' Case 117 leads to creating the new PROJETO_PESSOA.
        oPilha.Push(117)
        GoTo LABEL_EXECUTA

' The new key adds pjpCompetInicial, which is marked as a key column here. This runs only after
' phase 1 and the DROP.
LABEL_CRIA_PROJETO_PESSOA:
        sProcesso = "Criando nova tabela para PROJETO_PESSOA"
        sSQL = "CREATE " & mTableComplemento & " TABLE PROJETO_PESSOA ("
        sSQL = sSQL & "pjpCodPessoa " & fTpDado(4, 0, True, 0)
        sSQL = sSQL & "pjpCodProjeto " & fTpDado(10, 17, True, 0)
        sSQL = sSQL & "pjpCompetInicial " & fTpDado(4, 0, True, 0)
        sSQL = sSQL & "pjpCompetFinal " & fTpDado(4, 0, False, 0)
        sSQL = sSQL & "pjpParticipacao " & fTpDado(7, 0, False, 0)
        sSQL = sSQL & "pjpPreponderante " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "pjpIdValido " & fTpDado(3, 0, False, 0)
        sSQL = sSQL & "pjpReserva " & fTpDado(10, 50, False, 0)
        sSQL = sSQL & " CONSTRAINT PK_PROJPESSOA"
        sSQL = sSQL & " PRIMARY KEY (pjpCodPessoa,pjpCodProjeto,pjpCompetInicial)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 118 leads to phase 2, which needs the table just created.
        oPilha.Push(118)
        GoTo LABEL_EXECUTA

' Phase 2 runs once the new table exists. No id is pushed, so control falls straight into the next
' label with the stack empty.
LABEL_POPULA_PROJETO_PESSOA_FASE_2:
        ' CONVERSOR PROJETO_PESSOA BLOCO 2
        If Not fConverteFase2ProjPessoa() Then
            ' Same exit as the phase 1 failure. At this point the old PROJETO_PESSOA has already
            ' been dropped and the new one exists.
            fSvcPack01 = mMsgErro
            GoTo LABEL_FIM
        End If

' ltrCodEmpresa in T_LOTACAO_RESPONSAVEL gates this conversion the same way pjpCompetInicial gates
' the PROJETO_PESSOA one. When it is found, flow jumps to SIS_PERFIL_FOLHA.
LABEL_CRIA_T_LOTACAO_RESPONSAVEL:
        If Not fSeJaExisteColuna("T_LOTACAO_RESPONSAVEL", "ltrCodEmpresa") Then
            sProcesso = "Criando tabela temporária para LOTACAO_RESPONSAVEL"
            sSQL = "CREATE " & mTableComplemento & " TABLE T_LOTACAO_RESPONSAVEL ("
            sSQL = sSQL & "ltrCodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "ltrCodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "ltrNroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "ltrCodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "ltrGrauChefia " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "ltrStatusChefia " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & " CONSTRAINT PK_T_LOTRESP"
            sSQL = sSQL & " PRIMARY KEY (ltrCodPessoa,ltrCodEmpresa,ltrNroFilial,ltrCodLotacao)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 119 leads to phase 1 for LOTACAO_RESPONSAVEL.
            oPilha.Push(119)
            GoTo LABEL_EXECUTA
        Else
            ' Skipping here also skips both LOTACAO_RESPONSAVEL phases and the DROP, which are
            ' reached only through Cases 119 to 121.
            GoTo LABEL_CRIA_SIS_PERFIL_FOLHA
        End If

' Phase 1 runs while the old LOTACAO_RESPONSAVEL still exists. It is called outside LABEL_EXECUTA,
' like the PROJETO_PESSOA conversion.
LABEL_POPULA_LOT_RESP:
        ' CONVERSOR LOTACAO_RESPONSAVEL BLOCO 1
        If Not fConverteFase1LotResp() Then
            ' As with PROJETO_PESSOA, the result is mMsgErro, and LOTACAO_RESPONSAVEL is left in
            ' place because its DROP has not run.
            fSvcPack01 = mMsgErro
            GoTo LABEL_FIM
        End If
        ' sProcesso still holds the temporary-table text, so this DROP is reported under it.
        sSQL = "DROP TABLE LOTACAO_RESPONSAVEL"
        oPilha.Push(120)
        GoTo LABEL_EXECUTA

' Same layout and key as T_LOTACAO_RESPONSAVEL. Only the table and constraint names differ.
LABEL_CRIA_LOTACAO_RESPONSAVEL:
        sProcesso = "Criando nova tabela para LOTACAO_RESPONSAVEL"
        sSQL = "CREATE " & mTableComplemento & " TABLE LOTACAO_RESPONSAVEL ("
        sSQL = sSQL & "ltrCodPessoa " & fTpDado(4, 0, True, 0)
        sSQL = sSQL & "ltrCodEmpresa " & fTpDado(10, 3, True, 0)
        sSQL = sSQL & "ltrNroFilial " & fTpDado(3, 0, True, 0)
        sSQL = sSQL & "ltrCodLotacao " & fTpDado(10, 17, True, 0)
        sSQL = sSQL & "ltrGrauChefia " & fTpDado(10, 4, False, 0)
        sSQL = sSQL & "ltrStatusChefia " & fTpDado(10, 1, False, 0)
        sSQL = sSQL & " CONSTRAINT PK_LOTRESP"
        sSQL = sSQL & " PRIMARY KEY (ltrCodPessoa,ltrCodEmpresa,ltrNroFilial,ltrCodLotacao)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 121 leads to phase 2, which falls through to SIS_PERFIL_FOLHA once it succeeds.
        oPilha.Push(121)
        GoTo LABEL_EXECUTA

' Reached through Case 121. Afterwards control falls into SIS_PERFIL_FOLHA without touching the
' stack.
LABEL_POPULA_LOT_RESP_FASE_2:
        ' CONVERSOR LOTACAO_RESPONSAVEL BLOCO 2
        If Not fConverteFase2LotResp() Then
            ' On failure, the old LOTACAO_RESPONSAVEL is already dropped and the new one exists,
            ' so the result is mMsgErro with that state left in place.
            fSvcPack01 = mMsgErro
            GoTo LABEL_FIM
        End If

LABEL_CRIA_SIS_PERFIL_FOLHA:
        If Not fSeJaExisteColuna("SIS_PERFIL_FOLHA", "CodPerfil") Then
            sProcesso = "Criando SIS_PERFIL_FOLHA"
            sSQL = "CREATE " & mTableComplemento & " TABLE SIS_PERFIL_FOLHA ("
            sSQL = sSQL & "CodPerfil " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodFolha " & fTpDado(10, 4, True, 0)
            sSQL = sSQL & "Constraint PK_PERFILFOLHA "
            ' Both columns form the key, so the table holds one row per profile and folha code and
            ' nothing else.
            sSQL = sSQL & "Primary Key(CodPerfil,CodFolha)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 122 continues at BANCO_AGRUPAMENTO.
            oPilha.Push(122)
            GoTo LABEL_EXECUTA
        End If

        ' ***** 06/12/2011
        ' Criação da tabela BANCO_AGRUPAMENTO
LABEL_CRIA_BANCO_AGRUPAMENTO:
        If Not fSeJaExisteColuna("BANCO_AGRUPAMENTO", "bcaCodAgrup") Then
            sProcesso = "Criando BANCO_AGRUPAMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE BANCO_AGRUPAMENTO ("
            sSQL = sSQL & "bcaCodAgrup " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "bcaDenominacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "bcaIdentEmp " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "bcaAgenciaEmp " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "bcaDigAgenEmp " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "bcaNroRazaoContaEmp " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "bcaContaEmp " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "bcaDigContaEmp " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "bcaNroContrato " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "bcaFilialCentralizada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "bcaSequencial " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "bcaReserva " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "Constraint PK_BANCO_AGRUP "
            sSQL = sSQL & "Primary Key(bcaCodAgrup)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(123)
            GoTo LABEL_EXECUTA
        End If

' bcgCodAgrup has the same type as bcaCodAgrup in BANCO_AGRUPAMENTO. No foreign key is declared
' between the two tables.
LABEL_CRIA_BANCO_GRUPO:
        If Not fSeJaExisteColuna("BANCO_GRUPO", "bcgCodAgrup") Then
            sProcesso = "Criando BANCO_GRUPO"
            sSQL = "CREATE " & mTableComplemento & " TABLE BANCO_GRUPO ("
            sSQL = sSQL & "bcgCodAgrup " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "bcgCodBancoAgencia " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "Constraint PK_BANCO_GRUPO "
            sSQL = sSQL & "Primary Key(bcgCodAgrup, bcgCodBancoAgencia)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(124)
            GoTo LABEL_EXECUTA
        End If

        ' 29/12/2011
        ' RGL_GRUPO_HORARIO
LABEL_ALTERA_RGL_GRUPO_HORARIO_1:
        ' Each new column is checked and added on its own, so a table that already has one of them
        ' still gets the other.
        If Not fSeJaExisteColuna("RGL_GRUPO_HORARIO", "IndGrpHorPrincipal") Then
            sProcesso = "Alterando RGL_GRUPO_HORARIO"
            sSQL = "ALTER TABLE RGL_GRUPO_HORARIO" & sInc & sAP
            sSQL = sSQL & "IndGrpHorPrincipal " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(125)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_RGL_GRUPO_HORARIO_2:
        If Not fSeJaExisteColuna("RGL_GRUPO_HORARIO", "CodGrpHorPrincipal") Then
            sProcesso = "Alterando RGL_GRUPO_HORARIO"
            sSQL = "ALTER TABLE RGL_GRUPO_HORARIO" & sInc & sAP
            sSQL = sSQL & "CodGrpHorPrincipal " & fTpDado(10, 8, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(126)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_GPS_MAPA:
        If Not fSeJaExisteColuna("GPS_MAPA", "CodEmpresa") Then
            sProcesso = "Criando GPS_MAPA"
            sSQL = "CREATE " & mTableComplemento & " TABLE GPS_MAPA ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Constraint PK_GPS_MAPA "
            ' All four columns form the key, so GPS_MAPA holds only key columns.
            sSQL = sSQL & "Primary Key(CodEmpresa,NroFilial,CodLotacao,CodGPS)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(127)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_BENEFICIO:
        If Not fSeJaExisteColuna("BENEFICIO", "bnfHabilitado") Then
            sProcesso = "Alterando BENEFICIO"
            sSQL = "ALTER TABLE BENEFICIO" & sInc & sAP
            sSQL = sSQL & "bnfHabilitado " & fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(128)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_CES_CARGO:
        If Not fSeJaExisteColuna("CES_CARGO", "DenomEstrangeira") Then
            sProcesso = "Alterando CES_CARGO"
            sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
            sSQL = sSQL & "DenomEstrangeira " & fTpDado(10, 70, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(129)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_LINHA:
        If Not fSeJaExisteColuna("LINHA", "linCodEletronico") Then
            sProcesso = "Alterando LINHA"
            sSQL = "ALTER TABLE LINHA" & sInc & sAP
            sSQL = sSQL & "linCodEletronico " & fTpDado(10, 15, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(130)
            GoTo LABEL_EXECUTA
        End If

' cadCodDetAssunto uses the same type code and length (10, 10) as CodEncargo in CES_QL_ENCARGOS
' and pcaFonteRecrutamento in PESSOA_CANDIDATO.
LABEL_CRIA_ENCARGOS:
        If Not fSeJaExisteColuna("ENCARGOS", "cadCodDetAssunto") Then
            sProcesso = "Criando ENCARGOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ENCARGOS ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_ENCARGOS "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Case 131 leads to the DELETE for the ENCARGOS header row. That DELETE runs whether
            ' or not this CREATE was needed.
            oPilha.Push(131)
            GoTo LABEL_EXECUTA
        End If

' The DELETE always runs before the INSERT, so running the update again leaves a single 'ENCARGOS'
' header row. Both statements run even when ENCARGOS already existed.
LABEL_CRIA_ENCARGOS_1:
        sProcesso = "Atualizando Características..."
        ' The code is compared as the quoted literal 'ENCARGOS', the same text the INSERT below
        ' writes as its first value.
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='ENCARGOS'"
        oPilha.Push(132)
        GoTo LABEL_EXECUTA

LABEL_CRIA_ENCARGOS_2:
        ' VALUES is positional, with four values in CARACTERISTICA_HEADER column order. A change
        ' to that table's columns breaks this INSERT.
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('ENCARGOS','Encargos do Quadro de Lotação',1,NULL)"
        ' Case 133 moves on to CES_QL_ENCARGOS.
        oPilha.Push(133)
        GoTo LABEL_EXECUTA

LABEL_CRIA_CES_QL_ENCARGOS:
        If Not fSeJaExisteColuna("CES_QL_ENCARGOS", "CodEmpresa") Then
            sProcesso = "Criando CES_QL_ENCARGOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_ENCARGOS ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "TipoPessoa " & fTpDado(10, 2, True, 0)
            sSQL = sSQL & "CodEncargo " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "PercEncargo " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo1 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo2 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo3 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_QLP_ENCARGO "
            sSQL = sSQL & "Primary Key(CodEmpresa,TipoPessoa,CodEncargo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(134)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_FONTEREC:
        If Not fSeJaExisteColuna("FONTEREC", "cadCodDetAssunto") Then
            sProcesso = "Criando FONTEREC"
            sSQL = "CREATE " & mTableComplemento & " TABLE FONTEREC ("
            ' Same layout as ENCARGOS: a key code of length 10, then columns of length 50 and 20.
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_FONTEREC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(135)
            GoTo LABEL_EXECUTA
        End If

' Same DELETE-then-INSERT pairing as ENCARGOS, for the 'FONTEREC' header row.
LABEL_CRIA_FONTEREC_1:
        sProcesso = "Atualizando Características..."
        sSQL = "DELETE FROM CARACTERISTICA_HEADER WHERE cahCodAssunto='FONTEREC'"
        oPilha.Push(136)
        GoTo LABEL_EXECUTA

LABEL_CRIA_FONTEREC_2:
        ' Four positional values, like the ENCARGOS insert, with NULL as the last.
        sSQL = "INSERT INTO CARACTERISTICA_HEADER VALUES ('FONTEREC','Fonte de Recrutamento',1,NULL)"
        oPilha.Push(137)
        GoTo LABEL_EXECUTA

' The four PESSOA_CANDIDATO columns and the three PESSOA_FUNC columns are each checked separately,
' so a partly updated table is completed.
LABEL_ALTERA_PESSOA_CANDIDATO_0:
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaFonteRecrutamento") Then
            sProcesso = "Alterando PESSOA_CANDIDATO"
            sSQL = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            sSQL = sSQL & "pcaFonteRecrutamento " & fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(138)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_CANDIDATO_1:
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao1") Then
            sProcesso = "Alterando PESSOA_CANDIDATO"
            sSQL = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            sSQL = sSQL & "pcaObservacao1 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(139)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_CANDIDATO_2:
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao2") Then
            sProcesso = "Alterando PESSOA_CANDIDATO"
            sSQL = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            sSQL = sSQL & "pcaObservacao2 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(140)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_CANDIDATO_3:
        If Not fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaObservacao3") Then
            sProcesso = "Alterando PESSOA_CANDIDATO"
            sSQL = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
            sSQL = sSQL & "pcaObservacao3 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(141)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_FUNC_1:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao1") Then
            sProcesso = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuObservacao1 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(142)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_FUNC_2:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao2") Then
            sProcesso = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuObservacao2 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(143)
            GoTo LABEL_EXECUTA
        End If

LABEL_ALTERA_PESSOA_FUNC_3:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuObservacao3") Then
            sProcesso = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuObservacao3 " & fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP
            sSQL = sSQL
            oPilha.Push(144)
            GoTo LABEL_EXECUTA
        End If

' Dropped on every run, so MANAD data is not kept. If MANAD does not exist, the DROP fails into
' TrataErro, and Yes still leads on to the CREATE through Case 145.
LABEL_REMOVE_MANAD:
        sProcesso = "Removendo MANAD"
        sSQL = "DROP TABLE MANAD"
        oPilha.Push(145)
        GoTo LABEL_EXECUTA

LABEL_CRIA_MANAD:
        ' No check here. The CREATE runs on every execution right after the DROP, so it succeeds
        ' only when that DROP has removed MANAD first.
        sProcesso = "Criando MANAD"
        sSQL = "CREATE " & mTableComplemento & " TABLE MANAD ("
        sSQL = sSQL & "manCodEmpresa " & fTpDado(10, 3, True, 0)
        sSQL = sSQL & "manChavePrincipal " & fTpDado(10, 20, True, 0)
        sSQL = sSQL & "manNroSequencia " & fTpDado(4, 0, True, 0)
        sSQL = sSQL & "manChaveAux1 " & fTpDado(10, 40, True, 0)
        sSQL = sSQL & "manChaveAux2 " & fTpDado(10, 40, True, 0)
        sSQL = sSQL & "manChaveAux3 " & fTpDado(10, 40, True, 0)
        sSQL = sSQL & "manChaveAux4 " & fTpDado(10, 40, True, 0)
        sSQL = sSQL & "manRegParte1 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "manRegParte2 " & fTpDado(10, 250, False, 0)
        sSQL = sSQL & "Constraint PK_MANAD "
        ' All seven key columns are marked True in fTpDado. The key only distinguishes rows when
        ' all four auxiliary keys are filled.
        sSQL = sSQL & "Primary Key(manCodEmpresa, manChavePrincipal, manNroSequencia, manChaveAux1, manChaveAux2, manChaveAux3, manChaveAux4)"
        If (mClasseBD = 1) Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If
        ' Case 146 continues at TRN_CURSO_GRUPO.
        oPilha.Push(146)
        GoTo LABEL_EXECUTA

LABEL_CRIA_TRN_CURSO_GRUPO:
        If Not fSeJaExisteColuna("TRN_CURSO_GRUPO", "CodEmpresa") Then
            sProcesso = "Criando TRN_CURSO_GRUPO"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_GRUPO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodCursoGrupo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "Constraint PK_CURSOGRP "
            sSQL = sSQL & "Primary Key(CodEmpresa,CodCursoGrupo)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(147)
            GoTo LABEL_EXECUTA
        End If

LABEL_CRIA_CURSO_GRUPO_VINC:
        If Not fSeJaExisteColuna("TRN_CURSO_GRUPO_VINC", "CodEmpresa") Then
            sProcesso = "Criando TRN_CURSO_GRUPO_VINC"
            sSQL = "CREATE " & mTableComplemento & " TABLE TRN_CURSO_GRUPO_VINC ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodCurso " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodCursoGrupo " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "Constraint PK_CURSOGRPVINC "
            ' CodCursoGrupo is outside the key, so each course belongs to at most one group per
            ' company.
            sSQL = sSQL & "Primary Key(CodEmpresa,CodCurso)"
            If (mClasseBD = 1) Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(148)
            GoTo LABEL_EXECUTA
        End If

' The DELETE before the INSERT keeps a single '7700SP1' row when the update runs again.
LABEL_SETA_VERSAO:
        sProcesso = "Alterando DB_VERSAO"
        ' The version literal '7700SP1' appears in this DELETE and in the INSERT below. The two
        ' must stay equal for the DELETE to remove the row written by an earlier run.
        sSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP1'"
        oPilha.Push(149)
        GoTo LABEL_EXECUTA

LABEL_SETA_VERSAO_1:
        ' VALUES is positional: the version text first, then the formatted date, in DB_VERSAO
        ' column order.
        sSQL = "INSERT INTO DB_VERSAO VALUES("
        ' The date is formatted as dd/mm/yyyy and then turned into a literal for the current
        ' engine by CR_fFormatDataEdit with mClasseBD.
        sSQL = sSQL & "'7700SP1'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        oPilha.Push(150)
        GoTo LABEL_EXECUTA

' Reached only through Case 150, after the version row is written. The number of executed
' statements depends on which checks were skipped, so the bar is set to 100 directly.
LABEL_TERMINOU:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result means the whole sequence ran. An update stopped with No in TrataErro
        ' returns the error text instead.
        fSvcPack01 = ""

' Closes the progress window. Both the normal end and a stop from TrataErro pass here, but the
' early tablespace exit does not.
LABEL_FIM:
        ' The phase-failure exits of both conversions also jump here, so they close the window as
        ' well.
        oProg.CR_Termina()
        ' Without this exit, control would run on into TrataErro and the shared tails below.
        Exit Function

' Every failure lands here, including Err.Raise(3) from LABEL_PILHA. Yes resumes at the statement
' after the one that failed. After a failed Execute in LABEL_EXECUTA, that means the progress
' update and the pop still run, so the failed step is skipped and the sequence goes on. No returns
' the message and jumps to LABEL_FIM. Statements that already ran are not undone in this function.
TrataErro:
        ' sSQL holds the last statement stored in it, which is not always the one that failed. The
        ' DELETE and DROP in LABEL_GRAVA_TEMP and LABEL_COPIA_DADOS are executed without being
        ' stored in sSQL.
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine &
        "Processo: " & sProcesso & vbNewLine & sSQL
        ' Only an explicit Yes continues. Any other answer takes the branch that stores the error
        ' text and stops.
        If VB6Methods.MsgBox6(sMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Continues with the statement after the failing one. After a failed Execute, the
            ' step's id is still popped, and the sequence moves on.
            Resume Next
        Else
            ' Only this branch puts the error text in the result. After a Yes, a run that later
            ' reaches LABEL_TERMINOU still returns an empty string, although some steps failed.
            fSvcPack01 = sMsgErro
            ' Resume, rather than GoTo, leaves the error handler, so the error state is cleared
            ' before LABEL_FIM runs.
            Resume LABEL_FIM
        End If

' Common tail for every statement built in sSQL: it is rewritten for Postgres, executed, counted
' in the progress, and then control returns through LABEL_PILHA. sProcesso and sSQL must be set
' before jumping here, because TrataErro shows both when the Execute fails.
LABEL_EXECUTA:

        ' Atualiza strings se for Postgres
        AtualizaPostgres(sSQL)

        ' Executa comando SQL
        mHdlADO.Execute(sSQL)

        ' 07/02/2005 47402
        ' Antes de sair processando algo, verifica o ultimo comando
        ' create table executado e diz que podem ser aceitos
        ' nulos nessa tabela. Eh a solucao paliativa para o ponto
        If mClasseBD = 0 Then
            ' Runs only when mClasseBD = 0, and only after a statement that begins with CREATE,
            ' mTableComplemento and TABLE. CREATE INDEX, ALTER, DROP and the copy statements never
            ' match. The name passed to sSetPermiteStrNula is cut from the end of that prefix up
            ' to the first "(". It therefore depends on the exact prefix the CREATE strings above
            ' begin with.
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            ' InStr returns 0 when the prefix is absent, so only CREATE TABLE statements get past
            ' this test.
            If iPos <> 0 Then
                ' iMax is the first "(" anywhere in sSQL. For these CREATE statements it is the
                ' one that opens the column list right after the table name.
                iMax = InStr(sSQL, "(")
                iPos = iPos + Len("CREATE " & mTableComplemento & " TABLE")
                ' Worked case: if the prefix occupies positions 1 to L and the statement goes on
                ' with " GPS_MAPA (", then iMax is L + 11 and iPos is L + 1. Mid takes 10
                ' characters, " GPS_MAPA ", and Trim leaves GPS_MAPA.
                sAux = Trim(Mid(sSQL, iPos, iMax - iPos))
                ' Called after Execute, so the table named in sAux already exists when
                ' sSetPermiteStrNula receives it.
                sSetPermiteStrNula(sAux)
            End If
        End If

        ' Only statements run through LABEL_EXECUTA are counted, and each adds dIncProg.
        iProgCont = iProgCont + 1
        ' After the tenth counted statement the bar shows 10 × 100 / 123, about 8.13.
        iPos = oProg.CR_SetProgresso(sProcesso, iProgCont * dIncProg)
        ' DoEvents lets the progress window repaint between statements. Without it, the form would
        ' not refresh until the whole update ends.
        VB6Methods.DoEvents6()
        ' Every statement that passes here returns through the stack, including a statement whose
        ' Execute failed and was continued with Yes.
        GoTo LABEL_PILHA

' Puts the rows saved by LABEL_GRAVA_TEMP back into the altered or recreated table, then drops
' T_<table>. sTabela must still name the table saved by the most recent LABEL_GRAVA_TEMP. SELECT
' * copies by column position, so the target must have the same columns, in the same order, as the
' saved copy. That is why chcNroGrau and tchOrigem are added before their tables are saved, and
' prjHabilitado only after PROJETO is copied back.
LABEL_COPIA_DADOS:
        ' These statements are not passed through AtualizaPostgres and do not advance the progress
        ' counter.
        sSQL = "INSERT INTO " & sTabela & " SELECT * FROM T_" & sTabela
        ' sSQL keeps the INSERT text so that TrataErro can show it if the copy fails.
        mHdlADO.Execute(sSQL)
        ' Dropping T_<table> after the copy frees the name, because both SELECT ... INTO and
        ' CREATE TABLE ... AS need it free to save the same table on a later run.
        mHdlADO.Execute("DROP TABLE T_" & sTabela)
        VB6Methods.DoEvents6()
        GoTo LABEL_PILHA

' Saves sTabela into T_<table> before its columns change. This is reached only when mClasseBD is
' not 0, because engine 0 alters these tables in place and never saves them. With mClasseBD = 1
' the original table is kept but emptied, so the ALTER ... MODIFY that follows runs on an empty
' table. Any other engine drops the original, and the next step creates it again with the new key.
' Execution then falls into LABEL_PILHA, which pops the id of the step that sent it here.
LABEL_GRAVA_TEMP:
        If mClasseBD = 1 Then
            ' CREATE TABLE ... AS SELECT copies the columns and rows but not the primary key or
            ' the indexes. That is why the original, which still has them, is emptied with DELETE
            ' rather than dropped.
            sSQL = "CREATE " & mTableComplemento & " TABLE T_" & sTabela & " AS SELECT * FROM " & sTabela
            ' Executed directly rather than through LABEL_EXECUTA, so the save is neither passed
            ' to AtualizaPostgres nor counted in the progress.
            mHdlADO.Execute(sSQL)
            mHdlADO.Execute("DELETE FROM " & sTabela)
        Else
            ' SELECT ... INTO creates T_<table> itself and fails if a table with that name already
            ' exists. The original is dropped only after this statement, so its indexes go with it
            ' and must be built again by the recreate path.
            sSQL = "SELECT * INTO T_" & sTabela & " FROM " & sTabela
            mHdlADO.Execute(sSQL)
            mHdlADO.Execute("DROP TABLE " & sTabela)
        End If
        ' Lets the progress window repaint after the two statements, which set no progress value
        ' of their own.
        VB6Methods.DoEvents6()

' Return point of the hand-built call stack. Each step pushes one id and then jumps to
' LABEL_EXECUTA, LABEL_COPIA_DADOS or LABEL_GRAVA_TEMP. All three end here, so the stack never
' holds more than one entry, and the popped id picks the label to run next. A step whose condition
' is false pushes nothing and falls through to the next label in the source. So the label a Case
' jumps to must match the order the labels appear in, or a skipped step and a run step would lead
' to different places.
LABEL_PILHA:
        ' With a one-entry stack, it is empty here only if some path reached LABEL_PILHA without
        ' pushing. Err.Raise(3) sends that case to TrataErro like any failed statement.
        If oPilha.Count = 0 Then Err.Raise(3)

        ' Every id pushed above needs a Case here. An id with no Case falls past End Select and
        ' leaves the function without passing LABEL_FIM, so CR_Termina is not called and no result
        ' is set. Two ids share one target (23/24, 34/35, 40/41, 46/47, 57/58, 62/63) where the
        ' in-place ALTER branch and the recreate branch meet at the same copy step.
        Select Case oPilha.Pop
            ' Cases 1 and 2 chain the two unchecked CREATE statements at the start.
            ' LABEL_CRIA_SIS_LICENCA_INI and LABEL_CRIA_PESSOA_ACESSO are reached only through
            ' them.
            Case 1
                GoTo LABEL_CRIA_SIS_LICENCA_INI
            Case 2
                GoTo LABEL_CRIA_PESSOA_ACESSO
            Case 3
                GoTo LABEL_CRIA_PESSOA_HIST_SENHA
            Case 4
                GoTo LABEL_CRIA_AVD_AVALIADOR
            Case 5
                GoTo LABEL_CRIA_AVD_COLAB_NAO_AVALIADOS
            Case 6
                GoTo LABEL_CRIA_AVD_COMPETENCIA
            Case 7
                GoTo LABEL_CRIA_AVD_COMPETENCIA_ITEM
            Case 8
                GoTo LABEL_CRIA_AVD_FICHA_COMP_ITEM
            Case 9
                GoTo LABEL_CRIA_AVD_FICHA_COMPETENCIA
            Case 10
                GoTo LABEL_CRIA_AVD_FICHA_HEADER
            Case 11
                GoTo LABEL_CRIA_AVD_FICHA_PESSOA
            Case 12
                GoTo LABEL_CRIA_AVD_FICHA_PESSOA_HEADER
            Case 13
                GoTo LABEL_CRIA_AVD_NIVEL_HIERARQUICO
            Case 14
                GoTo LABEL_CRIA_AVD_RECOMENDACAO
            Case 15
                GoTo LABEL_CRIA_AVD_TENDENCIA
            Case 16
                GoTo LABEL_CRIA_CES_GRUPO_ATIV_COMPET
            Case 17
                GoTo LABEL_ALTERA_CES_CARGO_ESPECIFICACAO
            Case 18
                GoTo LABEL_CRIA_CRL_PESSOA_PERFIL_HIST
            Case 19
                GoTo LABEL_ALTERA_HABILID
            Case 20
                GoTo LABEL_ALTERA_TRPLCAPDET
            ' Engine 0 path: TRN_PLANOCAP_DETALHE was altered in place, so the recreate and copy
            ' labels for it are passed over.
            Case 21
                GoTo LABEL_ALTERA_TRPLCAPACOMP
            ' Save done on the other engines. Continue with the ALTER of the emptied table or the
            ' CREATE of the dropped one.
            Case 22
                GoTo LABEL_RECRIA_TRPLCAPDET
            Case 23, 24
                GoTo LABEL_COPIA_TRPLCAPDET
            Case 25
                GoTo LABEL_ALTERA_TRPLCAPACOMP
            Case 26
                GoTo LABEL_ALTERA_TRPLCAPVLR
            Case 27
                GoTo LABEL_RECRIA_TRPLCAPACOMP
            Case 28
                GoTo LABEL_COPIA_TRPLCAPACOMP
            ' Only the recreate path builds IX1_TRPLCAPACOMP before the copy.
            Case 29
                GoTo LABEL_CRIA_IX1_TRPLCAPACOMP
            Case 30
                GoTo LABEL_COPIA_TRPLCAPACOMP
            Case 31
                GoTo LABEL_ALTERA_TRPLCAPVLR
            ' After the in-place ALTER of TRN_PLANOCAP_VALORES, go to the chcNroGrau check that
            ' comes before TRN_CURSO_HABILIDADE.
            Case 32
                GoTo LABEL_ALTERA_TRCRSHBLTMP1
            Case 33
                GoTo LABEL_RECRIA_TRPLCAPVLR
            Case 34, 35
                GoTo LABEL_COPIA_TRPLCAPVLR
            Case 36
                GoTo LABEL_ALTERA_TRCRSHBLTMP1
            Case 37
                GoTo LABEL_ALTERA_TRCRSHBL
            Case 38
                GoTo LABEL_ALTERA_TRCRGHBLTMP1
            Case 39
                GoTo LABEL_RECRIA_TRCRSHBL
            Case 40, 41
                GoTo LABEL_COPIA_TRCRSHBL
            Case 42
                GoTo LABEL_ALTERA_TRCRGHBLTMP1
            Case 43
                GoTo LABEL_ALTERA_TRCRGHBL
            Case 44
                GoTo LABEL_ALTERA_TRHISTTRN
            Case 45
                GoTo LABEL_RECRIA_TRCRGHBL
            Case 46, 47
                GoTo LABEL_COPIA_TRCRGHBL
            Case 48
                GoTo LABEL_ALTERA_TRHISTTRN
            Case 49
                GoTo LABEL_ALTERA_TRHSTTRTMP
            Case 50
                GoTo LABEL_RECRIA_TRHISTTRN
            ' mClasseBD = 1 kept TRN_HIST_TREINAMENTO with its index, so the copy follows without
            ' LABEL_CRIA_IND_TRHISTTRN.
            Case 51
                GoTo LABEL_COPIA_TRHISTTRN
            Case 52
                GoTo LABEL_CRIA_IND_TRHISTTRN
            Case 53
                GoTo LABEL_COPIA_TRHISTTRN
            Case 54
                GoTo LABEL_ALTERA_TRHSTTRTMP
            Case 55
                GoTo LABEL_ALTERA_TRTREVTHBL
            Case 56
                GoTo LABEL_RECRIA_TRHSTTRTMP
            Case 57, 58
                GoTo LABEL_COPIA_TRHSTTRTMP
            Case 59
                GoTo LABEL_ALTERA_TRTREVTHBL
            Case 60
                GoTo LABEL_VERIFICA_CST_HIST_AGENDAMENTO
            Case 61
                GoTo LABEL_RECRIA_TRTREVTHBL
            Case 62, 63
                GoTo LABEL_COPIA_TRTREVTHBL
            Case 64
                GoTo LABEL_VERIFICA_CST_HIST_AGENDAMENTO
            ' After the DROP, create CST_HIST_AGENDAMENTO in the layout that has CodEmpresa.
            Case 65
                GoTo LABEL_CRIA_CSTHSTAGEND
            Case 66
                GoTo LABEL_VERIFICA_CST_TIPO_AGENDAMENTO
            Case 67
                GoTo LABEL_CRIA_CSTTPAGEND
            Case 68
                GoTo LABEL_ALTERA_RESPROCSSEL
            Case 69
                GoTo LABEL_ATUALIZA_CRLHSTPESSPRF
            Case 70
                GoTo LABEL_ATUALIZA_CAD_FATOR
            Case 71
                GoTo LABEL_ALTERA_CAD_FATOR_GRAU
            Case 72
                GoTo LABEL_CRIA_CST_SIS_PERFIL_FILIAL
            Case 73
                GoTo LABEL_CRIA_HEADCOUNTCOMP
            Case 74
                GoTo LABEL_CRIA_CPJ_ADVOGADO
            Case 75
                GoTo LABEL_CRIA_CPJ_ENDERECO
            Case 76
                GoTo LABEL_CRIA_CPJ_ESCR_ADVOCACIA
            Case 77
                GoTo LABEL_CRIA_CPJ_FASE_AUDIENCIA
            Case 78
                GoTo LABEL_CRIA_CPJ_FASE_BLOQUEIOBANCO
            Case 79
                GoTo LABEL_CRIA_CPJ_FASE_BLOQUEIOBENS
            Case 80
                GoTo LABEL_CRIA_CPJ_FASE_DEPJUDICIAL
            Case 81
                GoTo LABEL_CRIA_CPJ_JUIZ
            Case 82
                GoTo LABEL_CRIA_CPJ_MOTIVO_AUDIENCIA
            Case 83
                GoTo LABEL_CRIA_CPJ_MOTIVO_DEPOSITO
            Case 84
                GoTo LABEL_CRIA_CPJ_PROCESSO
            Case 85
                GoTo LABEL_CRIA_CPJ_PROCESSO_FASE
            Case 86
                GoTo LABEL_CRIA_CPJ_PROCESSO_RECTE
            Case 87
                GoTo LABEL_CRIA_CPJ_TIPO_FASE
            Case 88
                GoTo LABEL_CRIA_RGL_GRAF_AFASTAMENTO
            Case 89
                GoTo LABEL_CRIA_RGL_GRAF_MOV_OCORR
            Case 90
                GoTo LABEL_CRIA_RGL_GRAF_MOV_TRAB
            Case 91
                GoTo LABEL_CRIA_RGL_GRAF_MOVIMENTO
            Case 92
                GoTo LABEL_CRIA_GRAF_FINANCEIRO
            Case 93
                GoTo LABEL_CRIA_RES_ENTRDESL_FICHADET
            Case 94
                GoTo LABEL_CRIA_RES_ENTRDESL_FICHAHDR
            Case 95
                GoTo LABEL_CRIA_RES_ENTRDESL_INDIV
            Case 96
                GoTo LABEL_CRIA_RES_ENTRDESL_QUESTAO
            Case 97
                GoTo LABEL_CRIA_RES_ENTRDESL_TABIMP
            Case 98
                GoTo LABEL_CRIA_RES_ENTRDESL_TPQUESTAO
            Case 99
                GoTo LABEL_CRIA_RES_QUESTAO_GRUPO
            Case 100
                GoTo LABEL_CRIA_RES_TPQUESTAO_TITCOL
            Case 101
                GoTo LABEL_CRIA_SIS_CTRL_ACESSO
            Case 102
                GoTo LABEL_CRIA_SIS_LICENCA
            Case 103
                GoTo LABEL_CRIA_REM_CONTROLE_CALCULO
            ' From REM_CONTROLE_CALCULO to the PROJETO check, which itself jumps ahead when
            ' prjHabilitado already exists.
            Case 104
                GoTo LABEL_ALTERA_PROJETO
            Case 105
                GoTo LABEL_ALTERA_PROJETO_1
            Case 106
                GoTo LABEL_ALTERA_PROJETO_2
            ' Cases 107, 112 and 115 end the three PROJETO paths. All of them continue at the
            ' PROJETO_PESSOA check.
            Case 107
                GoTo LABEL_CRIA_T_PROJETO_PESSOA
            Case 108
                GoTo LABEL_RECRIA_PROJETO
            Case 109
                GoTo LABEL_RECRIA_PROJETO_1
            Case 110
                GoTo LABEL_RECRIA_PROJETO_2
            Case 111
                GoTo LABEL_RECRIA_PROJETO_3
            Case 112
                GoTo LABEL_CRIA_T_PROJETO_PESSOA
            Case 113
                GoTo LABEL_COPIA_PROJETO
            Case 114
                GoTo LABEL_COPIA_PROJETO_1
            Case 115
                GoTo LABEL_CRIA_T_PROJETO_PESSOA
            ' Phase 1 runs only right after T_PROJETO_PESSOA was created by the step that pushed
            ' 116.
            Case 116
                GoTo LABEL_POPULA_PROJETO_PESSOA
            Case 117
                GoTo LABEL_CRIA_PROJETO_PESSOA
            ' Phase 2 needs the new PROJETO_PESSOA, which the step that pushed 118 created.
            Case 118
                GoTo LABEL_POPULA_PROJETO_PESSOA_FASE_2
            Case 119
                GoTo LABEL_POPULA_LOT_RESP
            Case 120
                GoTo LABEL_CRIA_LOTACAO_RESPONSAVEL
            Case 121
                GoTo LABEL_POPULA_LOT_RESP_FASE_2
            Case 122
                GoTo LABEL_CRIA_BANCO_AGRUPAMENTO
            Case 123
                GoTo LABEL_CRIA_BANCO_GRUPO
            Case 124
                GoTo LABEL_ALTERA_RGL_GRUPO_HORARIO_1
            Case 125
                GoTo LABEL_ALTERA_RGL_GRUPO_HORARIO_2
            Case 126
                GoTo LABEL_CRIA_GPS_MAPA
            Case 127
                GoTo LABEL_ALTERA_BENEFICIO
            Case 128
                GoTo LABEL_ALTERA_CES_CARGO
            Case 129
                GoTo LABEL_ALTERA_LINHA
            Case 130
                GoTo LABEL_CRIA_ENCARGOS
            Case 131
                GoTo LABEL_CRIA_ENCARGOS_1
            Case 132
                GoTo LABEL_CRIA_ENCARGOS_2
            Case 133
                GoTo LABEL_CRIA_CES_QL_ENCARGOS
            Case 134
                GoTo LABEL_CRIA_FONTEREC
            Case 135
                GoTo LABEL_CRIA_FONTEREC_1
            Case 136
                GoTo LABEL_CRIA_FONTEREC_2
            Case 137
                GoTo LABEL_ALTERA_PESSOA_CANDIDATO_0
            Case 138
                GoTo LABEL_ALTERA_PESSOA_CANDIDATO_1
            Case 139
                GoTo LABEL_ALTERA_PESSOA_CANDIDATO_2
            Case 140
                GoTo LABEL_ALTERA_PESSOA_CANDIDATO_3
            Case 141
                GoTo LABEL_ALTERA_PESSOA_FUNC_1
            Case 142
                GoTo LABEL_ALTERA_PESSOA_FUNC_2
            Case 143
                GoTo LABEL_ALTERA_PESSOA_FUNC_3
            Case 144
                GoTo LABEL_REMOVE_MANAD
            ' Case 145 follows the MANAD DROP whether it succeeded, or failed and was continued
            ' with Yes.
            Case 145
                GoTo LABEL_CRIA_MANAD
            Case 146
                GoTo LABEL_CRIA_TRN_CURSO_GRUPO
            Case 147
                GoTo LABEL_CRIA_CURSO_GRUPO_VINC
            Case 148
                GoTo LABEL_SETA_VERSAO
            Case 149
                GoTo LABEL_SETA_VERSAO_1
            ' The only Case that ends the sequence. Every run that reaches LABEL_TERMINOU has
            ' passed the version DELETE and INSERT.
            Case 150
                GoTo LABEL_TERMINOU
        End Select

    End Function

End Module
