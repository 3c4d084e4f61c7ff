Imports VBLibrary

Partial Module Pack1
    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Enum TP_BD
        ''' <summary>
        ''' Passar compares mClasseBD with this value to decide whether a CREATE TABLE statement
        ''' also needs the CRRotinas.sSetPermiteStrNula call for the new table. No other step tests
        ''' for this value.
        ''' </summary>
        eBD_ACCESS = 0
        ''' <summary>
        ''' Every create step tests mClasseBD against this value. Only on a match do the primary-key
        ''' index and the table get TABLESPACE clauses from gsTSINDEX and gsTSDADOS. Any other
        ''' class, Access included, gets just the closing parenthesis.
        ''' </summary>
        eBD_ORACLE = 1
    End Enum
    ' fTpDado's last argument (pVirg): 2 neither nullability nor separator (a column change),
    ' 4 nullability only (the single column of an ALTER ... ADD).
    Private Const cALTERMODO_AlterColumn As Short = 2
    ''' <summary>
    ''' Mode 4 is used only by the four ADD steps (GRAUINST, RACACOR, EXAME_MEDICO_PESSOA and
    ''' SAU_ASO), and each of them pairs it with sInc. Mode 2 appears only in the two
    ''' HIST_ACIDTRAB_DOENCA_OCUP steps, which pair it with sAlt.
    ''' </summary>
    Private Const cALTERMODO_OpcionalNull As Short = 4
    ' fTpDado type codes: 3 small integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Const eTPDADO_Inteiro As Short = 3
    ''' <summary>
    ''' Only the S1250 and S1260 creates use this code, for their value columns. Under the
    ''' NUMERIC(18,6) mapping a value keeps 18 digits in all, 6 of them after the point, so the
    ''' largest magnitude is 999999999999.999999, with twelve digits before the point.
    ''' </summary>
    Private Const eTPDADO_Dinheiro As Short = 7
    Private Const eTPDADO_Data As Short = 8
    ''' <summary>
    ''' The second fTpDado argument gives the width of a text column. HoraGeracao with 8 therefore
    ''' becomes VARCHAR(8), and the single-letter flags such as Exportado become VARCHAR(1).
    ''' </summary>
    Private Const eTPDADO_Caracter As Short = 10

    ''' <summary>
    ''' Applies this service pack's schema changes in a fixed order and returns an empty string when
    ''' it reaches Finaliza. It returns the error text when the user stops after a failure. Each
    ''' step builds one statement in sSQL, pushes its own return number, and jumps to Proximo.
    ''' Passar executes the statement, and Despacha pops the number and resumes at the matching
    ''' VoltaN label. This GoTo chain takes the place of calling a helper, so the steps share every
    ''' local.
    ''' </summary>
    Function fSvcPack669C() As String
        Dim I As Short
        ' sSQL holds exactly one statement at a time. Each step starts it with a plain assignment
        ' (DROP, CREATE or ALTER) and appends to it, then jumps to Proximo, and Passar executes
        ' whatever it holds. It is also the statement text shown when an error is reported.
        Dim sSQL As String
        ' sMsg is filled only in Trata_Erro. It becomes the function's result when the user
        ' declines to continue after an error.
        Dim sMsg As String = ""
        ' sTbl is the progress label and the "Processo" line of the error text. Only create and
        ' alter steps assign it, plus the first ESO_ACID_TRABALHO drop, so every other drop
        ' reports under the label the previous such step left.
        Dim sTbl As String = ""
        ' sTab is used only on Access. It holds the table name cut out of a CREATE TABLE statement
        ' before that name is passed to CRRotinas.sSetPermiteStrNula.
        Dim sTab As String = ""
        ' nCont starts from the Short default of 0 and counts statements that reached the lines
        ' after Execute. A statement that failed also counts when the user answered Yes, because
        ' Resume Next carries on through Passar to the increment.
        Dim nCont As Short
        Dim nMult As Double
        ' 100 / 100 is a Double division that yields 1.0, so the progress value equals nCont.
        ' After the 12th statement, for example, the bar is set to CShort(12 * 1.0) = 12.
        nMult = 100 / 100

        ' The four fragments are joined as table name, then sAlt or sInc, then sAP, then the
        ' column text, then sFP. sAlt goes with mode 2 (a change of an existing column) and sInc
        ' with mode 4 (an added column).
        Dim sAlt As String
        Dim sInc As String
        Dim sAP As String
        Dim sFP As String

        ' Return-point stack. Every Push is followed at once by a jump that ends in exactly one
        ' Pop, so it holds at most one entry. The number pushed must equal the label that follows
        ' its step. A wrong number makes Despacha re-run or skip steps.
        Dim vPilhaRetorno As New Stack(Of Integer)

        ' Any runtime error from here on goes to Trata_Erro, including errors raised by the
        ' database while it executes a statement in Passar.
        On Error GoTo Trata_Erro

        sSQL = ""

        sAlt = ""
        sInc = ""
        sAP = ""
        sFP = ""

        ' These four fragments are filled here and later placed around the column clause of the
        ' ALTER TABLE statements.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The create below has no indSegmento column. A table that still has one does not match
        ' that layout, so it is dropped first and then recreated at Volta1. Rows in a dropped
        ' table are not kept.
        If fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            ' The column test sits inside the table test, so fSeJaExisteColuna is asked only about
            ' a table that exists. A missing table goes straight to Volta1 and is created there.
            If fSeJaExisteColuna("ESO_ACID_TRABALHO", "indSegmento") Then
                ' This is the only drop step that names itself in sTbl. An error here is therefore
                ' reported as "Removendo ESO_ACID_TRABALHO" and not under the previous step's
                ' label.
                sTbl = "Removendo ESO_ACID_TRABALHO"
                sSQL = "DROP TABLE ESO_ACID_TRABALHO"
                ' Return number 1 brings control back to Volta1. The existence test there now
                ' fails, so the create runs in the same pass of the pack.
                vPilhaRetorno.Push(1)
                GoTo Proximo
            End If
        End If
' Volta1 is reached by falling through when no drop was needed, or through Despacha after the
' drop.
Volta1:
        ' This is reached both on a first install and straight after the drop above. In both cases
        ' the table is missing and is created with the layout below.
        If Not fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            sTbl = "Criando ESO_ACID_TRABALHO"
            ' mTableComplemento goes between CREATE and TABLE in every create. Passar searches for
            ' the same "CREATE " & mTableComplemento & " TABLE" text, so a create written any
            ' other way would not get the Access-only call that follows Execute.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRABALHO ("

            ' Every primary-key column in these tables is built with True as the third argument of
            ' fTpDado. Columns outside the key leave it out.
            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            ' CodEmpresa (text of width 3) and NroFilial (integer) are in the key of every table
            ' that also has DataGeracao. Rows inside one generation run are therefore kept apart
            ' by company and branch.
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            ' CodPessoa is built from type code 4, which has no named constant among those
            ' declared above, and fTpDado receives it as is. Competencia in the later tables uses
            ' the same code.
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            ' chvIdentificacao is text of width 50 and is a key column. The two child tables
            ' created at Volta4 and Volta5 repeat it with the same width so that their rows match
            ' an accident row.
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            ' DtOcorrencia is the last column of the accident key. Both child tables repeat it as
            ' a key column before adding their own column.
            sSQL = sSQL & "DtOcorrencia " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            ' The interval and generation dates are plain columns outside the key. Without True,
            ' fTpDado builds them as ordinary data columns.
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpRegistradorCAT " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "tpInscRegCAT " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrInscRegCAT " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "codCateg " & fTpDado(eTPDADO_Caracter, 3, )
            sSQL = sSQL & "dtNascto " & fTpDado(eTPDADO_Data, , )
            'OSP 63.861 abaixo
            sSQL = sSQL & "codCargo " & fTpDado(eTPDADO_Caracter, 30)
            sSQL = sSQL & "dtAcidente " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "horaAcidente " & fTpDado(eTPDADO_Caracter, 4)
            sSQL = sSQL & "horasTrabAntesAcidente " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "tpAcidente " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "tpCat " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "indCatParcial " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "indCatObito " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "indComunicPolicia " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "codSitGeradora " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "iniciatCAT " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "observacaoCAT " & fTpDado(eTPDADO_Caracter, 255)
            sSQL = sSQL & "tpLocal " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "descLocal " & fTpDado(eTPDADO_Caracter, 80)
            sSQL = sSQL & "descLogradouro " & fTpDado(eTPDADO_Caracter, 80)
            sSQL = sSQL & "nrLogradouroLocal " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "codMunicipio " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "uf " & fTpDado(eTPDADO_Caracter, 2)
            sSQL = sSQL & "cnpjLocalAcidente " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "codCNES " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "dtAtendimento " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "hrAtendimento " & fTpDado(eTPDADO_Caracter, 4)
            sSQL = sSQL & "indInternacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "durTratamento " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "indAfastamento " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "dscLesao " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "descLesao1 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "descLesao2 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "descLesao3 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "descLesao4 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "diagProvavel1 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "diagProvavel2 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "diagProvavel3 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "diagProvavel4 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "codCID " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "observacao1 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "observacao2 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "observacao3 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "observacao4 " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "nomeMedico " & fTpDado(eTPDADO_Caracter, 80)
            sSQL = sSQL & "ideOC " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrCRM " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "ufCRM " & fTpDado(eTPDADO_Caracter, 2)
            sSQL = sSQL & "dtCatOrigem " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "nrCatOrigem " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)
            ' No column of this layout is named indSegmento. Adding one would make the test before
            ' Volta1 drop this table, with its rows, on every later run of the pack.
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            ' No separator is added between the last column and the constraint, so the text
            ' returned by fTpDado must end with the comma the SQL needs.
            sSQL = sSQL & "Constraint PK_ESO_ACTRA "
            ' DataGeracao and HoraGeracao lead the key. The same worker occurrence can therefore
            ' be stored once per generation run without a duplicate-key clash.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia)"
            ' On Oracle the key index goes to the gsTSINDEX tablespace. The column list is then
            ' closed before the table's own TABLESPACE clause for gsTSDADOS. Other databases only
            ' close the list.
            If mClasseBD = TP_BD.eBD_ORACLE Then
                ' On Oracle the text ends as "Primary Key(...) USING INDEX TABLESPACE <gsTSINDEX>)
                ' TABLESPACE <gsTSDADOS>". The index clause belongs to the constraint, so it has
                ' to come before the parenthesis that closes the column list.
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                ' This parenthesis closes the list opened by "(" at the end of the CREATE line.
                ' The TABLESPACE after it applies to the table, not to the index.
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                ' Without the Oracle clauses the statement ends just after the primary key, with
                ' one parenthesis closing the column list.
                sSQL = sSQL & ")"
            End If

            ' 2 is the label right after this block. Pushing any other number would make Despacha
            ' resume at a different step.
            vPilhaRetorno.Push(2)
            GoTo Proximo
        End If
