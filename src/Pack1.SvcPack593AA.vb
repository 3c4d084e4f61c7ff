' Creates up to twelve tables that do not exist yet: nine ESO_PAGTO_DIVERSOS tables and three
' lookup tables (RELFNTPG, TIPOREND, FORMTRIB). Each table block asks fSeJaExisteTabela whether
' its table exists. If not, the block builds a CREATE statement in sSql, pushes its own return
' number on FilaDesvio and jumps to one shared execution section. That section runs the statement,
' advances the progress display and pops the number to jump back to the next block, so the blocks
' run strictly in the order written. The function returns an empty string when it reaches the end,
' or the error text if the user stops after a failure. Both of those paths end at FIM, where
' CR_Termina closes the progress display.
Imports VBLibrary.VB6Methods

Partial Module Pack1

    ''' <summary>
    ''' Returns "" when every block has been handled. If the user answers No to the error prompt, it
    ''' returns the error number, description, the step being run and the SQL text.
    ''' </summary>
    Public Function fSvcPack593AA() As String

        Dim sSql As String
        Dim lPos As Short
        Dim lPosVir As Short
        Dim sTabelaCria As String = ""
        Dim sSqlErro As String = ""
        Dim sNomeTabela As String = ""
        Dim lItem As Short
        Dim lPorcProgItem As Double
        Dim sFP As String = ""
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        ' Works as a hand-made return stack for the GoTo-based subroutine at EXECUTA_SQL_1. Each
        ' block pushes one number before jumping, and RETORNA_ROT pops it to find the label to
        ' resume at. At most one number is pending at a time.
        Dim FilaDesvio As Stack(Of Integer) = New Stack(Of Integer)

        ' Any runtime error goes to Trata_Erro. Failures there are handled per statement, so the
        ' run can continue past a table that failed.
        On Error GoTo Trata_Erro
        sSql = ""
        ' Progress per created table. Twelve creations give 12 * 8 = 96, and FIM_DA_ROTINA then
        ' sets 100 explicitly.
        lPorcProgItem = 8

        Call CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

ROTINA:
        ' Each block runs only when its table is missing, so running the function again on an
        ' up-to-date database creates nothing.
        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS") Then
            ' sTabelaCria labels both the progress text and the error message, so it must be set
            ' before any statement that can fail in this block.
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS"
            ' Columns are joined below with no separator of their own. The text returned by
            ' fTpDado is therefore all that separates one column from the next and from the
            ' Constraint clause.
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "TrabRET " & CRRotinas.fTpDado(3, 0, False, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "NroMatricula " & CRRotinas.fTpDado(4, 0, False, 0)
            sSql = sSql & "nomeBeneficiario " & CRRotinas.fTpDado(10, 60, False, 0)
            sSql = sSql & "tpInscBeneficiario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscBeneficiario " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "NRESpaisResidencia " & CRRotinas.fTpDado(10, 5, False, 0)
            sSql = sSql & "NRESdescLogradouro " & CRRotinas.fTpDado(10, 80, False, 0)
            sSql = sSql & "NRESnrLogradouro " & CRRotinas.fTpDado(10, 10, False, 0)
            sSql = sSql & "NREScomplemento " & CRRotinas.fTpDado(10, 30, False, 0)
            sSql = sSql & "NRESbairro " & CRRotinas.fTpDado(10, 60, False, 0)
            sSql = sSql & "NRESnomeCidade " & CRRotinas.fTpDado(10, 30, False, 0)
            sSql = sSql & "NREScodPostal " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "NRESindNIF " & CRRotinas.fTpDado(3, 5, False, 0)
            sSql = sSql & "NRESnifBeneficiario " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "NRESrelFontePagadora " & CRRotinas.fTpDado(10, 3, False, 0)
            sSql = sSql & "MolGravedtLaudo " & CRRotinas.fTpDado(8, 0, False, 0)
            sSql = sSql & "CJudvlrCompAnoCalendario " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "CJudvlrcompAnosAnteriores " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "DJudvlrDepJudicial " & CRRotinas.fTpDado(7, 0, False, 0)
            ' The key leads with codEmpresa, NroFilial, Competencia, codRendimento, CodPessoa and
            ' InscBeneficiario. Every dependent table below starts its key with these same six
            ' columns and adds its own columns after them. Every column named in a key is built
            ' with True as fTpDado's third argument.
            sSql = sSql & "Constraint PK_PGDIV "
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario)"
            ' With mClasseBD = 1, the index of the key and the table are placed in the tablespaces
            ' named by gsTSINDEX and gsTSDADOS. Every other class just closes the column list.
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' The number pushed must match the Case in RETORNA_ROT that jumps to the label right
            ' after this block. Otherwise execution would resume at the wrong table or skip some.
            FilaDesvio.Push(1)
            ' PROX_ROT only forwards to EXECUTA_SQL_1, which runs sSql and returns here through
            ' the stack.
            GoTo PROX_ROT
        End If
