' Brings the database schema to a new layout by creating a return table and rebuilding three event
' tables, each with an IdEvento index. fSvcPack754 walks a chain of labels: each step builds one
' DDL statement in mUltimoSQL, pushes a number naming where to resume, and jumps to the shared
' ExecutaSQL block. That block runs the statement, advances the progress window in oProg, and pops
' the number to pick the next label. When mClasseBD is 1 the statements carry tablespace clauses
' from gsTSDADOS and gsTSINDEX; when it is 0 each created table also goes through
' sSetPermiteStrNula. Errors go to TrataErro, which lets the user skip the failing statement or
' stop with a message.
Imports VBLibrary

Partial Module Pack2

    ''' <summary>
    ''' Returns an empty string when the chain reaches SetaVersao. When it stops early it returns
    ''' the tablespace or error message instead, and those exits pass through Final, which calls
    ''' CR_Termina.
    ''' </summary>
    Public Function fSvcPack754() As String

        ' Versão 7.5.4
        Dim mUltimoSQL As String
        Dim I As Short, mDummy As Short
        Dim mProcesso As String
        Dim mMsg As String = ""
        Dim mNomeTabela As String = ""
        Dim mContador As Short
        Dim mPercProg As Double
        Dim mInc As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' Any runtime error in the body lands in TrataErro, including those from the existence
        ' checks, from Execute and from the raise below ExecutaSQL.
        On Error GoTo TrataErro

        mUltimoSQL = ""

        ' Serves as a one-slot return address for ExecutaSQL: every step pushes exactly one code
        ' right before jumping there, and ExecutaSQL pops it, so the stack holds a single value at
        ' each execution.
        Dim mNextStep As New Stack(Of Integer)

        mProcesso = ""

        ' The window titles are set once here; only the per-step label passed to CR_SetProgresso
        ' changes afterwards.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 754"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Ten equal slices of 10 each, because one run executes at most ten statements: one CREATE
        ' for the return table, plus DROP, CREATE and CREATE INDEX for each of the three event
        ' tables.
        mPercProg = 100 / 10
        mContador = 0
        oProg.CR_SetProgresso("Verificação", CShort(mPercProg * 1))

        VB6Methods.DoEvents6()

        ' Only mClasseBD 1 needs tablespace names. If either is missing, SPTablespace is shown
        ' modally (Show(1)), and unless gfTSStatus is then True the update stops before any DDL,
        ' with the message below as the result.
        If mClasseBD = 1 Then
            If (gsTSDADOS = "" Or gsTSINDEX = "") Then
                mProcesso = "Solicitação Tablespaces"
                SPTablespace.Show(1)
                If Not gfTSStatus Then
                    fSvcPack754 = "Tablespaces não informadas!"
                    GoTo Final
                End If
            End If
        End If

        Call InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' The return table is only created when absent. An existing one is kept as is, with no
        ' column check, and control falls straight through to the S5001 check.
        If Not fSeJaExisteTabela("ESO_TEMP_RETORNO_5000") Then

            mProcesso = "Criando " & "ESO_TEMP_RETORNO_5000"

            ' The column fragments are joined with no comma of their own, neither between columns
            ' nor before the Constraint clause. The columns passed True as third argument to
            ' fTpDado are exactly the primary-key columns.
            mUltimoSQL = "CREATE " & mTableComplemento & " TABLE " & "ESO_TEMP_RETORNO_5000" & " ("
            mUltimoSQL = mUltimoSQL & "NroEstacao " & fTpDado(4, 0, True)
            mUltimoSQL = mUltimoSQL & "EventoChamada " & fTpDado(10, 6, True)
            mUltimoSQL = mUltimoSQL & "EventoRetorno " & fTpDado(10, 6, True)
            mUltimoSQL = mUltimoSQL & "nrReciboRetorno " & fTpDado(10, 50, True)
            mUltimoSQL = mUltimoSQL & "CodEmpresa " & fTpDado(10, 3)
            mUltimoSQL = mUltimoSQL & "Competencia " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "NroFilial " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indApuracao " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "perApur " & fTpDado(10, 7)
            mUltimoSQL = mUltimoSQL & "tpInscricao " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInscricao " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "cpfTrab " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "nomeTrab " & fTpDado(10, 80)
            mUltimoSQL = mUltimoSQL & "Constraint PK_EVTRET "
            mUltimoSQL = mUltimoSQL & "Primary Key(NroEstacao, EventoChamada, EventoRetorno, nrReciboRetorno)"
            ' For mClasseBD 1 the USING INDEX clause goes inside the parentheses, right after the
            ' primary key, and the closing parenthesis comes before the table's TABLESPACE clause.
            ' Otherwise the statement just closes the column list.
            If mClasseBD = 1 Then
                mUltimoSQL = mUltimoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mUltimoSQL = mUltimoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mUltimoSQL = mUltimoSQL & ")"
            End If
            mNextStep.Push(1)
            GoTo ExecutaSQL

        End If

VerSeApagaTb_Rotinas:
        ' An S5001 table lacking the GrupoRetorno column is dropped, discarding its rows, so that
        ' CriaTb_S5001 rebuilds it in the new layout. A table that already has the column is left
        ' untouched. mProcesso is not changed for the DROP, so progress and error text keep the
        ' previous step's label.
        If fSeJaExisteTabela("ESO_S5001_BASETRAB") Then
            If Not fSeJaExisteColuna("ESO_S5001_BASETRAB", "GrupoRetorno") Then
                mUltimoSQL = "DROP TABLE " & "ESO_S5001_BASETRAB"
                mNextStep.Push(2)
                GoTo ExecutaSQL
            End If
        End If

CriaTb_S5001:
        ' Reached on a first run, after the DROP (code 2), or by fall-through from the check
        ' above. When the table exists, the Else branch skips index creation, so IDX_S5001 is only
        ' created together with a freshly created table.
        If Not fSeJaExisteTabela("ESO_S5001_BASETRAB") Then

            mProcesso = "Criando " & "ESO_S5001_BASETRAB"

            mUltimoSQL = "CREATE " & mTableComplemento & " TABLE " & "ESO_S5001_BASETRAB" & " ("
            mUltimoSQL = mUltimoSQL & "ChaveSequencia " & fTpDado(4, 0, True)
            mUltimoSQL = mUltimoSQL & "nrRecArqBase " & fTpDado(10, 50, True)
            mUltimoSQL = mUltimoSQL & "IdEvento " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "indApuracao " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "perApur " & fTpDado(10, 7)
            mUltimoSQL = mUltimoSQL & "tpInsc " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInsc " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "cpfTrab " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "nrProcJud " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "codSusp " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "tpCR " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "vrCpSeg " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCpSegSusp " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrDescSeg " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "tpInscEstab " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInscEstab " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "codLotacao " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "matricula " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "codCateg " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indSimples " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "ind13 " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "tpValor " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "valor " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "tpCREstab " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "vrCsSegTerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrDescTerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "GrupoRetorno " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "Constraint PK_S5001 "
            mUltimoSQL = mUltimoSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mUltimoSQL = mUltimoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mUltimoSQL = mUltimoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mUltimoSQL = mUltimoSQL & ")"
            End If
            mNextStep.Push(3)
            GoTo ExecutaSQL

        Else

            GoTo VerSeApagaTb_Rotinas_IRRF

        End If

' Entered only through code 3. That code is popped even when the CREATE TABLE failed and the user
' chose to continue, so this index statement then still runs.
CriaIndexS5001ID:
        mProcesso = "Criando Indice ID de " & "ESO_S5001_BASETRAB"
        mUltimoSQL = "CREATE INDEX " & "IDX_S5001" & " ON " & _
                     "ESO_S5001_BASETRAB" & "(" & "IdEvento" & ")"
        If mClasseBD = 1 Then
            mUltimoSQL = mUltimoSQL & " TABLESPACE " & gsTSINDEX
        End If
        mNextStep.Push(4)
        GoTo ExecutaSQL

VerSeApagaTb_Rotinas_IRRF:
        ' Applies the same drop-and-rebuild rule as for S5001 to the IRRF table, with codes 5, 6
        ' and 7 chaining its DROP, CREATE TABLE and index steps.
        If fSeJaExisteTabela("ESO_S5002_IRRF") Then
            If Not fSeJaExisteColuna("ESO_S5002_IRRF", "GrupoRetorno") Then
                mUltimoSQL = "DROP TABLE " & "ESO_S5002_IRRF"
                mNextStep.Push(5)
                GoTo ExecutaSQL
            End If
        End If

CriaTb_S5002:
        If Not fSeJaExisteTabela("ESO_S5002_IRRF") Then

            mProcesso = "Criando " & "ESO_S5002_IRRF"

            mUltimoSQL = "CREATE " & mTableComplemento & " TABLE " & "ESO_S5002_IRRF" & " ("
            mUltimoSQL = mUltimoSQL & "ChaveSequencia " & fTpDado(4, 0, True)
            mUltimoSQL = mUltimoSQL & "nrRecArqBase " & fTpDado(10, 50, True)
            mUltimoSQL = mUltimoSQL & "IdEvento " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "perApur " & fTpDado(10, 7)
            mUltimoSQL = mUltimoSQL & "tpInsc " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInsc " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "cpfTrab " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "vrDedDep " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "codCateg " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indResBr " & fTpDado(10, 1)
            mUltimoSQL = mUltimoSQL & "tpValor " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "valor " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "tpCR " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "vrIrrfDesc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "codPais " & fTpDado(10, 3)
            mUltimoSQL = mUltimoSQL & "indNIF " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nifBenef " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "dscLograd " & fTpDado(10, 80)
            mUltimoSQL = mUltimoSQL & "nrLograd " & fTpDado(10, 10)
            mUltimoSQL = mUltimoSQL & "complem " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "bairro " & fTpDado(10, 60)
            mUltimoSQL = mUltimoSQL & "nmCid " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "codPostal " & fTpDado(10, 12)
            mUltimoSQL = mUltimoSQL & "GrupoRetorno " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "Constraint PK_S5002 "
            mUltimoSQL = mUltimoSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mUltimoSQL = mUltimoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mUltimoSQL = mUltimoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mUltimoSQL = mUltimoSQL & ")"
            End If
            mNextStep.Push(6)
            GoTo ExecutaSQL

        Else

            GoTo VerSeApagaTb_Rotinas_FOL

        End If

CriaIndexS5002ID:
        mProcesso = "Criando Indice ID de " & "ESO_S5002_IRRF"
        mUltimoSQL = "CREATE INDEX " & "IDX_S5002" & " ON " & _
                     "ESO_S5002_IRRF" & "(" & "IdEvento" & ")"
        If mClasseBD = 1 Then
            mUltimoSQL = mUltimoSQL & " TABLESPACE " & gsTSINDEX
        End If
        mNextStep.Push(7)
        GoTo ExecutaSQL

VerSeApagaTb_Rotinas_FOL:
        ' This is the last table in the chain, using codes 8 to 10. If it already has
        ' GrupoRetorno, the Else branch below goes straight to SetaVersao, skipping its index.
        If fSeJaExisteTabela("ESO_S5011_CSCC") Then
            If Not fSeJaExisteColuna("ESO_S5011_CSCC", "GrupoRetorno") Then
                mUltimoSQL = "DROP TABLE " & "ESO_S5011_CSCC"
                mNextStep.Push(8)
                GoTo ExecutaSQL
            End If
        End If

CriaTb_S5011:
        If Not fSeJaExisteTabela("ESO_S5011_CSCC") Then

            mProcesso = "Criando " & "ESO_S5011_CSCC"

            mUltimoSQL = "CREATE " & mTableComplemento & " TABLE " & "ESO_S5011_CSCC" & " ("
            mUltimoSQL = mUltimoSQL & "ChaveSequencia " & fTpDado(4, 0, True)
            mUltimoSQL = mUltimoSQL & "nrRecArqBase " & fTpDado(10, 50, True)
            mUltimoSQL = mUltimoSQL & "IdEvento " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "indApuracao " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "perApur " & fTpDado(10, 7)
            mUltimoSQL = mUltimoSQL & "tpInsc " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInsc " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "natInfo " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indExistInfo " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "observacao " & fTpDado(10, 255)
            mUltimoSQL = mUltimoSQL & "vrDescCP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCpSeg " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCpSegSusp " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "classTrib " & fTpDado(10, 2)
            mUltimoSQL = mUltimoSQL & "indCoop " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indConstr " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "indSubstPatr " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "percRedContrib " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "fatorMes " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "fator13 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "tpInscEstab " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInscEstab " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "cnaeprep " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "aliqRatEstab " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "fapEstab " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "aliqRatAjustEstab " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "indSubstPatrObra " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "codLotacao " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "fpas " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "codTercs " & fTpDado(10, 10)
            mUltimoSQL = mUltimoSQL & "codTercsSusp " & fTpDado(10, 10)
            mUltimoSQL = mUltimoSQL & "codTerc " & fTpDado(10, 10)
            mUltimoSQL = mUltimoSQL & "tpInscContrat " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInscContrat " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "tpInscProp " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "nrInscProp " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "cnpjOpPortuarioLotac " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "aliqRatOP " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "fapOP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "aliqRatAjustOP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "indIncid " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "codCateg " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp15 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp20 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp25 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSuspBcCp " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSuspBcCp15 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSuspBcCp20 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSuspBcCp25 " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrDescSest " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCalcSest " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrDescSenat " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCalcSenat " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSalFam " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSalMat " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCpAVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp15AVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp20AVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp25AVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcCp13AVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrBcFgtsAVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrDescCPAVNP " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "cnpjOpPortuario " & fTpDado(10, 20)
            mUltimoSQL = mUltimoSQL & "indAquis " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "vlrAquis " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCPDescPR " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCPNRet " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrRatNRet " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSenarNRet " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCPCalcPR " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrRatDescPR " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrRatCalcPR " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSenarDesc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSenarCalc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "indComerc " & fTpDado(3, 0)
            mUltimoSQL = mUltimoSQL & "vrBcComPRComerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCPSuspComerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrRatSuspComerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSenarSuspComerc " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "tpCR " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "vrCREstab " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrSuspCREstab " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "codLotacaoEstab " & fTpDado(10, 30)
            mUltimoSQL = mUltimoSQL & "tpCRCS " & fTpDado(4, 0)
            mUltimoSQL = mUltimoSQL & "vrCRCS " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "vrCRSusp " & fTpDado(7, 0)
            mUltimoSQL = mUltimoSQL & "GrupoRetorno " & fTpDado(10, 50)
            mUltimoSQL = mUltimoSQL & "Constraint PK_S5011 "
            mUltimoSQL = mUltimoSQL & "Primary Key(ChaveSequencia, nrRecArqBase )"
            If mClasseBD = 1 Then
                mUltimoSQL = mUltimoSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mUltimoSQL = mUltimoSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mUltimoSQL = mUltimoSQL & ")"
            End If
            mNextStep.Push(9)
            GoTo ExecutaSQL

        Else

            GoTo SetaVersao

        End If

CriaIndexS5011ID:
        mProcesso = "Criando Indice ID de " & "ESO_S5011_CSCC"
        mUltimoSQL = "CREATE INDEX " & "IDX_S5011" & " ON " & _
                     "ESO_S5011_CSCC" & "(" & "IdEvento" & ")"
        If mClasseBD = 1 Then
            mUltimoSQL = mUltimoSQL & " TABLESPACE " & gsTSINDEX
        End If
        mNextStep.Push(10)
        GoTo ExecutaSQL

' Every statement built above comes through here. Where control goes next depends only on the code
' popped at the end, not on whether the statement succeeded.
ExecutaSQL:

        ' AtualizaPostgres receives the statement first. Whatever mUltimoSQL holds afterwards is
        ' what the ADO connection executes.
        Call AtualizaPostgres(mUltimoSQL)

        Call mHdlADO.Execute(mUltimoSQL)

        If mClasseBD = 0 Then
            mDummy = InStr(mUltimoSQL, "CREATE " & mTableComplemento & " TABLE")
            If mDummy Then
                I = InStr(mUltimoSQL, "(")
                ' pega só o nome da tabela
                mNomeTabela = Trim(Mid(mUltimoSQL, mDummy + Len("CREATE " & mTableComplemento & " TABLE"), I - mDummy - Len("CREATE " & mTableComplemento & " TABLE")))

                ' This runs after Execute, so the table already exists when its name is passed on.
                Call sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        ' This counts executed statements, including failed ones the user continued past. With
        ' mPercProg at 100 / 10, the value sent is 10 per statement: 30 after the third, and 100
        ' when all ten steps run.
        mContador = mContador + 1
        ' mDummy is reused here only to take CR_SetProgresso's return value.
        mDummy = oProg.CR_SetProgresso(mProcesso, CShort(mContador * mPercProg))

        VB6Methods.DoEvents6()

        ' With an empty stack Pop would throw; raising error 3 instead sends the case to TrataErro
        ' with the current SQL in the message.
        If mNextStep.Count = 0 Then Err.Raise(3)

        ' Each code sends control to the step that follows the one that pushed it, so the shared
        ' block returns to its caller like a GoSub.
        Select Case mNextStep.Pop
            Case 1
                GoTo VerSeApagaTb_Rotinas
            Case 2
                GoTo CriaTb_S5001
            Case 3
                GoTo CriaIndexS5001ID
            Case 4
                GoTo VerSeApagaTb_Rotinas_IRRF
            Case 5
                GoTo CriaTb_S5002
            Case 6
                GoTo CriaIndexS5002ID
            Case 7
                GoTo VerSeApagaTb_Rotinas_FOL
            Case 8
                GoTo CriaTb_S5011
            Case 9
                GoTo CriaIndexS5011ID
            Case 10
                GoTo SetaVersao
        End Select


        ' Reached only when the popped code matches no case; the shown steps push only the values
        ' 1 to 10.
        Exit Function

' The success path, reached through code 10 or through the S5011 Else branch. It reports 100
' whatever mContador reached, sets the empty result and falls into Final.
SetaVersao:

        Call oProg.CR_SetProgresso("Setando Versão", 100)

        fSvcPack754 = ""

' Shared exit for success, for the tablespace refusal and for a stop chosen in TrataErro.
Final:
        Call oProg.CR_Termina()

        Exit Function

TrataErro:

        ' The message gathers the error number and description, the current mProcesso label and
        ' the full statement text, so the user can see which step and SQL failed.
        mMsg = "(" & Err.Number & ")-" & Err.Description
        mMsg = mMsg & vbCrLf & "Processo: " & mProcesso
        mMsg = mMsg & vbCrLf & mUltimoSQL

        ' Yes resumes at the statement after the failing one. A failed Execute is then still
        ' counted toward progress and its code is still popped, so the chain goes on with the next
        ' step.
        If VB6Methods.MsgBox6(mMsg & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        ' On No the accumulated message becomes the function result, and Resume Final clears the
        ' error state before leaving through CR_Termina.
        fSvcPack754 = mMsg

        Resume Final

    End Function
End Module