' Volta2 is reached after the create, or directly when ESO_ACID_TRABALHO already existed without
' indSegmento.
Volta2:
        ' A body-part table without lateralidade does not match the layout created at Volta4. It
        ' is dropped, and control comes back at Volta3 inside this same block.
        If fSeJaExisteTabela("ESO_ACID_TRAB_PART_ATINGIDA") Then
            ' Only the part table's columns are tested. The agent table is dropped together with
            ' it without a column test of its own.
            If Not fSeJaExisteColuna("ESO_ACID_TRAB_PART_ATINGIDA", "lateralidade") Then
                ' This drop does not set sTbl, so an error here is reported under the label the
                ' last create or alter step left, such as "Criando ESO_ACID_TRABALHO".
                sSQL = "DROP TABLE ESO_ACID_TRAB_PART_ATINGIDA"
                vPilhaRetorno.Push(3)
                GoTo Proximo
' Return point 3 lands here, inside the If. The agent table is dropped as well, so both child
' tables are rebuilt together at Volta4 and Volta5.
Volta3:
                ' This runs only on the path through return point 3, that is, only when the part
                ' table has just been dropped. On every other path both If bodies are skipped and
                ' control falls to Volta4.
                sSQL = "DROP TABLE ESO_ACID_TRAB_AG_CAUSADOR"
                ' Return number 4 resumes after both End If lines at Volta4. The part table is
                ' therefore recreated before the agent table.
                vPilhaRetorno.Push(4)
                GoTo Proximo
            End If
        End If
' On a run where both child tables already have the new layout, the two creates below are skipped
' and no statement runs for them.
Volta4:
        ' This runs either after the drop above or on a database that never had the table.
        If Not fSeJaExisteTabela("ESO_ACID_TRAB_PART_ATINGIDA") Then
            sTbl = "Criando ESO_ACID_TRAB_PART_ATINGIDA"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_PART_ATINGIDA ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "DtOcorrencia " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            ' codParteAtingida is text of width 10. It is the one column this table adds to the
            ' accident key.
            sSQL = sSQL & "codParteAtingida " & fTpDado(eTPDADO_Caracter, 10, True)

            ' lateralidade must stay in this layout. Volta2 drops the table whenever this column
            ' is missing, so a layout without it would be dropped and rebuilt on every run.
            sSQL = sSQL & "lateralidade " & fTpDado(eTPDADO_Inteiro, 5)
            sSQL = sSQL & "nomeParteAtingida " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_ACTRAPA "
            ' The accident key plus codParteAtingida gives one row per body part per accident
            ' record.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codParteAtingida)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 5 resumes at Volta5 whether this table was just created or already
            ' existed.
            vPilhaRetorno.Push(5)
            GoTo Proximo
        End If
Volta5:
        ' The agent table is missing either because Volta3 dropped it or because it never existed.
        ' In both cases the layout below is created.
        If Not fSeJaExisteTabela("ESO_ACID_TRAB_AG_CAUSADOR") Then
            sTbl = "Criando ESO_ACID_TRAB_AG_CAUSADOR"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_AG_CAUSADOR ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "DtOcorrencia " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            ' codAgenteCausador is text of width 10. It is the key column that separates several
            ' agents under one accident row.
            sSQL = sSQL & "codAgenteCausador " & fTpDado(eTPDADO_Caracter, 10, True)

            sSQL = sSQL & "nomeAgenteCausador " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_ACTRAAGC "
            ' The accident key plus codAgenteCausador gives one row per causing agent per accident
            ' record.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codAgenteCausador)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 6 leads to Volta6, where a run of steps that only drop tables begins.
            vPilhaRetorno.Push(6)
            GoTo Proximo
        End If
Volta6:
        ' From here to Volta98, each step tests one table, drops it when present and creates
        ' nothing. Their return numbers start at 46, so labels 1 to 45 keep their meaning.
        If fSeJaExisteTabela("ESO_ACID_TRAB_TESTEMUNHA") Then
            sSQL = "DROP TABLE ESO_ACID_TRAB_TESTEMUNHA"
            ' A new drop step in this run needs a number that is not yet used, a VoltaN label
            ' after its End If, and a Case in Despacha. A number with no Case falls through the
            ' Select Case.
            vPilhaRetorno.Push(46)
            GoTo Proximo
        End If
Volta46:

        ' The same table is tested again at Volta40. After this drop succeeds, that later test
        ' finds no table and runs no statement.
        If fSeJaExisteTabela("ESO_ADESAO_ANTECIPADA") Then
            sSQL = "DROP TABLE ESO_ADESAO_ANTECIPADA"
            vPilhaRetorno.Push(47)
            GoTo Proximo
        End If
Volta47:

        If fSeJaExisteTabela("ESO_ASO_RISCOS") Then
            sSQL = "DROP TABLE ESO_ASO_RISCOS"
            vPilhaRetorno.Push(48)
            GoTo Proximo
        End If
Volta48:

        If fSeJaExisteTabela("ESO_ATIV_DESEMP") Then
            sSQL = "DROP TABLE ESO_ATIV_DESEMP"
            vPilhaRetorno.Push(49)
            GoTo Proximo
        End If
Volta49:

        If fSeJaExisteTabela("ESO_ATIV_DESEMP_SEQL") Then
            sSQL = "DROP TABLE ESO_ATIV_DESEMP_SEQL"
            vPilhaRetorno.Push(50)
            GoTo Proximo
        End If
Volta50:

        If fSeJaExisteTabela("ESO_COND_DIF_INICIO") Then
            sSQL = "DROP TABLE ESO_COND_DIF_INICIO"
            vPilhaRetorno.Push(51)
            GoTo Proximo
        End If
Volta51:

        If fSeJaExisteTabela("ESO_COND_DIF_INICIO_EPI") Then
            sSQL = "DROP TABLE ESO_COND_DIF_INICIO_EPI"
            vPilhaRetorno.Push(52)
            GoTo Proximo
        End If
Volta52:

        If fSeJaExisteTabela("ESO_COND_DIF_TERMINO") Then
            sSQL = "DROP TABLE ESO_COND_DIF_TERMINO"
            vPilhaRetorno.Push(53)
            GoTo Proximo
        End If
Volta53:

        ' ESO_ESTABIL_INICIO is tested again at Volta96. The later test runs a drop only if the
        ' table is still there at that point, for example when this drop failed and the user chose
        ' to continue.
        If fSeJaExisteTabela("ESO_ESTABIL_INICIO") Then
            sSQL = "DROP TABLE ESO_ESTABIL_INICIO"
            vPilhaRetorno.Push(54)
            GoTo Proximo
        End If
Volta54:

        ' ESO_ESTABIL_TERMINO is tested again at Volta97 under the same rule.
        If fSeJaExisteTabela("ESO_ESTABIL_TERMINO") Then
            sSQL = "DROP TABLE ESO_ESTABIL_TERMINO"
            vPilhaRetorno.Push(55)
            GoTo Proximo
        End If
Volta55:

        If fSeJaExisteTabela("ESO_GPS_COMPLEMENTO") Then
            sSQL = "DROP TABLE ESO_GPS_COMPLEMENTO"
            vPilhaRetorno.Push(56)
            GoTo Proximo
        End If
Volta56:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESP_MO") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESP_DESP_MO"
            vPilhaRetorno.Push(57)
            GoTo Proximo
        End If
Volta57:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_DESPESAS") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESP_DESPESAS"
            vPilhaRetorno.Push(58)
            GoTo Proximo
        End If
Volta58:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_INGRESSOS") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESP_INGRESSOS"
            vPilhaRetorno.Push(59)
            GoTo Proximo
        End If
Volta59:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_OUTR_REC") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESP_OUTR_REC"
            vPilhaRetorno.Push(60)
            GoTo Proximo
        End If