' Reached either straight from the block above when its table already existed, or after the shared
' section has run its CREATE.
RETORNO_1:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_BPJ") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_BPJ"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_BPJ ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "dtPagto " & CRRotinas.fTpDado(8, 0, True, 0)
            sSql = sSql & "vlrRendTributavel " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrIRRF " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVBPJ "
            ' dtPagto extends the parent key, so one person and income code can hold several
            ' payment-date rows per period.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,dtPagto)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(2)

            GoTo PROX_ROT
        End If
RETORNO_2:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_NRES") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_NRES"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_NRES ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "dtPagto " & CRRotinas.fTpDado(8, 0, True, 0)
            sSql = sSql & "tpRendimento " & CRRotinas.fTpDado(10, 5, True, 0)
            sSql = sSql & "formaTributacao " & CRRotinas.fTpDado(10, 5, False, 0)
            sSql = sSql & "vlrPago " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrIRRF " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVNRES "
            ' tpRendimento is part of the key, so one payment date can hold one row per income
            ' type.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,dtPagto, tpRendimento)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(3)
            GoTo PROX_ROT
        End If
RETORNO_3:

        ' nrProcJud extends the parent key. The two PRJUD child tables below repeat this
        ' seven-column key as their prefix.
        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_PRJUD"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_PRJUD ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "nrProcJud " & CRRotinas.fTpDado(10, 50, True, 0)
            ' indOrigemRecursos is built with True like the key columns, but it is not part of the
            ' primary key.
            sSql = sSql & "indOrigemRecursos " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "vlrDespCustas " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrDespAdvogados " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "cnpjOrigemRecursos " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_PGDIVPRJUD "
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,nrProcJud)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(4)
            GoTo PROX_ROT
        End If
RETORNO_4:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_ADV") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_PRJUD_ADV"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_PRJUD_ADV ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "nrProcJud " & CRRotinas.fTpDado(10, 50, True, 0)
            sSql = sSql & "tpInscAdvogado " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "nrInscAdvogado " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "nomeAdvogado " & CRRotinas.fTpDado(10, 70, False, 0)
            sSql = sSql & "vlrAdvogado " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVPRJUDAD "
            ' Adds the lawyer's inscription type and number to the PRJUD key, giving one row per
            ' lawyer within each process.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,nrProcJud, tpInscAdvogado, nrInscAdvogado)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(5)
            GoTo PROX_ROT
        End If
RETORNO_5:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_VLR") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_PRJUD_VLR"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_PRJUD_VLR ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "nrProcJud " & CRRotinas.fTpDado(10, 50, True, 0)
            sSql = sSql & "codRubrica " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "vlrRubrica " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVPRJUDVL "
            ' Adds codRubrica to the PRJUD key, giving one value row per code within each process.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,nrProcJud, codRubrica)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(6)
            GoTo PROX_ROT
        End If
RETORNO_6:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_RRA"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_RRA ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "tpProcRRA " & CRRotinas.fTpDado(10, 1, True, 0)
            sSql = sSql & "nrProcRRA " & CRRotinas.fTpDado(10, 50, True, 0)
            sSql = sSql & "natRRA " & CRRotinas.fTpDado(10, 50, False, 0)
            sSql = sSql & "qtdMesesRRA " & CRRotinas.fTpDado(3, 0, False, 0)
            sSql = sSql & "vlrDespCustas " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrDespAdvogados " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVRRA "
            ' tpProcRRA and nrProcRRA both enter the key. The two RRA child tables below reuse
            ' these eight columns as their key prefix.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,tpProcRRA, nrProcRRA)"

            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(7)
            GoTo PROX_ROT
        End If