Volta60:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESP_REC_INGR") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESP_REC_INGR"
            vPilhaRetorno.Push(61)
            GoTo Proximo
        End If
Volta61:

        If fSeJaExisteTabela("ESO_GPS_ESPETAC_DESPORT") Then
            sSQL = "DROP TABLE ESO_GPS_ESPETAC_DESPORT"
            vPilhaRetorno.Push(62)
            GoTo Proximo
        End If
Volta62:

        If fSeJaExisteTabela("ESO_GPS_REC_REC_CLUBE") Then
            sSQL = "DROP TABLE ESO_GPS_REC_REC_CLUBE"
            vPilhaRetorno.Push(63)
            GoTo Proximo
        End If
Volta63:

        If fSeJaExisteTabela("ESO_GPS_REC_REP_CLUBE") Then
            sSQL = "DROP TABLE ESO_GPS_REC_REP_CLUBE"
            vPilhaRetorno.Push(64)
            GoTo Proximo
        End If
Volta64:

        If fSeJaExisteTabela("ESO_GPS_SERV_PREST_COOP") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_PREST_COOP"
            vPilhaRetorno.Push(65)
            GoTo Proximo
        End If
Volta65:

        If fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_PRESTADOS"
            vPilhaRetorno.Push(66)
            GoTo Proximo
        End If
Volta66:

        If fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS_ITEM_NF") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_PRESTADOS_ITEM_NF"
            vPilhaRetorno.Push(67)
            GoTo Proximo
        End If
Volta67:

        If fSeJaExisteTabela("ESO_GPS_SERV_TOM_COOP") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_TOM_COOP"
            vPilhaRetorno.Push(68)
            GoTo Proximo
        End If
Volta68:

        If fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_TOMADOS"
            vPilhaRetorno.Push(69)
            GoTo Proximo
        End If
Volta69:

        If fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS_ITEM_NF") Then
            sSQL = "DROP TABLE ESO_GPS_SERV_TOMADOS_ITEM_NF"
            vPilhaRetorno.Push(70)
            GoTo Proximo
        End If
Volta70:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS"
            vPilhaRetorno.Push(71)
            GoTo Proximo
        End If
Volta71:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_BPJ") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_BPJ"
            vPilhaRetorno.Push(72)
            GoTo Proximo
        End If
Volta72:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_NRES") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_NRES"
            vPilhaRetorno.Push(73)
            GoTo Proximo
        End If
Volta73:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD"
            vPilhaRetorno.Push(74)
            GoTo Proximo
        End If
Volta74:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_ADV") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD_ADV"
            vPilhaRetorno.Push(75)
            GoTo Proximo
        End If
Volta75:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_PRJUD_VLR") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_PRJUD_VLR"
            vPilhaRetorno.Push(76)
            GoTo Proximo
        End If
Volta76:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA"
            vPilhaRetorno.Push(77)
            GoTo Proximo
        End If
Volta77:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_ADV") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA_ADV"
            vPilhaRetorno.Push(78)
            GoTo Proximo
        End If
Volta78:

        If fSeJaExisteTabela("ESO_PAGTO_DIVERSOS_RRA_VLR") Then
            sSQL = "DROP TABLE ESO_PAGTO_DIVERSOS_RRA_VLR"
            vPilhaRetorno.Push(79)
            GoTo Proximo
        End If
Volta79:

        ' A drop that fails and is skipped by the user still leads to the next table. Its return
        ' number was pushed before Passar ran, so Despacha resumes at the following label.
        If fSeJaExisteTabela("ESO_S1100_MENSAL_ABERTURA") Then
            sSQL = "DROP TABLE ESO_S1100_MENSAL_ABERTURA"
            vPilhaRetorno.Push(80)
            GoTo Proximo
        End If
Volta80:

        If fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM") Then
            sSQL = "DROP TABLE ESO_S1310_MENSAL_SERV_TOM"
            vPilhaRetorno.Push(81)
            GoTo Proximo
        End If
Volta81:

        If fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM_NF") Then
            sSQL = "DROP TABLE ESO_S1310_MENSAL_SERV_TOM_NF"
            vPilhaRetorno.Push(82)
            GoTo Proximo
        End If
Volta82:

        If fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST") Then
            sSQL = "DROP TABLE ESO_S1320_MENSAL_SERV_PREST"
            vPilhaRetorno.Push(83)
            GoTo Proximo
        End If
Volta83:

        If fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST_NF") Then
            sSQL = "DROP TABLE ESO_S1320_MENSAL_SERV_PREST_NF"
            vPilhaRetorno.Push(84)
            GoTo Proximo
        End If
Volta84:

        If fSeJaExisteTabela("ESO_S1330_MENSAL_SERV_TOM_COOP") Then
            sSQL = "DROP TABLE ESO_S1330_MENSAL_SERV_TOM_COOP"
            vPilhaRetorno.Push(85)
            GoTo Proximo
        End If
Volta85:

        If fSeJaExisteTabela("ESO_S1340_MENSAL_SRV_PRST_COOP") Then
            sSQL = "DROP TABLE ESO_S1340_MENSAL_SRV_PRST_COOP"
            vPilhaRetorno.Push(86)
            GoTo Proximo
        End If
Volta86:

        If fSeJaExisteTabela("ESO_S1370_MENSAL_RECURSO_CLUBE") Then
            sSQL = "DROP TABLE ESO_S1370_MENSAL_RECURSO_CLUBE"
            vPilhaRetorno.Push(87)
            GoTo Proximo
        End If
Volta87:

        If fSeJaExisteTabela("ESO_S1380_MENSAL_INF_DESON") Then
            sSQL = "DROP TABLE ESO_S1380_MENSAL_INF_DESON"
            vPilhaRetorno.Push(88)
            GoTo Proximo
        End If
Volta88:

        If fSeJaExisteTabela("ESO_S1390_MENSAL_ATIV_CONC") Then
            sSQL = "DROP TABLE ESO_S1390_MENSAL_ATIV_CONC"
            vPilhaRetorno.Push(89)
            GoTo Proximo
        End If
Volta89:

        If fSeJaExisteTabela("ESO_S1399_MENSAL_FECHAMENTO") Then
            sSQL = "DROP TABLE ESO_S1399_MENSAL_FECHAMENTO"
            vPilhaRetorno.Push(90)
            GoTo Proximo
        End If
Volta90:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESP_MO") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPOR_DESP_MO"
            vPilhaRetorno.Push(91)
            GoTo Proximo
        End If
Volta91:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_DESPESAS") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPOR_DESPESAS"
            vPilhaRetorno.Push(92)
            GoTo Proximo
        End If
Volta92:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_INGRESSOS") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPOR_INGRESSOS"
            vPilhaRetorno.Push(93)
            GoTo Proximo
        End If
Volta93:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_OUTR_REC") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPOR_OUTR_REC"
            vPilhaRetorno.Push(94)
            GoTo Proximo
        End If
Volta94:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPOR_REC_INGR") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPOR_REC_INGR"
            vPilhaRetorno.Push(95)
            GoTo Proximo
        End If
Volta95:

        If fSeJaExisteTabela("ESO_S1800_ESP_DESPORTIVO") Then
            sSQL = "DROP TABLE ESO_S1800_ESP_DESPORTIVO"
            vPilhaRetorno.Push(96)
            GoTo Proximo
        End If
Volta96:

        ' This is the second test for this table after Volta53. It drops only a table that is
        ' still present here.
        If fSeJaExisteTabela("ESO_ESTABIL_INICIO") Then
            sSQL = "DROP TABLE ESO_ESTABIL_INICIO"
            vPilhaRetorno.Push(97)
            GoTo Proximo
        End If
Volta97:

        ' This is the second test after Volta54. When the first drop succeeded, fSeJaExisteTabela
        ' returns False and no statement runs.
        If fSeJaExisteTabela("ESO_ESTABIL_TERMINO") Then
            sSQL = "DROP TABLE ESO_ESTABIL_TERMINO"
            vPilhaRetorno.Push(98)
            GoTo Proximo
        End If
' Volta98 ends the drop-only run. Control then falls into the two HIST_ACIDTRAB_DOENCA_OCUP column
' changes.
Volta98:

        ' These two alters have no existence test, unlike the add steps further down, so they run
        ' on every execution of the pack. Both use sAlt with mode 2, the column-change form.
        sTbl = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
        ' The column clause sits between the fragments filled by InicializaVariaveis. Both steps
        ' on this table push their own return number, so the second ALTER runs even when the first
        ' one failed and the user chose to continue.
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        'OSP 65.122
        sSQL = sSQL & "hacNroCAT " & fTpDado(eTPDADO_Caracter, 50, False, cALTERMODO_AlterColumn)
        ' sFP ends the column clause. Every alter and add step appends it last, after the fTpDado
        ' text.
        sSQL = sSQL & sFP
        ' Return number 7 takes control to the second alter at Volta7 through Despacha, by the
        ' same route a create takes.
        vPilhaRetorno.Push(7)
        GoTo Proximo
Volta7:
        sTbl = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        'OSP 65.122
        sSQL = sSQL & "hacESNrCATOrigem " & fTpDado(eTPDADO_Caracter, 50, False, cALTERMODO_AlterColumn)
        sSQL = sSQL & sFP
        vPilhaRetorno.Push(8)
        GoTo Proximo
' Volta8 begins the event-exclusion table, which follows the same drop-then-create pattern as the
' accident table.
Volta8:
        If fSeJaExisteTabela("ESO_EXCLUSAO_EVENTOS") Then
            ' Same rule as the accident table. A table that still has indSegmento is dropped so
            ' the layout below replaces it.
            If fSeJaExisteColuna("ESO_EXCLUSAO_EVENTOS", "indSegmento") Then
                ' No sTbl is set here. On the normal path an error is reported as "Alterando
                ' HIST_ACIDTRAB_DOENCA_OCUP", the last label assigned before this step.
                sSQL = "DROP TABLE ESO_EXCLUSAO_EVENTOS"
                vPilhaRetorno.Push(9)
                GoTo Proximo
            End If
        End If
Volta9:
        ' This is reached after the drop or when the table was missing. An existing table without
        ' indSegmento is left untouched, rows included.
        If Not fSeJaExisteTabela("ESO_EXCLUSAO_EVENTOS") Then
            sTbl = "Criando ESO_EXCLUSAO_EVENTOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_EXCLUSAO_EVENTOS ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            ' Excluded events are keyed by nrReciboEvento under each generation run. A receipt can
            ' appear only once per run, company and branch.
            sSQL = sSQL & "nrReciboEvento " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 15)
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 15)
            sSQL = sSQL & "indApuracao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "perApuracao " & fTpDado(eTPDADO_Caracter, 7)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "Constraint PK_ESO_EXCLEVEN "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, nrReciboEvento)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 10 resumes at Volta10, the leave-table checks.
            vPilhaRetorno.Push(10)
            GoTo Proximo
        End If
Volta10:
        ' ESO_AFAST_TEMPORARIO may be dropped here. The two old side tables are then dropped at
        ' Volta11 and Volta99, and only after that is ESO_AFAST_TEMPORARIO created at Volta100.
        If fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            ' A leave table that still has indSegmento is dropped. The new layout is created
            ' further down.
            If fSeJaExisteColuna("ESO_AFAST_TEMPORARIO", "indSegmento") Then
                sSQL = "DROP TABLE ESO_AFAST_TEMPORARIO"
                vPilhaRetorno.Push(11)
                GoTo Proximo
            End If
        End If
Volta11:
        ' The change table is dropped whenever it exists, whether or not ESO_AFAST_TEMPORARIO was
        ' dropped just before.
        If fSeJaExisteTabela("ESO_AFAST_TEMP_ALTERACAO") Then
            sSQL = "DROP TABLE ESO_AFAST_TEMP_ALTERACAO"
            vPilhaRetorno.Push(99)
            GoTo Proximo
        End If
Volta99:

        ' The return table is dropped under the same rule, whenever it exists.
        If fSeJaExisteTabela("ESO_AFAST_TEMP_RETORNO") Then
            sSQL = "DROP TABLE ESO_AFAST_TEMP_RETORNO"
            vPilhaRetorno.Push(100)
            GoTo Proximo
        End If
Volta100:

        ' An ESO_AFAST_TEMPORARIO that exists without indSegmento is kept, and this create is
        ' skipped.
        If Not fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            'OSP 66.409 - Redesenho da tabela.
            sTbl = "Criando ESO_AFAST_TEMPORARIO"
            ' A single row holds the start of the leave, a change of reason (dtAltMotivo and the
            ' related columns) and the return (dtRetorno and the related columns).
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMPORARIO ("
            'OSP 66.409 - Fim de Inicio

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            sSQL = sSQL & "DtOcorrencia " & fTpDado(eTPDADO_Data, , True)
            ' CodMotivo is text of width 2 and TpOcrAfast is an integer, and both are key columns.
            ' DtOcorrencia comes before them in the key.
            sSQL = sSQL & "CodMotivo " & fTpDado(eTPDADO_Caracter, 2, True)
            sSQL = sSQL & "TpOcrAfast " & fTpDado(eTPDADO_Inteiro, , True)
            ' OSP 66.409
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )
            ' OSP 66.409 - Fim
            sSQL = sSQL & "dtAfastamento " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "codMotAfastamento " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "tpAcidenteTransito " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "observacaoAf1 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoAf2 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoAf3 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoAf4 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "codCID " & fTpDado(eTPDADO_Caracter, 10, )
            sSQL = sSQL & "qtdDiasAfastamento " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nomeMedico " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "ideOC " & fTpDado(eTPDADO_Inteiro, 5)
            sSQL = sSQL & "nrCRM " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "ufCRM " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "cnpjCessionario " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "infoOnus " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "cnpjSindicato " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "infoOnusRemuneracao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "dtAltMotivo " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "codMotivoAnterior " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "codMotAfastamentoAlt " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "indEfeitoRetroativo " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "dtRetorno " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "codMotAfastamentoRet " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "observacaoRt1 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoRt2 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoRt3 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "observacaoRt4 " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_AFATEMP "
            ' CodMotivo and TpOcrAfast are part of the key, so one worker can have several leave
            ' rows in the same run when the reason or the occurrence type differs.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, CodMotivo, TpOcrAfast)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 12 resumes at Volta12, the first of the add-column steps.
            vPilhaRetorno.Push(12)
            GoTo Proximo
        End If
Volta12:
        ' This is guarded by the column check, so running the pack again does not try to add the
        ' column a second time.
        If Not fSeJaExisteColuna("GRAUINST", "cadGrauInstESocial") Then
            ' The add runs only while cadGrauInstESocial is missing, so a second run of the pack
            ' does nothing here. The column is text of width 2, built with mode 4 and joined
            ' through sInc.
            sTbl = "Alterando GRAUINST"
            sSQL = "ALTER TABLE GRAUINST" & sInc & sAP
            sSQL = sSQL & "cadGrauInstESocial " & fTpDado(eTPDADO_Caracter, 2, , cALTERMODO_OpcionalNull)
            sSQL = sSQL & sFP
            vPilhaRetorno.Push(13)
            GoTo Proximo
        End If
Volta13:
        ' Same guard as GRAUINST. The column is added only when it is absent.
        If Not fSeJaExisteColuna("RACACOR", "cadCodRAIS") Then
            ' The same add pattern applies to RACACOR: sInc, then sAP, then a width-2 text column
            ' in mode 4, then sFP.
            sTbl = "Alterando RACACOR"
            sSQL = "ALTER TABLE RACACOR" & sInc & sAP
            sSQL = sSQL & "cadCodRAIS " & fTpDado(eTPDADO_Caracter, 2, , cALTERMODO_OpcionalNull)
            sSQL = sSQL & sFP
            vPilhaRetorno.Push(14)
            GoTo Proximo
        End If
Volta14:
        ' Health-monitoring header. Its key ends in dtASO and tpASO, and the exam tables below
        ' repeat those two columns so their rows match a header row.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then
            ' The header is created before its two exam tables, which repeat its key columns and
            ' then add their own.
            sTbl = "Criando ESO_MONIT_SAU_TRAB"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )
            ' dtASO and tpASO are key columns here and in both exam tables. A header row is
            ' therefore one per health check date and type within a run.
            sSQL = sSQL & "dtASO " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "tpASO " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "resultadoASO " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nisResponsavelMonit " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nrCRMRespMonit " & fTpDado(eTPDADO_Caracter, 10, )
            sSQL = sSQL & "ufCRMRespMonit " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "codCNESServSau " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "frmCttServSau " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "emailServSau " & fTpDado(eTPDADO_Caracter, 100, )
            sSQL = sSQL & "nomeMedico " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "frmCttMedico " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "nrCRM " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "ufCRM " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_MST "
            ' The key spells dtAso, tpAso and ChvIdentificacao with different capitals from the
            ' column lines. All names are unquoted, and unquoted identifiers in these databases
            ' match without regard to case.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(15)
            GoTo Proximo
        End If
Volta15:
        ' The exam table is created only when absent. No step in this pack drops it, so an
        ' existing table keeps its layout.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then
            sTbl = "Criando ESO_MONIT_SAU_TRAB_EXAMES"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB_EXAMES ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            ' The header's dtASO and tpASO columns are repeated with True so that they can take
            ' part in the exam key.
            sSQL = sSQL & "dtASO " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "tpASO " & fTpDado(eTPDADO_Inteiro, , True)

            sSQL = sSQL & "codExame " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "dtExame " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "descExame " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "procRealizado " & fTpDado(eTPDADO_Caracter, 10, )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_MSTEXM "
            ' The header key plus codExame gives one row per exam in each health check.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtASO, tpASO,codExame)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(16)
            GoTo Proximo
        End If
Volta16:
        ' The biological-monitoring table sits one level under the exam table. It repeats the exam
        ' key, codExame included.
        If Not fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_MONITBIO") Then
            sTbl = "Criando ESO_MONIT_SAU_TRAB_MONITBIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_MONIT_SAU_TRAB_MONITBIO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            sSQL = sSQL & "dtASO " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "tpASO " & fTpDado(eTPDADO_Inteiro, , True)

            sSQL = sSQL & "codExame " & fTpDado(eTPDADO_Caracter, 10, True)
            ' codAgenteQuimico is text of width 10 and is the last key column.
            sSQL = sSQL & "codAgenteQuimico " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "CodRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "matBiologico " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "codAnalise " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "interprExm " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "ordemExame " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "indResultado " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "dtIniMonitoracao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "dtFimMonitoracao " & fTpDado(eTPDADO_Data, , )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_MSTMONIT "
            ' The exam key plus codAgenteQuimico gives one row per chemical agent monitored within
            ' an exam.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtASO, tpASO,codExame,codAgenteQuimico)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            vPilhaRetorno.Push(17)
            GoTo Proximo
        End If