RETORNO_7:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_ADV") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_RRA_ADV"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_RRA_ADV ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "tpProcRRA " & CRRotinas.fTpDado(10, 1, True, 0)
            sSql = sSql & "nrProcRRA " & CRRotinas.fTpDado(10, 50, True, 0)
            sSql = sSql & "tpInscAdvogado " & CRRotinas.fTpDado(3, 5, True, 0)
            sSql = sSql & "nrInscAdvogado " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "nomeAdvogado " & CRRotinas.fTpDado(10, 70, False, 0)
            sSql = sSql & "vlrAdvogado " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVRRAADV "
            ' Same layout as ESO_PAGTO_DIVERSOS_PRJUD_ADV, but keyed under the RRA process instead
            ' of nrProcJud.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,tpProcRRA, nrProcRRA,tpInscAdvogado, nrInscAdvogado)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(8)
            GoTo PROX_ROT
        End If
RETORNO_8:

        If Not CRRotinas.fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_VLR") Then
            sTabelaCria = "Criando ESO_PAGTO_DIVERSOS_RRA_VLR"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PAGTO_DIVERSOS_RRA_VLR ("

            sSql = sSql & "codEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "Competencia " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "codRendimento " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSql = sSql & "InscBeneficiario " & CRRotinas.fTpDado(10, 20, True, 0)
            sSql = sSql & "tpProcRRA " & CRRotinas.fTpDado(10, 1, True, 0)
            sSql = sSql & "nrProcRRA " & CRRotinas.fTpDado(10, 50, True, 0)
            sSql = sSql & "codRubrica " & CRRotinas.fTpDado(3, 0, True, 0)
            sSql = sSql & "vlrRubrica " & CRRotinas.fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_PGDIVRRAVLR "
            ' Same layout as ESO_PAGTO_DIVERSOS_PRJUD_VLR, keyed under the RRA process.
            sSql = sSql & "Primary Key(codEmpresa, NroFilial, Competencia, codRendimento,CodPessoa,InscBeneficiario,tpProcRRA, nrProcRRA,codRubrica)"
            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(9)
            GoTo PROX_ROT
        End If
RETORNO_9:

        ' The three lookup tables share one layout: a text code as the sole key plus denomination
        ' and reserve columns. Only the size of the code differs: 3 here, 4 in TIPOREND and 2 in
        ' FORMTRIB.
        If Not CRRotinas.fSeJaExisteTabela("RELFNTPG") Then
            sTabelaCria = "Criando RELFNTPG"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE RELFNTPG ("

            sSql = sSql & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 3, True, 0)
            sSql = sSql & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSql = sSql & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_RELFNTPG "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(10)
            GoTo PROX_ROT
        End If
RETORNO_10:

        If Not CRRotinas.fSeJaExisteTabela("TIPOREND") Then
            sTabelaCria = "Criando TIPOREND"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE TIPOREND ("

            sSql = sSql & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 4, True, 0)
            sSql = sSql & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSql = sSql & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_TIPOREND "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            FilaDesvio.Push(11)
            GoTo PROX_ROT
        End If
RETORNO_11:


        ' This last block differs from the others. When FORMTRIB already exists it jumps straight
        ' to the finish. When it is created, number 12 sends RETORNA_ROT to the finish as well.
        If Not CRRotinas.fSeJaExisteTabela("FORMTRIB") Then
            sTabelaCria = "Criando FORMTRIB"
            sSql = "CREATE " & CRRotinas.mTableComplemento & " TABLE FORMTRIB ("

            sSql = sSql & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSql = sSql & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSql = sSql & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSql = sSql & "Constraint PK_FORMTRIB "
            sSql = sSql & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSql = sSql & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' No GoTo here, because execution falls into PROX_ROT directly below.
            FilaDesvio.Push(12)
        Else
            ' Bypasses EXECUTA_SQL_1 entirely, so no statement runs and the stack stays empty.
            GoTo FIM_DA_ROTINA
        End If
' PROX_ROT is where every block sends control after building sSql; it only forwards to
' EXECUTA_SQL_1.
PROX_ROT:

        GoTo EXECUTA_SQL_1

FIM_DA_ROTINA:
        ' Forces the bar to 100, because lItem * 8 only counts the tables created in this run and
        ' reaches at most 96.
        Call CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' The empty string is the success value the caller receives.
        fSvcPack593AA = ""

FIM:
        ' Reached on success by falling through from FIM_DA_ROTINA, and after a refused error by
        ' Resume FIM.
        Call CRRotinas.oProg.CR_Termina()

        Exit Function

Trata_Erro:

        ' Includes the step label and the full statement last built, so the user can see which
        ' table failed and with what SQL.
        sSqlErro = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sTabelaCria & vbNewLine & sSql

        ' Answering Yes lets the remaining tables still be attempted after one fails.
        If MsgBox6(sSqlErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Continues at the statement after the one that failed. For a failed Execute, that
            ' still reaches RETORNA_ROT, which pops the pending number and resumes at the next
            ' table.
            Resume Next
        Else
            ' The error text becomes the return value, and Resume FIM clears the error state
            ' before closing the progress display.
            fSvcPack593AA = sSqlErro
            Resume FIM
        End If

' Shared body called by every block. It expects sSql, sTabelaCria and exactly one pending number
' on FilaDesvio.
EXECUTA_SQL_1:
        ' The statement is handed to AtualizaPostgres before it is executed on mHdlADO.
        Call CRRotinas.AtualizaPostgres(sSql)
        Call CRRotinas.mHdlADO.Execute(sSql)
        ' Only for database class 0, the new table's name is cut out of sSql and passed to
        ' sSetPermiteStrNula.
        If CRRotinas.mClasseBD = 0 Then
            ' lPos stays 0 when sSql does not hold this exact prefix, and then no name is
            ' extracted.
            lPos = InStr(sSql, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If lPos <> 0 Then
                ' The first "(" always belongs to the table's column list, because the name comes
                ' before it and contains no parenthesis.
                lPosVir = InStr(sSql, "(")
                ' The name starts right after the CREATE prefix, whose length depends on
                ' mTableComplemento. Changing how the CREATE prefix is built changes the name
                ' passed on. The length taken runs from the end of that prefix up to the first
                ' "(".
                sNomeTabela = Trim(Mid(sSql, lPos + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), (lPosVir - lPos - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"))))
                Call CRRotinas.sSetPermiteStrNula(sNomeTabela)
            End If
        End If
        ' lItem counts statements run in this call, not the table's position in the list.
        lItem = lItem + 1
        ' lPos is reused to hold the value returned by CR_SetProgresso; it is not read again
        ' before the next extraction resets it.
        lPos = CRRotinas.oProg.CR_SetProgresso(sTabelaCria, lItem * lPorcProgItem)
        ' Lets the window repaint the progress between table creations.
        DoEvents6()

RETORNA_ROT:
        ' An empty stack means control reached here without a block having pushed a return point.
        ' Raising error 3 sends it to Trata_Erro.
        If FilaDesvio.Count = 0 Then
            Err().Raise(3)
        End If

        ' Each number maps to the label right after the block that pushed it. For example, 3
        ' resumes at RETORNO_3, just after ESO_PAGTO_DIVERSOS_NRES.
        Select Case FilaDesvio.Pop()
            Case 1
                GoTo RETORNO_1
            Case 2
                GoTo RETORNO_2
            Case 3
                GoTo RETORNO_3
            Case 4
                GoTo RETORNO_4
            Case 5
                GoTo RETORNO_5
            Case 6
                GoTo RETORNO_6
            Case 7
                GoTo RETORNO_7
            Case 8
                GoTo RETORNO_8
            Case 9
                GoTo RETORNO_9
            Case 10
                GoTo RETORNO_10
            Case 11
                GoTo RETORNO_11
            Case 12
                ' Only the FORMTRIB block pushes 12, and it is the last block, so the run ends
                ' here.
                GoTo FIM_DA_ROTINA
            Case Else
                ' Only 1 to 12 are pushed by the blocks above, so no shown path reaches this
                ' branch.
                Exit Function
        End Select

    End Function

End Module