Volta17:
        ' Keyed by codCNES alone, so each code has exactly one row that is not tied to a company
        ' or branch.
        If Not fSeJaExisteTabela("CAD_CNES") Then
            sTbl = "Criando CAD_CNES"
            sSQL = "CREATE " & mTableComplemento & " TABLE CAD_CNES ("
            ' codCNES is text of width 10 and the only key column. The table has no company,
            ' branch or run columns.
            sSQL = sSQL & "codCNES " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "NomeUnidade " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "CodTipoLogradouro " & fTpDado(eTPDADO_Caracter, 2, )
            sSQL = sSQL & "TipoLogradouro " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "EndRua " & fTpDado(eTPDADO_Caracter, 80, )
            sSQL = sSQL & "EndNumero " & fTpDado(eTPDADO_Caracter, 10, )
            sSQL = sSQL & "EndComplem " & fTpDado(eTPDADO_Caracter, 60, )
            sSQL = sSQL & "EndBairro " & fTpDado(eTPDADO_Caracter, 60)
            sSQL = sSQL & "EndCidade " & fTpDado(eTPDADO_Caracter, 60)
            sSQL = sSQL & "EndEstado " & fTpDado(eTPDADO_Caracter, 2)
            sSQL = sSQL & "EndCEP " & fTpDado(eTPDADO_Caracter, 8)
            sSQL = sSQL & "Telefone " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "Ramal " & fTpDado(eTPDADO_Caracter, 10)
            sSQL = sSQL & "CodMunIBGE " & fTpDado(eTPDADO_Caracter, 15)
            sSQL = sSQL & "email " & fTpDado(eTPDADO_Caracter, 100)
            ' Habilitado is a plain integer column with no key role.
            sSQL = sSQL & "Habilitado " & fTpDado(eTPDADO_Inteiro)

            sSQL = sSQL & "Constraint PK_CADCNES "
            sSQL = sSQL & "Primary Key(codCNES)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(18)
            GoTo Proximo
        End If
Volta18:
        ' This is added only when missing, which makes a repeated run skip the step.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expESCodCNES") Then
            ' expESCodCNES is added as text of width 20 in mode 4, and only while it is missing.
            sTbl = "Alterando EXAME_MEDICO_PESSOA"
            sSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            sSQL = sSQL & "expESCodCNES " & fTpDado(eTPDADO_Caracter, 20, , cALTERMODO_OpcionalNull)
            sSQL = sSQL & sFP
            vPilhaRetorno.Push(19)
            GoTo Proximo
        End If
Volta19:
        ' This is added only when missing, which makes a repeated run skip the step.
        If Not fSeJaExisteColuna("SAU_ASO", "asoESprocRealizado") Then
            sTbl = "Alterando SAU_ASO"
            sSQL = "ALTER TABLE SAU_ASO" & sInc & sAP
            ' asoESprocRealizado is added the same way, as text of width 20 in mode 4.
            sSQL = sSQL & "asoESprocRealizado " & fTpDado(eTPDADO_Caracter, 20, , cALTERMODO_OpcionalNull)
            sSQL = sSQL & sFP
            vPilhaRetorno.Push(20)
            GoTo Proximo
        End If
Volta20:
        ' A workplace-condition row is keyed per worker, per run and per CodAmbiente. The start,
        ' change and end of the condition sit in columns of that one row.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB") Then
            ' No drop step exists for this table. A table already present is kept as it is, and
            ' the create is skipped.
            sTbl = "Criando ESO_COND_AMB_TRAB"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )

            ' CodAmbiente is text of width 50 and follows ChvIdentificacao in the key. The
            ' CodAmbienteIni, Alt and Fim columns below are outside the key.
            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "dtIniCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "CodAmbienteIni " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "dtAltCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "CodAmbienteAlt " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "dtFimCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "CodAmbienteFim " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOCNAMTR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Return number 21 resumes at Volta21, the activity-table check.
            vPilhaRetorno.Push(21)
            GoTo Proximo
        End If
Volta21:
        If fSeJaExisteTabela("ESO_COND_AMB_TRAB_ATIV") Then
            ' A table without dscAtivDes1 does not match the layout created at Volta22, so it is
            ' dropped first.
            If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_ATIV", "dscAtivDes1") Then
                sSQL = "DROP TABLE ESO_COND_AMB_TRAB_ATIV"
                vPilhaRetorno.Push(22)
                GoTo Proximo
            End If
        End If
Volta22:
        ' This is reached after the drop or when the table was missing, so the create always
        ' matches the layout the check expects.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_ATIV") Then
            sTbl = "Criando ESO_COND_AMB_TRAB_ATIV"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_ATIV ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            ' CodAmbiente repeats the parent's key column with the same width of 50, so activity
            ' rows match an environment row.
            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            ' nroSeql is part of the key, so one environment can hold several activity
            ' descriptions for the same worker and run.
            sSQL = sSQL & "nroSeql " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "dscAtivDes " & fTpDado(eTPDADO_Caracter, 250)
            ' dscAtivDes1 must stay in this layout. Volta21 drops the table whenever this column
            ' is missing, so a layout without it would be dropped on every run.
            sSQL = sSQL & "dscAtivDes1 " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOCNAMAT "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, nroSeql)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            vPilhaRetorno.Push(23)
            GoTo Proximo
        End If
Volta23:
        ' The risk table has no drop step. An existing one is kept, and this create runs only when
        ' the table is absent.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO") Then
            sTbl = "Criando ESO_COND_AMB_TRAB_RISCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_RISCO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "CodRisco " & fTpDado(eTPDADO_Inteiro)
            ' codAgent is text of width 10 and a key column. CodGrupoRisco and CodRisco are plain
            ' integers outside the key.
            sSQL = sSQL & "codAgente " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "intensidConcentracao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "tecMedicao " & fTpDado(eTPDADO_Caracter, 100, )
            sSQL = sSQL & "utilizacaoEPI " & fTpDado(eTPDADO_Inteiro, 5, )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOCNAMRI "
            ' The environment key plus codAgente gives one row per risk agent in each environment.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            vPilhaRetorno.Push(24)
            GoTo Proximo
        End If
Volta24:
        If fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then
            ' A table without eficaciaEpi does not match the layout created at Volta25, so it is
            ' dropped first.
            If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_EPI", "eficaciaEpi") Then
                sSQL = "DROP TABLE ESO_COND_AMB_TRAB_EPI"
                vPilhaRetorno.Push(25)
                GoTo Proximo
            End If
        End If
Volta25:
        ' This is reached after the drop at Volta24 or on a database that never had the table.
        If Not fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then
            sTbl = "Criando ESO_COND_AMB_TRAB_EPI"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_AMB_TRAB_EPI ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "CodRisco " & fTpDado(eTPDADO_Inteiro)
            ' codEquipamento is text of width 10 and the last key column.
            sSQL = sSQL & "codEquipamento " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "caEPI " & fTpDado(eTPDADO_Caracter, 50, )
            ' eficaciaEpi must stay in this layout. Volta24 drops the table whenever this column
            ' is missing.
            sSQL = sSQL & "eficaciaEpi " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "medProtecao " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "condFuncionamento " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "prazoValidade " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "periodicTroca " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "higienizacao " & fTpDado(eTPDADO_Caracter, 1, )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOCNAMEP "
            ' The environment key plus codEquipamento gives one row per protective equipment item
            ' in each environment.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codEquipamento)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            vPilhaRetorno.Push(26)
            GoTo Proximo
        End If
Volta26:
        If fSeJaExisteTabela("ESO_COND_INS_PER_APOS") Then
            ' A table without AposEspDtAltCondicao does not match the layout created at Volta27,
            ' so it is dropped first.
            If Not fSeJaExisteColuna("ESO_COND_INS_PER_APOS", "AposEspDtAltCondicao") Then
                sSQL = "DROP TABLE ESO_COND_INS_PER_APOS"
                vPilhaRetorno.Push(27)
                GoTo Proximo
            End If
        End If
Volta27:
        ' This is reached after the drop at Volta26 or on a database that never had the table.
        If Not fSeJaExisteTabela("ESO_COND_INS_PER_APOS") Then
            sTbl = "Criando ESO_COND_INS_PER_APOS"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_INS_PER_APOS ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )

            ' CodAmbiente is the only key column added to the run and worker columns, so both
            ' condition groups below share one row.
            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "InsPerDtIniCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "InsPerIniCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "InsPerDtAltCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "InsPerAltCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "InsPerDtFimCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "InsPerFimCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )

            sSQL = sSQL & "AposEspDtIniCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "AposEspIniCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )
            ' AposEspDtAltCondicao must stay in this layout. Volta26 drops the table whenever this
            ' column is missing.
            sSQL = sSQL & "AposEspDtAltCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "AposEspAltCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )
            sSQL = sSQL & "AposEspDtFimCondicao " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "AposEspFimCodAmbiente " & fTpDado(eTPDADO_Caracter, 50, )

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOIPA "
            ' The InsPer columns and the AposEsp columns share one row per environment. Each group
            ' holds its own start, change and end dates.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(28)
            GoTo Proximo
        End If
Volta28:
        ' This table has the same columns as ESO_COND_AMB_TRAB_RISCO except utilizacaoEPI, and the
        ' same key shape.
        If Not fSeJaExisteTabela("ESO_COND_INS_PER_RISCO") Then
            sTbl = "Criando ESO_COND_INS_PER_RISCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_INS_PER_RISCO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "CodRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "codAgente " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "intensidConcentracao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "tecMedicao " & fTpDado(eTPDADO_Caracter, 100, )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOIPRIS "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(29)
            GoTo Proximo
        End If
Volta29:
        ' This has the same columns and key shape as ESO_COND_INS_PER_RISCO and is created only
        ' when absent.
        If Not fSeJaExisteTabela("ESO_COND_APOS_RISCO") Then
            ' This table has no drop step. It is created only when absent and is never altered
            ' here.
            sTbl = "Criando ESO_COND_APOS_RISCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_COND_APOS_RISCO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "CodAmbiente " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "CodRisco " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "codAgente " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "intensidConcentracao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "tecMedicao " & fTpDado(eTPDADO_Caracter, 100, )

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESOARIS "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, CodAmbiente, codAgente)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(30)
            GoTo Proximo
        End If
Volta30:
        ' This table is keyed without run columns. Rows written by separate generation runs share
        ' one key space.
        If Not fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO") Then
            sTbl = "Criando ESO_SAU_LOT_CARGO_RISCO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_SAU_LOT_CARGO_RISCO ("

            'OSP-42359 - adequações no PCMSO de acordo com o Doc #41647

            sSQL = sSQL & "emrCodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            ' Branch, lotação and cargo are columns but not part of the key. Rows for the same
            ' company, environment, risk group and risk collide even when those columns differ.
            sSQL = sSQL & "emrNroFilial " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "emrCodLotacao " & fTpDado(eTPDADO_Caracter, 17)
            sSQL = sSQL & "emrCodCargo " & fTpDado(eTPDADO_Caracter, 8)
            sSQL = sSQL & "emrCodAmbiente " & fTpDado(eTPDADO_Caracter, 30, True)
            sSQL = sSQL & "emrLocalAmbiente " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "emrDescrAmbiente " & fTpDado(eTPDADO_Caracter, 200)
            sSQL = sSQL & "emrTpInscr " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "emrNrInscr " & fTpDado(eTPDADO_Caracter, 20)
            ' emrCodGrupoRisco and emrCodRisco pass 0 as the second argument, where other integer
            ' key columns leave it out.
            sSQL = sSQL & "emrCodGrupoRisco " & fTpDado(eTPDADO_Inteiro, 0, True)
            sSQL = sSQL & "emrCodRisco " & fTpDado(eTPDADO_Inteiro, 0, True)
            sSQL = sSQL & "emrDataRegistro " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "emrCodFtRiscoAmb " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "emrUtilizaEPC " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "emrIntConc " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "emrTecMedicao " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "emrUtilizaEPI " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "emrCodFtRiscoInsPer " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "emrCodFtRiscoApEsp " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "emrDataEliminacaoRisco " & fTpDado(eTPDADO_Data)

            sSQL = sSQL & "Constraint PK_ESOSAULOTRS "
            ' This key has no generation date or time. The table holds one current row per
            ' combination instead of one row per run.
            sSQL = sSQL & "Primary Key(emrCodEmpresa, emrCodAmbiente, emrCodGrupoRisco, emrCodRisco)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(31)
            GoTo Proximo
        End If
Volta31:
        ' The equipment table is checked right after its parent risk table is created or found.
        If fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO_EPI") Then
            ' A table without emeESeficaciaEpi does not match the layout created at Volta32, so it
            ' is dropped first.
            If Not fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO_EPI", "emeESeficaciaEpi") Then
                sSQL = "DROP TABLE ESO_SAU_LOT_CARGO_RISCO_EPI"
                vPilhaRetorno.Push(32)
                GoTo Proximo
            End If
        End If
Volta32:
        ' This is reached after the drop at Volta31 or on a database that never had the table.
        If Not fSeJaExisteTabela("ESO_SAU_LOT_CARGO_RISCO_EPI") Then
            sTbl = "Criando ESO_SAU_LOT_CARGO_RISCO_EPI"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_SAU_LOT_CARGO_RISCO_EPI ("

            ' The first four columns match the parent's key columns one for one, as emeCodEmpresa,
            ' emeCodAmbiente, emeCodGrupoRisco and emeCodRisco.
            sSQL = sSQL & "emeCodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "emeCodAmbiente " & fTpDado(eTPDADO_Caracter, 30, True)
            sSQL = sSQL & "emeCodGrupoRisco " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "emeCodRisco " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "emeCodEquipamento " & fTpDado(eTPDADO_Caracter, 10, True)
            sSQL = sSQL & "emeNroCA " & fTpDado(eTPDADO_Caracter, 50, )
            ' emeESeficaciaEpi must stay in this layout. Volta31 drops the table whenever this
            ' column is missing.
            sSQL = sSQL & "emeESeficaciaEpi " & fTpDado(eTPDADO_Caracter, 1, )
            sSQL = sSQL & "emeESReqEPIMedProtecao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "emeESReqEPICodFuncionamento " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "emeESReqEPIPrazoValidade " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "emeESReqEPIPeriodoTroca " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "emeESReqEPIHigienizacao " & fTpDado(eTPDADO_Inteiro, , )

            sSQL = sSQL & "Constraint PK_ESOSAULOTRSE "
            ' This repeats the parent key from ESO_SAU_LOT_CARGO_RISCO and adds emeCodEquipamento,
            ' so equipment rows line up with a risk row.
            sSQL = sSQL & "Primary Key(emeCodEmpresa, emeCodAmbiente, emeCodGrupoRisco, emeCodRisco, emeCodEquipamento)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(33)
            GoTo Proximo
        End If
Volta33:
        ' Dropped whenever present. No create for this table follows.
        If fSeJaExisteTabela("ESO_AVISO_FERIAS") Then
            ' No sTbl is set for this drop, so an error is reported under the equipment table's
            ' create label, or an earlier one.
            sSQL = "DROP TABLE ESO_AVISO_FERIAS"
            vPilhaRetorno.Push(34)
            GoTo Proximo
        End If
Volta34:
        ' This follows the indSegmento rule used for the accident, exclusion and leave tables.
        If fSeJaExisteTabela("ESO_AVISO_PREVIO") Then
            ' A notice table that still has indSegmento is dropped. The layout at Volta36 replaces
            ' it.
            If fSeJaExisteColuna("ESO_AVISO_PREVIO", "indSegmento") Then
                sSQL = "DROP TABLE ESO_AVISO_PREVIO"
                vPilhaRetorno.Push(35)
                GoTo Proximo
            End If
        End If
Volta35:
        ' Dropped whenever present. The rebuilt notice table carries its cancellation in
        ' dtCancAvisoPrevio and motivoCancAvisoPrevio.
        If fSeJaExisteTabela("ESO_AVISO_PREVIO_CANC") Then
            ' The cancellation table is dropped whether or not ESO_AVISO_PREVIO itself was
            ' dropped.
            sSQL = "DROP TABLE ESO_AVISO_PREVIO_CANC"
            vPilhaRetorno.Push(36)
            GoTo Proximo
        End If
Volta36:
        ' This is reached after the drop or when the table was missing. An existing table without
        ' indSegmento is kept.
        If Not fSeJaExisteTabela("ESO_AVISO_PREVIO") Then
            'OSP 66.995 - Redesenho da tabela.
            sTbl = "Criando ESO_AVISO_PREVIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_AVISO_PREVIO ("
            'OSP 66.995 - Fim de Inicio

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            'OSP 66.995 -Fim

            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80, )

            ' dtOcorrencia is a plain column here, while the accident and leave tables put
            ' DtOcorrencia in their keys.
            sSQL = sSQL & "dtOcorrencia " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "dtAvisoPrevio " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "dtProjAfastamento " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "tpAvisoPrevio " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "dtCancAvisoPrevio " & fTpDado(eTPDADO_Data, , )
            sSQL = sSQL & "motivoCancAvisoPrevio " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "observacao " & fTpDado(eTPDADO_Caracter, 250, )
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)

            sSQL = sSQL & "Constraint PK_ESO_AVPRE "
            ' The key has no date of its own, so a worker can have only one notice row per
            ' generation run, company and branch.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 37 resumes at Volta37, the reinstatement checks.
            vPilhaRetorno.Push(37)
            GoTo Proximo
        End If
Volta37:
        ' This follows the same indSegmento rule as ESO_AVISO_PREVIO.
        If fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            ' A reinstatement table that still has indSegmento is dropped. The layout at Volta38
            ' replaces it.
            If fSeJaExisteColuna("ESO_REINTEGRACAO", "indSegmento") Then
                sSQL = "DROP TABLE ESO_REINTEGRACAO"
                vPilhaRetorno.Push(38)
                GoTo Proximo
            End If
        End If
Volta38:
        ' This is reached after the drop or when the table was missing.
        If Not fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            sTbl = "Criando ESO_REINTEGRACAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_REINTEGRACAO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "cpfTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "nisTrab " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "CodPessoa " & fTpDado(4)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(eTPDADO_Caracter, 50, True)
            sSQL = sSQL & "matricula " & fTpDado(eTPDADO_Caracter, 30, )

            sSQL = sSQL & "ESTipoCategoria " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "DtGeracao " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "nomeTrab " & fTpDado(eTPDADO_Caracter, 80)
            sSQL = sSQL & "tpReintegracao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrProcJud " & fTpDado(eTPDADO_Caracter, 30)
            sSQL = sSQL & "nrLeiAnistia " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "dtEfetRetorno " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "dtEfeito " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "indPagtoJuizo " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(eTPDADO_Caracter, 250)
            sSQL = sSQL & "Constraint PK_ESO_REINTEGR "
            ' One reinstatement row per worker per generation run. dtEfetRetorno is built with
            ' True but is not in the key.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao )"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Return number 39 resumes at Volta39.
            vPilhaRetorno.Push(39)
            GoTo Proximo
        End If
Volta39:
        ' The table has no drop step. It is created only when absent.
        If Not fSeJaExisteTabela("ESO_SOLICIT_TOT_BASES") Then
            sTbl = "Criando ESO_SOLICIT_TOT_BASES"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_SOLICIT_TOT_BASES ("

            ' This table has no DataGeracao or HoraGeracao. Its key is company, Competencia,
            ' branch and perSolicit, so a second request for the same period collides.
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            ' Competencia uses type code 4 with True, as in the S1250 and S1260 keys.
            sSQL = sSQL & "Competencia " & fTpDado(4, , True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)
            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20, )
            sSQL = sSQL & "indSolicit " & fTpDado(eTPDADO_Inteiro)
            ' perSolicit is text of width 7 and the last key column.
            sSQL = sSQL & "perSolicit " & fTpDado(eTPDADO_Caracter, 7, True)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "Constraint PK_ESO_ESOSOLTOTBS "
            sSQL = sSQL & "Primary Key(CodEmpresa, Competencia, NroFilial, perSolicit)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Return number 40 resumes at Volta40.
            vPilhaRetorno.Push(40)
            GoTo Proximo
        End If
Volta40:
        ' This table exists only to be removed. When it is absent the step is skipped without
        ' running anything.
        If fSeJaExisteTabela("ESO_ADESAO_ANTECIPADA") Then
            ' When the earlier drop at Volta46 succeeded, the test above is False and this
            ' statement does not run.
            sSQL = "DROP TABLE ESO_ADESAO_ANTECIPADA"
            vPilhaRetorno.Push(41)
            GoTo Proximo
        End If
Volta41:
        If fSeJaExisteTabela("ESO_S1350_MENSAL_AQS_PRODUCAO") Then
            ' The drop test and the create test below name different tables, so each one runs on
            ' its own condition.
            If fSeJaExisteColuna("ESO_S1350_MENSAL_AQS_PRODUCAO", "indSegmento") Then
                ' Nothing in this pack creates ESO_S1350_MENSAL_AQS_PRODUCAO again once it has
                ' been dropped here.
                sSQL = "DROP TABLE ESO_S1350_MENSAL_AQS_PRODUCAO"
                vPilhaRetorno.Push(42)
                GoTo Proximo
            End If
        End If
Volta42:
        ' This create depends only on whether ESO_S1250_MENSAL_AQS_PRODUCAO exists. It does not
        ' depend on what happened at Volta41.
        If Not fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then
            sTbl = "Criando ESO_S1250_MENSAL_AQS_PRODUCAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1250_MENSAL_AQS_PRODUCAO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            ' Competencia sits between CodEmpresa and NroFilial in this key.
            sSQL = sSQL & "Competencia " & fTpDado(4, , True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)

            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indApuracao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "perApuracao " & fTpDado(eTPDADO_Caracter, 7)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "InscricaoEmp " & fTpDado(eTPDADO_Caracter, 20)

            sSQL = sSQL & "tpInscricaoAdq " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricaoAdq " & fTpDado(eTPDADO_Caracter, 20, )
            ' InscricaoAdq and InscricaoProdutor are the key columns. The separate tp and nr
            ' inscription columns beside them are not in the key.
            sSQL = sSQL & "InscricaoAdq " & fTpDado(eTPDADO_Caracter, 20, True)

            sSQL = sSQL & "indAquisicao " & fTpDado(eTPDADO_Inteiro, , )
            ' Every value column in this table is built with eTPDADO_Dinheiro.
            sSQL = sSQL & "vlrTotalAquisicaoAdq " & fTpDado(eTPDADO_Dinheiro, , )

            sSQL = sSQL & "tpInscProdutor " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscProdutor " & fTpDado(eTPDADO_Caracter, 20, )
            ' InscricaoProdutor is text of width 20 and a key column, like InscricaoAdq.
            sSQL = sSQL & "InscricaoProdutor " & fTpDado(eTPDADO_Caracter, 20, True)
            sSQL = sSQL & "nomeProdutor " & fTpDado(eTPDADO_Caracter, 60, )

            sSQL = sSQL & "vlrBrutoProd " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrContribDescPRProd " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrGilratDescPRProd " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrSenarDescPRProd " & fTpDado(eTPDADO_Dinheiro, , )

            ' serieNF and numDoctoNF are text of width 20 each and close the key.
            sSQL = sSQL & "serieNF " & fTpDado(eTPDADO_Caracter, 20, True)
            sSQL = sSQL & "numDoctoNF " & fTpDado(eTPDADO_Caracter, 20, True)
            sSQL = sSQL & "dtEmissaoNF " & fTpDado(eTPDADO_Data)
            sSQL = sSQL & "vlrBruto " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrContribDescPR " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrGilratDescPR " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrSenarDescPR " & fTpDado(eTPDADO_Dinheiro, , )

            sSQL = sSQL & "nrProcJud " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "vrCPnRet " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vrRatNRet " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vrSenarNRet " & fTpDado(eTPDADO_Dinheiro, 7)

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "Constraint PK_ESO_S1250 "
            ' One row per invoice (series and number) for each acquirer and producer pair within a
            ' generation run and competência.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, InscricaoAdq, InscricaoProdutor, serieNF, numDoctoNF)"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            vPilhaRetorno.Push(43)
            GoTo Proximo
        End If
Volta43:
        ' This test runs whether or not the S1250 table was just created.
        If fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            ' A table without nrProcJud does not match the layout created at Volta44, so it is
            ' dropped first.
            If Not fSeJaExisteColuna("ESO_S1260_MENSAL_COM_PRODUCAO", "nrProcJud") Then
                sSQL = "DROP TABLE ESO_S1260_MENSAL_COM_PRODUCAO"
                vPilhaRetorno.Push(44)
                GoTo Proximo
            End If
        End If
Volta44:
        ' This is reached after the drop at Volta43 or on a database that never had the table.
        If Not fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then
            sTbl = "Criando ESO_S1260_MENSAL_COM_PRODUCAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1260_MENSAL_COM_PRODUCAO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(eTPDADO_Data, , True)
            sSQL = sSQL & "HoraGeracao " & fTpDado(eTPDADO_Caracter, 8, True)
            sSQL = sSQL & "CodEmpresa " & fTpDado(eTPDADO_Caracter, 3, True)
            sSQL = sSQL & "Competencia " & fTpDado(4, , True)
            sSQL = sSQL & "NroFilial " & fTpDado(eTPDADO_Inteiro, , True)

            sSQL = sSQL & "IndExportacao " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Exportado " & fTpDado(eTPDADO_Caracter, 1)
            sSQL = sSQL & "Evento " & fTpDado(eTPDADO_Caracter, 6)
            sSQL = sSQL & "versao " & fTpDado(eTPDADO_Caracter, 11)
            sSQL = sSQL & "idEvento " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indRetificacao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrRecibo " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "indApuracao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "perApuracao " & fTpDado(eTPDADO_Caracter, 7)
            sSQL = sSQL & "tpAmb " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "procEmi " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "verProc " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "tpInscricao " & fTpDado(eTPDADO_Inteiro)
            sSQL = sSQL & "nrInscricao " & fTpDado(eTPDADO_Caracter, 20)
            sSQL = sSQL & "InscricaoEmp " & fTpDado(eTPDADO_Caracter, 20)

            sSQL = sSQL & "tpInscricaoProd " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscricaoProd " & fTpDado(eTPDADO_Caracter, 20, )
            ' InscricaoProd is text of width 20 and is the producer key column. The tp and nr
            ' inscription columns beside it stay outside the key.
            sSQL = sSQL & "InscricaoProd " & fTpDado(eTPDADO_Caracter, 20, True)

            sSQL = sSQL & "tpInscAdquirente " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "nrInscAdquirente " & fTpDado(eTPDADO_Caracter, 20, )
            ' InscricaoAdquirente is the second added key column, also of width 20.
            sSQL = sSQL & "InscricaoAdquirente " & fTpDado(eTPDADO_Caracter, 20, True)

            sSQL = sSQL & "nomeAdquirente " & fTpDado(eTPDADO_Caracter, 60, )
            sSQL = sSQL & "indComercializacao " & fTpDado(eTPDADO_Inteiro, , )
            sSQL = sSQL & "vlrTotalComercializacaoProd " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vlrComercializacao " & fTpDado(eTPDADO_Dinheiro, , )

            sSQL = sSQL & "tpProc " & fTpDado(eTPDADO_Inteiro, , )
            ' nrProcJud must stay in this layout. Volta43 drops the table whenever this column is
            ' missing.
            sSQL = sSQL & "nrProcJud " & fTpDado(eTPDADO_Caracter, 50)
            sSQL = sSQL & "vrCPSusp " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vrRatSusp " & fTpDado(eTPDADO_Dinheiro, , )
            sSQL = sSQL & "vrSenarSusp " & fTpDado(eTPDADO_Dinheiro, 7)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(eTPDADO_Caracter, 50)

            sSQL = sSQL & "Constraint PK_ESO_S1260 "
            ' One row per producer and acquirer pair within a generation run and competência.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, NroFilial, InscricaoProd, InscricaoAdquirente )"
            If mClasseBD = TP_BD.eBD_ORACLE Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' 45 is the only number that Despacha maps to Finaliza and not to a VoltaN label, so
            ' it has to stay on the final step.
            vPilhaRetorno.Push(45)
            GoTo Proximo
        End If
        ' This is reached when the last table already exists. When it does not, the step pushes 45
        ' and comes back to Finaliza through Despacha.
        GoTo Finaliza

' Every step jumps here after setting sSQL and pushing its return number.
Proximo:
        ' Proximo only forwards to Passar, so every step has one shared entry point.
        GoTo Passar

Finaliza:
        ' Progress is set to 100 under "Setando Versão" once every step has been visited. Before
        ' this, the bar showed only the count of executed statements.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result tells the caller that the pack finished. It is also returned when the
        ' user chose to continue past errors.
        fSvcPack669C = ""

' Sair is reached by falling through from Finaliza or by Resume Sair from Trata_Erro.
Sair:
        ' Both the normal end and an abort after an error pass through here, so the progress
        ' display is always closed.
        CRRotinas.oProg.CR_Termina()
        ' Exit Function returns what fSvcPack669C holds at this point: empty from Finaliza, or
        ' sMsg from Trata_Erro.
        Exit Function

' Control arrives here from any runtime error after On Error GoTo, whether it was raised in a
' step, in Passar or by Err.Raise in Despacha.
Trata_Erro:
        ' The message holds the error number, the error description, the last step label and the
        ' statement text. Drop steps do not set sTbl, so during a drop it still names the last
        ' create or alter step.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sTbl & vbNewLine & sSQL
        ' The dialog shows sMsg followed directly by "!Continua atualização?". The question
        ' therefore ends the last line of the statement text.
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues after the failing line. A failure in Execute therefore still
            ' reaches Despacha, and the chain moves on to the next step.
            Resume Next
        End If
        ' The result is set before Resume Sair, and Sair does not change it.
        fSvcPack669C = sMsg
        ' When the user declines, the error text becomes the result and the progress display is
        ' closed at Sair.
        Resume Sair

' Passar is entered only from Proximo, with sSQL holding a complete statement and its return
' number already pushed.
Passar:
        ' AtualizaPostgres receives each statement before it is executed.
        AtualizaPostgres(sSQL)
        ' Execute runs the statement through mHdlADO. Any error it raises goes to Trata_Erro
        ' before the Access check and the progress update.
        mHdlADO.Execute(sSQL)
        ' This check runs after Execute, so the table it names already exists when
        ' CRRotinas.sSetPermiteStrNula is called.
        If mClasseBD = TP_BD.eBD_ACCESS Then
            ' This applies only to Access and only to CREATE TABLE statements. ALTER and DROP
            ' statements skip it.
            I = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If I <> 0 Then
                Dim J As Short
                ' The table name is taken from the statement text that comes before the first
                ' opening parenthesis.
                J = InStr(sSQL, "(")
                sTab = Trim(Mid(sSQL, I + Len("CREATE " & mTableComplemento & " TABLE"), J - I - Len("CREATE " & mTableComplemento & " TABLE")))
                ' This is called once for each table created on Access, with the trimmed name.
                CRRotinas.sSetPermiteStrNula(sTab) 'chamado 85.135
            End If
        End If
        ' The count goes up for creates, alters and drops alike, so the progress value is the
        ' number of statements run so far.
        nCont = nCont + 1
        ' Progress is the count of executed statements times nMult.
        I = CRRotinas.oProg.CR_SetProgresso(sTbl, CShort(nCont * nMult))
        ' This lets the window repaint and respond while long DDL statements run.
        VB6Methods.DoEvents6()
        ' Despacha comes right after this line. The GoTo only states the flow explicitly.
        GoTo Despacha

' Despacha is entered only from Passar, after the statement has run or after its error was passed
' over with Yes.
Despacha:
        ' An empty stack means a statement ran without a recorded return point. Raising the error
        ' sends control to Trata_Erro instead of guessing where to resume.
        If vPilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Pop takes the single entry the step pushed, which leaves the stack empty for the next
        ' step's Push.
        Select Case vPilhaRetorno.Pop()
            ' Each Case sends return number N to label VoltaN, the point just after the step that
            ' pushed N.
            Case 1 : GoTo Volta1
            Case 2 : GoTo Volta2
            ' Case 3 jumps into the nested If at Volta3. The End If lines that follow close both
            ' blocks in the usual way.
            Case 3 : GoTo Volta3
            Case 4 : GoTo Volta4
            Case 5 : GoTo Volta5
            Case 6 : GoTo Volta6
            Case 7 : GoTo Volta7
            Case 8 : GoTo Volta8
            Case 9 : GoTo Volta9
            Case 10 : GoTo Volta10
            Case 11 : GoTo Volta11
            Case 12 : GoTo Volta12
            Case 13 : GoTo Volta13
            Case 14 : GoTo Volta14
            Case 15 : GoTo Volta15
            Case 16 : GoTo Volta16
            Case 17 : GoTo Volta17
            Case 18 : GoTo Volta18
            Case 19 : GoTo Volta19
            Case 20 : GoTo Volta20
            Case 21 : GoTo Volta21
            Case 22 : GoTo Volta22
            Case 23 : GoTo Volta23
            Case 24 : GoTo Volta24
            Case 25 : GoTo Volta25
            Case 26 : GoTo Volta26
            Case 27 : GoTo Volta27
            Case 28 : GoTo Volta28
            Case 29 : GoTo Volta29
            Case 30 : GoTo Volta30
            Case 31 : GoTo Volta31
            Case 32 : GoTo Volta32
            Case 33 : GoTo Volta33
            Case 34 : GoTo Volta34
            Case 35 : GoTo Volta35
            Case 36 : GoTo Volta36
            Case 37 : GoTo Volta37
            Case 38 : GoTo Volta38
            Case 39 : GoTo Volta39
            Case 40 : GoTo Volta40
            Case 41 : GoTo Volta41
            Case 42 : GoTo Volta42
            Case 43 : GoTo Volta43
            Case 44 : GoTo Volta44
            ' Cases 46 to 98 serve the drop-only run, and 99 and 100 serve the leave side tables.
            ' Only 45 is handled differently.
            Case 46 : GoTo Volta46
            Case 47 : GoTo Volta47
            Case 48 : GoTo Volta48
            Case 49 : GoTo Volta49
            Case 50 : GoTo Volta50
            Case 51 : GoTo Volta51
            Case 52 : GoTo Volta52
            Case 53 : GoTo Volta53
            Case 54 : GoTo Volta54
            Case 55 : GoTo Volta55
            Case 56 : GoTo Volta56
            Case 57 : GoTo Volta57
            Case 58 : GoTo Volta58
            Case 59 : GoTo Volta59
            Case 60 : GoTo Volta60
            Case 61 : GoTo Volta61
            Case 62 : GoTo Volta62
            Case 63 : GoTo Volta63
            Case 64 : GoTo Volta64
            Case 65 : GoTo Volta65
            Case 66 : GoTo Volta66
            Case 67 : GoTo Volta67
            Case 68 : GoTo Volta68
            Case 69 : GoTo Volta69
            Case 70 : GoTo Volta70
            Case 71 : GoTo Volta71
            Case 72 : GoTo Volta72
            Case 73 : GoTo Volta73
            Case 74 : GoTo Volta74
            Case 75 : GoTo Volta75
            Case 76 : GoTo Volta76
            Case 77 : GoTo Volta77
            Case 78 : GoTo Volta78
            Case 79 : GoTo Volta79
            Case 80 : GoTo Volta80
            Case 81 : GoTo Volta81
            Case 82 : GoTo Volta82
            Case 83 : GoTo Volta83
            Case 84 : GoTo Volta84
            Case 85 : GoTo Volta85
            Case 86 : GoTo Volta86
            Case 87 : GoTo Volta87
            Case 88 : GoTo Volta88
            Case 89 : GoTo Volta89
            Case 90 : GoTo Volta90
            Case 91 : GoTo Volta91
            Case 92 : GoTo Volta92
            Case 93 : GoTo Volta93
            Case 94 : GoTo Volta94
            Case 95 : GoTo Volta95
            Case 96 : GoTo Volta96
            Case 97 : GoTo Volta97
            Case 98 : GoTo Volta98
            Case 99 : GoTo Volta99
            Case 100 : GoTo Volta100
            ' The last step finishes the pack instead of returning to a label.
            Case 45 : GoTo Finaliza
        End Select
        ' This is reached only when the popped number has no Case above. The function then returns
        ' its current value directly.
        Return fSvcPack669C
    End Function
End Module
